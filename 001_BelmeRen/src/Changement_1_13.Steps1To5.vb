' Applies a set of schema and report changes to the MySQL database through the shared connection
' and the routine dictionary. Step 1 adds a note column to CommProp. It then registers a stored
' procedure that builds a policy query from caller-supplied fragments and joins each policy to its
' latest CommProp row. Next it rewrites the detail and footer columns of the echeance report so
' both carry that note, and it finishes by widening a phone column in Factures. Step 5 has no
' changes of its own and only calls two other step methods in a fixed order.
Imports System.Data.SqlServerCe

Imports BelmeRen.Module.Dictio


Partial Public Module Changement_1_13
   Private Sub ChangementDavid_1_13_1()
      ' Runs first so that CommProp already has NoteInfoSup before anything below selects
      ' CP.NoteInfoSup. The column is nullable, so existing rows read NULL for the note. The third
      ' argument is the full DDL statement that performs the change.
      mEvroren.G_DBConnection.AddColumnToTable("CommProp", "NoteInfoSup", "ALTER TABLE `CommProp` ADD COLUMN `NoteInfoSup` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Note pour Galverex';", True, "DATABASE()")

      '---------------------------------------------------------------------
      ' SP_V_DetailsPolicesRapport
      '---------------------------------------------------------------------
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
				AND CP.`DlSequence` = CPM.MaxSequence ""; 
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
          END IF; 
           
          PREPARE stmt FROM @pRequete; 
	  EXECUTE stmt; 
END"
      })

      ' Sets the detail columns of the echeance report using the aliases that the procedure's FROM
      ' clause defines (P, C, CI, M, CL, E, CP), so renaming an alias there means editing these
      ' lists too. PrimeContrat scales PrimeAnnuel by Periode/12: 1200 with Periode 6 gives
      ' 1200*6/12 = 600. Solde*-1 flips the sign, so -250 shows as 250. TRIM drops the padding
      ' space when a name part is empty, so an empty Prenom gives 'Nom' rather than ' Nom'.
      ' MySQL's CONCAT yields NULL if any part is NULL, so Cli_Addr or Tel is NULL when one of its
      ' pieces is.
      UpdateRapportTable.UpdateTable("echeance",
                         "P.FKFicheClient, 
TRIM(CONCAT(C.Prenom,"" "",C.Nom)) AS Cli_Nom,  
TRIM(CONCAT(C.Nom,"" "",C.Prenom)) AS Cli_NomInvert, 
 TRIM(CONCAT(C.Rue,"" "",C.Ville,"" "",C.CodePostal)) AS Cli_Addr, 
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
P.PrimeTotal AS Prime,  
P.PrimeAnnuel,  
P.PrimeAnnuel*P.Periode/12 as PrimeContrat,  
P.Solde*-1 AS Solde,  
CONCAT(C.TelCell,"" "",C.TelTrav,"" "",C.Telephone) AS Tel,  
E.CodeUtil,  
CONCAT(E.Prenom,"" "",E.Nom) AS E_Nom, 
CP.NoteInfoSup", UpdateRapportCol.SelectColumns)

      ' Sets the footer row of the same report. It repeats the detail list alias for alias in the
      ' same order, 22 columns, with '' for text columns and SUM for the four amounts, so each
      ' total lines up under its detail column. NoteInfoSup appears here as '' for that reason,
      ' and a column added to one list needs its twin in the other.
      ' SUM(P.PrimeAnnuel*P.Periode/12) adds the per-row contract premiums, so rows of 600 and 300
      ' total 900.
      UpdateRapportTable.UpdateTable("echeance",
                         "'' AS FKFicheClient, 
 '' AS Cli_Nom, 
 '' AS Cli_NomInvert, 
 '' AS Cli_Addr, 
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
 SUM(P.PrimeTotal) AS Prime, 
 SUM(P.PrimeAnnuel) AS PrimeAnnuel, 
 SUM(P.PrimeAnnuel*P.Periode/12) AS PrimeContrat, 
 SUM(P.Solde*-1) AS Solde, 
 '' AS Tel, 
 '' AS CodeUtil, 
 '' AS E_Nom, 
 '' AS NoteInfoSup", UpdateRapportCol.FooterSum)

      ' Widens TelSansFraisCourtier in Factures to a nullable utf8 VARCHAR(60). The third argument
      ' names the target type and the fourth is the DDL that applies it.
      mEvroren.G_DBConnection.AlterColumnToTable("Factures", "TelSansFraisCourtier", "VARCHAR(60)", "ALTER TABLE `Factures` CHANGE `TelSansFraisCourtier` `TelSansFraisCourtier` VARCHAR(60) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)
      'Don't put anything after this line.

   End Sub

   ''' <summary>
   ''' Step 5 runs the two calls below one after the other, and the first finishes before the second
   ''' starts.
   ''' </summary>
   Private Sub Changement_1_13_5()
      ChangementZenmelia_1_13_5()
      ChangementIxmelix_1_13_5()
   End Sub

End Module
