' Applies one batch of schema and report changes to a MySQL database, using the shared connection
' held in mEvroren and the report-table helper. Column changes and additions come first. Report
' definitions follow for the payable report, a dynamic-SQL stored procedure and the
' financed-policy report. The telephone-provider data comes last: a lookup table, matching key
' columns on B2B2C and Licences, and a trigger that copies the licence value into new B2B2C rows.
' The trigger reads Licences.FKFournisseurTel, so it depends on that column being added earlier in
' the same run.
Partial Public Module Changement_1_16

    ''' <summary>
    ''' Steps run top to bottom with no branching, and each call carries its own SQL. Order matters
    ''' only where a later statement reads a column or table an earlier one creates, as with the
    ''' telephone-provider steps at the end.
    ''' </summary>
    Private Sub ChangementZenmelia_1_16_80()

        ' Only TextFR and the type TEXT are passed as identifying arguments, yet the SQL changes
        ' both TextFR and TextEN in one ALTER. Each becomes utf8 with utf8_unicode_ci collation
        ' and allows NULL.
        mEvroren.G_DBConnection.AlterColumnToTable("TachesPregenere", "TextFR", "TEXT",
            "ALTER TABLE `TachesPregenere`
CHANGE `TextFR` `TextFR` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
CHANGE `TextEN` `TextEN` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

        ' Adds a nullable 20-character TacheAutoType column; rows that exist before the change
        ' hold NULL until something writes to them.
        mEvroren.G_DBConnection.AddColumnToTable("EmployesPreference", "TacheAutoType",
            "ALTER TABLE `EmployesPreference` ADD COLUMN `TacheAutoType` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", True, "DATABASE()")

        ' Adds a nullable TacheFiltrePopUp column of up to 500 characters to Succursales, with the
        ' same utf8 collation as the other text columns in this batch.
        mEvroren.G_DBConnection.AddColumnToTable("Succursales", "TacheFiltrePopUp",
            "ALTER TABLE Succursales ADD COLUMN TacheFiltrePopUp VARCHAR (500) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", True, "DATABASE()")

        ' Replaces the selected columns of the Payable_Ass report. Payable is filled only when the
        ' company's FKMode is 1 and Recevable only when it is 2; the other column is 0. For mode 1
        ' with fees 10, tax 9 on an 'Assureur' company, gross 100, commission 15 and
        ' IncCommissionPayable false, Payable is 10 + 9 + 100 - 15 = 104; with
        ' IncCommissionPayable true the commission stays in, giving 119. Fee sums inside Payable
        ' and Recevable fall back to 0 through IFNULL, but FraisDivers has no fallback and is NULL
        ' when no fee rows match.
        UpdateRapportTable.UpdateTable("Payable_Ass",
            "O.PkOperation,
IF(LCSC.GroupFacture AND LCSC.`Code` <> 'J', TRUE, FALSE) AS IsFacture,
Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
O.`TauxComiComp` AS TauxComiComp,
`MontantComiComp`,
IF(Ci.FKMode = 1, IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`), 0) AS Payable,
IF(Ci.FKMode = 2, IFNULL(SUM(VMTF.MtFDCabinet + VMTF.MtFDProd),0)+IF(Ci.`Tax`='Cabinet', `MontantTaxe`, 0) + `MontantComiComp` + O.Honoraire, 0) AS Recevable,
O.Honoraire AS Honoraire,
IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0) AS HonoraireCie,
Ci.NomCourtFR, 
Ci.NomCourtEN,
Ci.FKRegroupementDeCies", UpdateRapportCol.SelectColumns)

        ' Registers the stored procedure by name with its parameters and body. The body joins
        ' "Select", the field list, the FROM block, pWhere, pGroup and pOrder with spaces and adds
        ' no keywords, so callers pass whole clauses or empty strings; a NULL argument makes
        ' MySQL's CONCAT return NULL. A blank pChamps selects the default list. PREPARE needs a
        ' literal or user variable, hence @pRequete. The CPM subquery keeps the highest DLSequence
        ' per client file and policy number, so CommProp joins only its latest sequence. CP and
        ' Financiers go unused by the default fields and serve custom field lists.
        AddToDictio("SP_V_DetailsPolicesRapport", New mEvroren.Routine With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc,
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)",
            .RoutineDefinition = "BEGIN 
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
  `DateSelberix`( 
`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`, 
  `DateSelberix`( 
`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`, 
  `P`.`DateEcheance`       AS `P_DateEcheance`, 
  `DateSelberix`( 
`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`, 
  `DateSelberix`( 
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
  `C`.`Telephone`          AS `C_Telephone`, 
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
  `MD`.`CustomOrder`       AS `MD_CustomOrder`""; 
   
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
			  ON F.PKFinancier = P.FKFinancier ""; 
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
          END IF; 
           
          PREPARE stmt FROM @pRequete; 
	  EXECUTE stmt; 
END"
        })

        ' Restricts the police_financees report to policies whose FKFinancier is greater than 0.
        ' Policies holding 0 or NULL drop out, since NULL > 0 is not true.
        UpdateRapportTable.UpdateTable("police_financees", "FKFinancier > 0", UpdateRapportCol.Where)

        ' Sets the twenty detail columns of police_financees. Client names are built in both
        ' first-last and last-first order. The financier names come through alias F, so the
        ' report's query must join Financiers under that alias.
        UpdateRapportTable.UpdateTable("police_financees",
               "P.FKFicheClient, 
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, 
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert, 
CI.NomCourtFR  AS CI_NomCourtFR, 
CI.NomCourtEN  AS CI_NomCourtEN, 
M.CodeFR  AS M_CodeFR, 
M.CodeEN  AS M_CodeEN, 
P.NoPolice, 
P.PoliceNum, 
P.DateEffective, 
P.DateEcheance, 
CL.DescCourtFR  AS CL_DescCourtFR, 
CL.DescCourtEN  AS CL_DescCourtEN, 
PrimeTotal AS Prime, 
Solde AS Solde, 
CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel, 
E.CodeUtil, 
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,
F.NomMoyenFR,
F.NomMoyenEN", UpdateRapportCol.SelectColumns)

        ' Defines the footer for the same report. It keeps all twenty aliases in the same
        ' positions as the detail list, with empty strings everywhere except Prime and Solde,
        ' which are summed over the selected rows. A column added to the detail list needs a
        ' placeholder here at the same position to keep the two lists matching column for column.
        UpdateRapportTable.UpdateTable("police_financees",
               "'' AS FKFicheClient,
'' AS Cli_Nom,
'' AS Cli_NomInvert,
'' AS CI_NomCourtFR,
'' AS CI_NomCourtEN,
'' AS M_CodeFR,
'' AS M_CodeEN,
'' AS NoPolice,
'' AS PoliceNum,
'' AS DateEffective,
'' AS DateEcheance,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
SUM(PrimeTotal) AS Prime,
SUM(Solde) AS Solde,
'' AS Tel,
'' AS CodeUtil,
'' AS E_Nom,
'' AS NomMoyenFR,
'' AS NomMoyenEN", UpdateRapportCol.FooterSum)

        ' Adds ColumnValue right after ColumnName, then sets it to 1 only for rows whose
        ' ColumnName is 'HasAddiEmploye'; every other existing row keeps NULL. Both statements sit
        ' in one string, so the UPDATE runs after the column exists.
        mEvroren.G_DBConnection.AddColumnToTable("EmetteurFiltreDocument", "ColumnValue",
            "ALTER TABLE `EmetteurFiltreDocument` ADD COLUMN `ColumnValue` INT (11) NULL AFTER `ColumnName`;" &
            "UPDATE EmetteurFiltreDocument SET ColumnValue = 1 WHERE ColumnName = 'HasAddiEmploye'", True, "DATABASE()")

        ' Adds the provider key to B2B2C and fills it from the licence flags. Each UPDATE joins
        ' Licences with no ON condition, so every B2B2C row is set whenever any licence row has
        ' that flag. The statements run in order and each overwrites the one before, so the last
        ' true flag wins: with AccessFoneco and AccessTAPI both set, rows get 2 and then 4.
        mEvroren.G_DBConnection.AddColumnToTable("B2B2C", "FKFournisseurTel",
            "ALTER TABLE B2B2C ADD COLUMN `FKFournisseurTel` SMALLINT (3) NULL;
UPDATE B2B2C AS B JOIN Licences AS L SET B.FKFournisseurTel = 1 WHERE L.AccessB2B2C;
UPDATE B2B2C AS B JOIN Licences AS L SET B.FKFournisseurTel = 2 WHERE L.AccessFoneco;
UPDATE B2B2C AS B JOIN Licences AS L SET B.FKFournisseurTel = 3 WHERE L.AccessMCJ;
UPDATE B2B2C AS B JOIN Licences AS L SET B.FKFournisseurTel = 4 WHERE L.AccessTAPI;", True, "DATABASE()")

        ' Creates the provider lookup table and inserts the four names in the order B2B2C, Foneco,
        ' MCJ, TAPI. On a new table with default auto-increment settings they receive keys 1 to 4,
        ' the same numbers the flag updates around this call assign.
        mEvroren.G_DBConnection.CreateTableWhitSql("FournisseurTel",
            "CREATE TABLE `FournisseurTel` (
  `PKFournisseurTel` SMALLINT (4) NOT NULL AUTO_INCREMENT,
  `NomFournisseur` VARCHAR (50) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKFournisseurTel`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO FournisseurTel (NomFournisseur) VALUES ('B2B2C'),('Foneco'),('MCJ'),('TAPI');", "0", "DATABASE()")

        ' Adds the same provider key to Licences after AccessTAPI. It fills the key with the same
        ' 1-to-4 mapping and last-flag-wins order as on B2B2C, so both tables start out agreeing.
        mEvroren.G_DBConnection.AddColumnToTable("Licences", "FKFournisseurTel",
            "ALTER TABLE Licences ADD COLUMN `FKFournisseurTel` SMALLINT (3) NULL AFTER `AccessTAPI`;
UPDATE Licences SET FKFournisseurTel = 1 WHERE AccessB2B2C;
UPDATE Licences SET FKFournisseurTel = 2 WHERE AccessFoneco;
UPDATE Licences SET FKFournisseurTel = 3 WHERE AccessMCJ;
UPDATE Licences SET FKFournisseurTel = 4 WHERE AccessTAPI;", True, "DATABASE()")

        ' Creates a BEFORE INSERT trigger on B2B2C that replaces any FKFournisseurTel supplied by
        ' the insert with the value read from Licences. The scalar subquery needs Licences to hold
        ' at most one row: with none it yields NULL, and with several MySQL raises an error and
        ' the insert fails. Because it reads Licences.FKFournisseurTel, it must come after that
        ' column is added above.
        mEvroren.G_DBConnection.GenerateTrigger("B2B2C", "B2B2C_BeforeInsert", "BEFORE INSERT",
                                               "BEGIN
		SET @Fournisseur = (SELECT FKFournisseurTel FROM Licences);
		SET new.FKFournisseurTel = @Fournisseur ;
END;", True)

    End Sub

End Module
