Imports System.Data.SqlServerCe
Imports BelmeRen.mEvroren

Partial Module Changement_1_19

  ''' <summary>
  ''' Defines SP_V_DetailsPolicesRapport, with one row per policy by default. It carries status,
  ''' class, insurer detail and its Cies row (reached through CI.FKCie), genre, mode, the Clients
  ''' rows reached through FKClient (C) and FKAssure (A), client file, branch, employee, module and
  ''' the two PromoteurPolice entries. Each value is aliased with its table prefix, such as P_, C_,
  ''' A_ or FC_. P_DateEffective is also split into day, FR and EN month text, and year columns.
  ''' </summary>
  Private Sub UpdateDetailsPolicesRapport()

    Dim pRoutine As mEvroren.Routine = Nothing
    pRoutine.ChangeTab = False
    pRoutine.RoutineType = e_RoutineType.StoredProc
    ' Same contract as SP_V_DetailsSinistre: pWhere, pGroup and pOrder are spliced after FROM in
    ' that order and carry their own keywords. A blank pChamps gives the default columns, and an
    ' empty pGroup becomes GROUP BY P.PKPolice.
    pRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' PN is joined only on active Main numbers, so MainNumber comes from the grouped join. Each
    ' other type comes from its own correlated subquery on PhoneNumber AS PN2, which returns one
    ' comma-joined string per client, excludes Main numbers and adds no rows. Sums: PrimeTotal
    ' 1000, Honoraire 50, Taxe 90 and NonTaxable 200 give P_PrimeTotHonoraire 1050,
    ' P_PrimeTotHonoraireTaxe 1140 and P_Taxable 800. The second argument of DateDlk and MoisTexte
    ' is 0 for the FR alias and 1 for the EN alias.
    pRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
SET pChampsDefault =""  `P`.`PKPolice`           AS `P_PKPolice`,
  `P`.`PoliceNum`          AS `P_PoliceNum`,
  `P`.`FKCabinet`          AS `P_FKCabinet`,
  `P`.`FKSuccursales`      AS `P_FKSuccursales`,
  `P`.`FKStatusPolice`     AS `P_FKStatusPolice`,
  `P`.`FKFicheClient`      AS `P_FKFicheClient`,
  `P`.`FKClasse`           AS `P_FKClasse`,
  `P`.`FKGenre`            AS `P_FKGenre`,
  `P`.`FKModule`           AS `P_FKModule`,
  `P`.`FKClient`           AS `P_FKClient`,
  `P`.`FKAssure`           AS `P_FKAssure`,
  `P`.`FKEmployer`         AS `P_FKEmployer`,
  `P`.`FKCie`              AS `P_FKCie`,
  `P`.`DateEffective`      AS `P_DateEffective`,
  DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`,
  CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`,
  `MoisTexte`(
  `P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`,
  YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`,
  `DateDlk`(
  `P`.`DateEffective`,0)  AS `P_DateEffectiveFR`,
  `DateDlk`(
  `P`.`DateEffective`,1)  AS `P_DateEffectiveEN`,
  `P`.`DateEcheance`       AS `P_DateEcheance`,
  `DateDlk`(
  `P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`,
  `DateDlk`(
  `P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`,
  `P`.`DateCreation`       AS `P_DateCreation`,
  `P`.`FKMode`             AS `P_FKMode`,
  `P`.`Montant`            AS `P_Montant`,
  `P`.`PrimeTotal`         AS `P_PrimeTotal`,
  `P`.`NonTaxable`         AS `P_NonTaxable`,
  `P`.`PrimeAnnuel`        AS `P_PrimeAnnuel`,
  `P`.`Solde`              AS `P_Solde`,
  `P`.`Taxe`               AS `P_Taxe`,
  `P`.`TaxeTaux`           AS `P_TaxeTaux`,
  `P`.`Honoraire`          AS `P_Honoraire`,
  `P`.`CommissionPourcent` AS `P_CommissionPourcent`,
  `P`.`CommissionMontant`  AS `P_CommissionMontant`,
  `P`.`Notes`              AS `P_Notes`,
  `P`.`Groupe`             AS `P_Groupe`,
  `P`.`NoPolice`           AS `P_NoPolice`,
  `P`.`SoldeTax`           AS `P_SoldeTax`,
  `P`.`SoldeHon`           AS `P_SoldeHon`,
  `P`.`SoldePrime`         AS `P_SoldePrime`,
  `P`.`SoldeNonTax`        AS `P_SoldeNonTax`,
  (`P`.`PrimeTotal` + `P`.`Honoraire`) AS `P_PrimeTotHonoraire`,
  ((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`) AS `P_PrimeTotHonoraireTaxe`,
  (`P`.`PrimeTotal` - `P`.`NonTaxable`) AS `P_Taxable`,
  `SP`.`NomCourtFR`        AS `SP_NomCourtFR`,
  `SP`.`NomCourtEN`        AS `SP_NomCourtEN`,
  `SP`.`NomLongFR`         AS `SP_NomLongFR`,
  `SP`.`NomLongEN`         AS `SP_NomLongEN`,
  `SP`.`Code`              AS `SP_Code`,
  `CL`.`Classe`            AS `CL_Classe`,
  `CL`.`DescCourtFR`       AS `CL_DescCourtFR`,
  `CL`.`DescCourtEN`       AS `CL_DescCourtEN`,
  `CL`.`DescLongFR`        AS `CL_DescLongFR`,
  `CL`.`DescLongEN`        AS `CL_DescLongEN`,
  `CI`.`PKCieDetail`       AS `CI_PKCieDetail`,
  `CI`.`NomCourtFR`        AS `CI_NomCourtFR`,
  `CI`.`NomCourtEN`        AS `CI_NomCourtEN`,
  `CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,
  `CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,
  `CI`.`NomLongFR`         AS `CI_NomLongFR`,
  `Cie`.`Fax`              AS `Cie_Fax`,
  `Cie`.`Rue`              AS `Cie_Rue`,
  `Cie`.`Ville`            AS `Cie_Ville`,
  `CI`.`CodeAgent`         AS `CI_CodeAgent`,
  `G`.`DescCourtFR`        AS `G_DescCourtFR`,
  `G`.`DescCourtEN`        AS `G_DescCourtEN`,
  `G`.`DescLongFR`         AS `G_DescLongFR`,
  `G`.`DescLongEN`         AS `G_DescLongEN`,
  `M`.`TextFR`             AS `M_TextFR`,
  `M`.`TextEN`             AS `M_TextEN`,
  `M`.`CodeFR`             AS `M_CodeFR`,
  `M`.`CodeEN`             AS `M_CodeEN`,
  `C`.`PKClient`           AS `C_PKClient`,
  `C`.`FKFicheClient`      AS `C_FKFicheClient`,
  `C`.`FKRelIndividu`      AS `C_FKRelIndividu`,
  `C`.`Nom`                AS `C_Nom`,
  `C`.`Prenom`             AS `C_Prenom`,
  CAST(CONCAT(`C`.`Prenom`,_utf8' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`,
  GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
  (SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 1 AND NOT PN2.Main) AS HomeNumber,
  (SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 2 AND NOT PN2.Main) AS FaxNumber,
  (SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 3 AND NOT PN2.Main) AS WorkNumber,
  (SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 4 AND NOT PN2.Main) AS MobileNumber,
  (SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 5 AND NOT PN2.Main) AS PagerNumber,
  (SELECT GROUP_CONCAT(IFNULL(PN2.NumberFormated,PN2.Number)) FROM PhoneNumber AS PN2 WHERE PN2.FKClient = C.PKClient AND PN2.Actif AND PN2.FKPhoneNumberType = 6 AND NOT PN2.Main) AS InternationalNumber,
  `C`.`Sexe`               AS `C_Sexe`,
  `C`.`PermisConduire`     AS `C_PermisConduire`,
  `C`.`DateNaissance`      AS `C_DateNaissance`,
  `C`.`Occupation`         AS `C_Occupation`,
  `C`.`Employeur`          AS `C_Employeur`,
  `C`.`Adresse`            AS `C_Adresse`,
  `C`.`Ville`              AS `C_Ville`,
  `C`.`CodePostal`         AS `C_CodePostal`,
  `C`.`Courriel`           AS `C_Courriel`,
  `C`.`Antecedents`        AS `C_Antecedents`,
  `C`.`AntecedentsNote`    AS `C_AntecedentsNote`,
  `C`.`Contrat`            AS `C_Contrat`,
  `C`.`ContratNote`        AS `C_ContratNote`,
  `C`.`Annule`             AS `C_Annule`,
  `C`.`AnnuleNote`         AS `C_AnnuleNote`,
  `C`.`Consentement`       AS `C_Consentement`,
  `C`.`ConsentementNote`   AS `C_ConsentementNote`,
  `C`.`AttDe`              AS `C_AttDe`,
  `A`.`PKClient`           AS `A_PKClient`,
  `A`.`FKFicheClient`      AS `A_FKFicheClient`,
  `A`.`FKRelIndividu`      AS `A_FKRelIndividu`,
  `A`.`CodeSalut`          AS `A_CodeSalut`,
  `A`.`CodeStatut`         AS `A_CodeStatut`,
  `A`.`Nom`                AS `A_Nom`,
  `A`.`Prenom`             AS `A_Prenom`,
  CAST(CONCAT(`A`.`Prenom`,_utf8' ',`A`.`Nom`) AS CHAR CHARSET utf8) AS `A_NomComplet`,
  `A`.`TelCell`            AS `A_TelCell`,
  `A`.`TelTrav`            AS `A_TelTrav`,
  `A`.`Telephone`          AS `A_Telephone`,
  `A`.`Sexe`               AS `A_Sexe`,
  `A`.`PermisConduire`     AS `A_PermisConduire`,
  `A`.`DateNaissance`      AS `A_DateNaissance`,
  `A`.`Occupation`         AS `A_Occupation`,
  `A`.`Employeur`          AS `A_Employeur`,
  `A`.`Adresse`            AS `A_Adresse`,
  `A`.`Ville`              AS `A_Ville`,
  `A`.`CodePostal`         AS `A_CodePostal`,
  `A`.`Courriel`           AS `A_Courriel`,
  `A`.`Antecedents`        AS `A_Antecedents`,
  `A`.`AntecedentsNote`    AS `A_AntecedentsNote`,
  `A`.`Contrat`            AS `A_Contrat`,
  `A`.`ContratNote`        AS `A_ContratNote`,
  `A`.`Annule`             AS `A_Annule`,
  `A`.`AnnuleNote`         AS `A_AnnuleNote`,
  `A`.`Consentement`       AS `A_Consentement`,
  `A`.`ConsentementNote`   AS `A_ConsentementNote`,
  `A`.`AttDe`              AS `A_AttDe`,
  `FC`.`PKFicheClient`     AS `FC_PKFicheClient`,
  `FC`.`FKLangue`          AS `FC_FKLangue`,
  `FC`.`FKCabinet`         AS `FC_FKCabinet`,
  `FC`.`FKSucc`            AS `FC_FKSucc`,
  `FC`.`FKModule`          AS `FC_FKModule`,
  `FC`.`FKEmploye`         AS `FC_FKEmploye`,
  `FC`.`FKClient`          AS `FC_FKClient`,
  `FC`.`FKAssure`          AS `FC_FKAssure`,
  `FC`.`Reference`         AS `FC_Reference`,
  `FC`.`Solicitation`      AS `FC_Solicitation`,
  `FC`.`LienNoClient`      AS `FC_LienNoClient`,
  `FC`.`Interet`           AS `FC_Interet`,
  `FC`.`HonProf`           AS `FC_HonProf`,
  `FC`.`TPA`               AS `FC_TPA`,
  `S`.`ID`                 AS `S_ID`,
  `S`.`NomCourtFR`         AS `S_NomCourtFR`,
  `S`.`FKCabinet`          AS `S_FKCabinet`,
  `S`.`NomCourtEN`         AS `S_NomCourtEN`,
  `S`.`NomLongFR`          AS `S_NomLongFR`,
  `S`.`NomLongEN`          AS `S_NomLongEN`,
  `S`.`Adresse1`           AS `S_Adresse1`,
  `S`.`Adresse2`           AS `S_Adresse2`,
  `S`.`TauxInteret`        AS `S_TauxInteret`,
  `S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`,
  `S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`,
  `S`.`TelBurreau`         AS `S_TelBurreau`,
  `S`.`TelFax`             AS `S_TelFax`,
  `S`.`TelSansFrais`       AS `S_TelSansFrais`,
  `S`.`Courriel`           AS `S_Courriel`,
  `S`.`Website`            AS `S_Website`,
  `S`.`Code`               AS `S_Code`,
  `S`.`CodeGL`             AS `S_CodeGL`,
  `S`.`Proprietaire`       AS `S_Proprietaire`,
  `E`.`PKEmployer`         AS `E_PKEmployer`,
  `E`.`Prenom`             AS `E_Prenom`,
  `E`.`Nom`                AS `E_Nom`,
  CAST(CONCAT(`E`.`Prenom`,_utf8' ',`E`.`Nom`) AS CHAR CHARSET utf8) AS `E_NomComplet`,
  `E`.`EstActif`           AS `E_EstActif`,
  `E`.`DroitAdmin`         AS `E_DroitAdmin`,
  `E`.`DroitProd`          AS `E_DroitProd`,
  `E`.`DroitUtil`          AS `E_DroitUtil`,
  `E`.`CodeUtil`           AS `E_CodeUtil`,
  `E`.`Password`           AS `E_Password`,
  `E`.`Image`              AS `E_Image`,
  `E`.`Langue`             AS `E_Langue`,
  `E`.`FKCabinet`          AS `E_FKCabinet`,
  `E`.`CurrentlyLoggedIn`  AS `E_CurrentlyLoggedIn`,
  `E`.`Email`              AS `E_Email`,
  `E`.`Telephone`          AS `E_Telephone`,
  `E`.`TelBur`             AS `E_TelBur`,
  `MD`.`PkModule`          AS `MD_PkModule`,
  `MD`.`FkCabinet`         AS `MD_FkCabinet`,
  `MD`.`FkSuccursale`      AS `MD_FkSuccursale`,
  `MD`.`CodeModule`        AS `MD_CodeModule`,
  `MD`.`ModuleStart`       AS `MD_ModuleStart`,
  `MD`.`ModuleEnd`         AS `MD_ModuleEnd`,
  `MD`.`CustomOrder`       AS `MD_CustomOrder`,
  `Prm1`.`DescFR`          AS `Prm1_DescFR`,
  `Prm1`.`DescEN`          AS `Prm1_DescEN`,
  `Prm2`.`DescFR`          AS `Prm2_DescFR`,
  `Prm2`.`DescEN`          AS `Prm2_DescEN`"";

SET pRequete =""FROM `Polices` `P`
			LEFT JOIN `lstStatusPolice` `SP`
              ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice`
			LEFT JOIN `Classes` `CL`
			  ON `P`.`FKClasse` = `CL`.`PKClasse`
			LEFT JOIN `CieDetails` `CI`
			  ON `P`.`FKCie` = `CI`.`PKCieDetail`
			LEFT JOIN `Genres` `G`
			  ON `P`.`FKGenre` = `G`.`PKGenre`
			LEFT JOIN `LstMode` `M`
			  ON `P`.`FKMode` = `M`.`PKMode`
			LEFT JOIN `Clients` `C`
			  ON `P`.`FKClient` = `C`.`PKClient`
			LEFT JOIN `Clients` `A`
			  ON `P`.`FKAssure` = `A`.`PKClient`
			LEFT JOIN `PromoteurPolice` `Prm1`
			  ON `P`.`FKPromoteurPolice1` = `Prm1`.`PKPromoteurPolice`
			LEFT JOIN `PromoteurPolice` `Prm2`
			  ON `P`.`FKPromoteurPolice2` = `Prm2`.`PKPromoteurPolice`
			LEFT JOIN `eMail` `eMc`
			  ON `eMc`.`PKeMail` = `C`.`Courriel`
            LEFT JOIN `eMail` `eMa`
              ON `eMa`.`PKeMail` = `A`.`Courriel`
			LEFT JOIN `FicheClient` `FC`
			  ON `P`.`FKFicheClient` = `FC`.`PKFicheClient`
			LEFT JOIN `Succursales` `S`
			  ON `P`.`FKSuccursales` = `S`.`ID`
			LEFT JOIN `Employers` `E`
			  ON `P`.`FKEmployer` = `E`.`PKEmployer`
			LEFT JOIN `Modules` `MD`
			  ON `P`.`FKModule` = `MD`.`PkModule`
			LEFT JOIN `Cies` `Cie`
			  ON `Cie`.`PKCie` = `CI`.`FKCie`
			LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM
			  ON CPM.FKFicheClient = P.`FKFicheClient`
				AND CPM.NoPolice = P.`PoliceNum`
			LEFT JOIN CommProp AS CP
			  ON CP.`FKFicheClient` = P.`FKFicheClient`
			  AND CP.`NoPolice` = P.`PoliceNum`
			  AND CP.`DlSequence` = CPM.MaxSequence
			LEFT JOIN Financiers AS F
			  ON F.PKFinancier = P.FKFinancier
			LEFT JOIN PhoneNumber AS PN
			  ON PN.`FKClient` = C.`PKClient`
			  AND PN.`Actif`
			  AND PN.`Main`
			LEFT JOIN PhoneNumberType AS PNT
			  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`"";
	IF pGroup = """" THEN
		SET pGroup = ""GROUP BY P.PKPolice"";
	END IF;
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
	END IF;

    PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
END"

    ' CPM keeps the highest DLSequence per FKFicheClient and NoPolice, so CP joins only commission
    ' rows carrying that sequence for the policy's PoliceNum. CP, F, eMc, eMa and PNT feed no
    ' default column and are reachable only through caller-supplied pChamps, pWhere or pOrder. The
    ' insured's phones (A_TelCell, A_TelTrav, A_Telephone) come from the Clients columns, while
    ' only client C gets PhoneNumber data.
    AddToDictio("SP_V_DetailsPolicesRapport", pRoutine)

  End Sub
  ''' <summary>
  ''' Defines SP_V_SimpleSearch, with one row per client by default. It returns names in two orders,
  ''' active phone numbers, address, one email, client file, relation, policy or life-policy number,
  ''' branches, modules, producers and profile.
  ''' </summary>
  Private Sub UpdateSimpleSearch()
    Dim pRoutine As mEvroren.Routine = Nothing
    pRoutine.ChangeTab = False
    pRoutine.RoutineType = e_RoutineType.StoredProc
    ' Same argument order and splicing as the other four-parameter procedures. An empty pGroup
    ' becomes GROUP BY C.PKClient.
    pRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' FicheClient and LstRelationIndividu use inner JOINs, so a client without a matching fiche or
    ' relation row is never returned. The Polices, PoliceVie and Factures joins multiply each
    ' phone row by the client's policies and invoices, which is why every GROUP_CONCAT here uses
    ' DISTINCT; without it, a number would repeat once per policy. Only emails that are active
    ' with FaceType 0 and FKProp 0 are joined. PoliceNum and NoPolice come from Polices when a
    ' policy row exists and from PoliceVie otherwise, taken from one of the client's grouped rows.
    pRoutine.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
SET pChampsDefault = "" `C`.`PKClient`       AS `PKClient`,
			  Trim(`C`.`Prenom`)         AS `Prenom_Client`,
			  Trim(`C`.`Nom`)            AS `Nom_Client`,
			  TRIM(IF(TRIM(`C`.`Nom`) <> '' AND TRIM(`C`.`Prenom`) <> '', CONCAT(`C`.`Nom`,_utf8', ',`C`.`Prenom`), IF(TRIM(`C`.`Nom`) <> '',`C`.`Nom`, `C`.`Prenom`))) AS `Nom_Complet_Client`,
			  TRIM(IF(TRIM(`C`.`Prenom`) <> '' AND TRIM(`C`.`Nom`) <> '',CONCAT(`C`.`Prenom`,_utf8' ',`C`.`Nom`), IF(TRIM(`C`.`Prenom`) <> '',`C`.`Prenom`, `C`.`Nom`))) AS `Prenom_Complet_Client`,
			  GROUP_CONCAT(DISTINCT IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
			  GROUP_CONCAT(DISTINCT IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
			  GROUP_CONCAT(DISTINCT IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
			  GROUP_CONCAT(DISTINCT IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
			  GROUP_CONCAT(DISTINCT IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
			  GROUP_CONCAT(DISTINCT IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
			  GROUP_CONCAT(DISTINCT IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
			  `C`.`Rue`            AS `Rue`,
			  `C`.`App`            AS `App`,
			  `C`.`Ville`          AS `Ville`,
			  `C`.`CodePostal`     AS `CodePostal`,
			  `C`.`Province`       AS `Province`,
			  CONCAT(`C`.`Rue`,_utf8' ',`C`.`App`,_utf8', ',`C`.`Ville`,_utf8', ',`C`.`CodePostal`,_utf8', ',`C`.`Province`) AS `Addresse_Complete`,
			  (EM.`eMail`)         AS `Courriel`,
			  `FC`.`FKCabinet`     AS `Cabinet`,
			  `FC`.`FKCabinet`     AS `FkCabinet`,
			  `RI`.`DescFR`        AS `Ri_DescFR`,
			  `RI`.`DescEN`        AS `Ri_DescEN`,
			  `FC`.`PKFicheClient` AS `No_Fiche_Client`,
			  IF(P.`PKPolice` IS NULL, PV.`PoliceNum`,`P`.`PoliceNum`) AS `PoliceNum`,
			  IF(P.`PKPolice` IS NULL,PV.`NoPolice`,`P`.`NoPolice`) AS `NoPolice`,
			  `Statut`.`DescFR`    AS `Statut_DescFR`,
			  `Statut`.`DescEN`    AS `Statut_DescEN`,
			  `S1`.`NomLongFR`     AS `S1_NomLongFR`,
			  `S1`.`NomLongEN`     AS `S1_NomLongEN`,
			  `S1`.`ID`            AS `S1_ID`,
			  `S2`.`NomLongFR`     AS `S2_NomLongFR`,
			  `S2`.`NomLongEN`     AS `S2_NomLongEN`,
			  `S2`.`ID`            AS `S2_ID`,
			  `M1`.`CodeModule`    AS `M1_CodeModule`,
			  `M2`.`CodeModule`    AS `M2_CodeModule`,
			  `M1`.`PkModule`      AS `M1_PkModule`,
			  `M2`.`PkModule`      AS `M2_PkModule`,
			  `E1`.`PKEmployer`    AS `E1_PkProd`,
			  `E2`.`PKEmployer`    AS `E2_PkProd`,
			  CONCAT(`E1`.`Prenom`,_utf8' ',`E1`.`Nom`) AS `E1_Producteur`,
			  CONCAT(`E2`.`Prenom`,_utf8' ',`E2`.`Nom`) AS `E2_Producteur`,
			  PR.`Code` AS CodeProfil,
			  PR.DescFR AS ProfilFR,
			  PR.DescEN AS ProfilEN,
			  FC.`Reference` AS FC_Reference"";
SET pRequete = ""FROM  `Clients` `C`
		LEFT JOIN eMail AS EM
		  ON EM.FKClient = C.PKClient
		  AND EM.Actif
		  AND EM.FaceType = 0
		  AND EM.FKProp = 0
		JOIN `FicheClient` `FC`
		  ON `C`.`FKFicheClient` = `FC`.`PKFicheClient`
		JOIN `LstRelationIndividu` `RI`
		  ON `C`.`FKRelIndividu` = `RI`.`PKRelIndividu`
		LEFT JOIN `Polices` `P`
		  ON `FC`.`PKFicheClient` = `P`.`FKFicheClient`
		LEFT JOIN PoliceVie AS PV
		  ON PV.FKFicheClient = FC.PKFicheClient
		LEFT JOIN `LstStatut` `Statut`
		  ON `Statut`.`PKStatut` = `P`.`FKStatusPolice`
		LEFT JOIN `Succursales` `S1`
		  ON `S1`.`ID` = `P`.`FKSuccursales`
		LEFT JOIN `Succursales` `S2`
		  ON `S2`.`ID` = `FC`.`FKSucc`
		LEFT JOIN `Modules` `M1`
		  ON `M1`.`PkModule` = `P`.`FKModule`
		LEFT JOIN `Modules` `M2`
		  ON `M2`.`PkModule` = `FC`.`FKModule`
		LEFT JOIN `Employers` `E1`
		  ON `E1`.`PKEmployer` = `FC`.`FKEmploye`
		LEFT JOIN `Employers` `E2`
		  ON `E2`.`PKEmployer` = `P`.`FKEmployer`
		LEFT JOIN Profils AS PR
		  ON FC.FKProfil = PR.PKProfil
		LEFT JOIN Factures AS F
		  ON F.FkFicheClient = P.FKFicheClient
		  AND F.PKPolice = P.PoliceNum
		LEFT JOIN PhoneNumber AS PN
		  ON PN.`FKClient` = C.`PKClient`
		  AND PN.`Actif`
		LEFT JOIN PhoneNumberType AS PNT
		  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`"";
IF pGroup = """" then
  SET pGroup = ""GROUP BY C.PKClient"";
END IF;
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
END IF;
  
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
  
END"
    ' In the registered body, Nom_Complet_Client reads 'Nom, Prenom' and Prenom_Complet_Client
    ' reads 'Prenom Nom' when both parts are non-blank; otherwise each is just the non-blank part.
    ' Prenom 'A' and Nom 'B' give 'B, A' and 'A B', and with Nom '' both give 'A'. Cabinet and
    ' FkCabinet both carry FC.FKCabinet. E1 is the client file's employee and E2 the policy's
    ' employee.
    AddToDictio("SP_V_SimpleSearch", pRoutine)
  End Sub


End Module
