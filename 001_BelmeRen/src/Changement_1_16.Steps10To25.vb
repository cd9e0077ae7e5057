' Applies the 1.16 database changes. It adds columns to several tables through
' G_DBConnection.AddColumnToTable, each with a raw MySQL ALTER statement, and rewrites the select
' list of the "SommaireComptab" report through UpdateRapportTable. It also registers the text of a
' stored procedure under "SP_V_DetailsPolicesAvecCouleurs" with AddToDictio. The procedure text
' selects Polices.FKCautionementLink, a column that the same method adds earlier.
' Changement_1_16_25 does no work of its own and only calls two other changement routines one
' after the other.
Imports System
Imports System.Windows.Forms

Partial Public Module Changement_1_16

  ''' <summary>
  ''' Runs its steps strictly in sequence. Each schema call passes the table, the column, the full
  ''' ALTER statement, True and the "DATABASE()" schema expression, so the statement text alone
  ''' decides the new column's type, default and position.
  ''' </summary>
  Private Sub changementMaxime_1_16_10()

    G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_ChangerAdressFacture", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_ChangerAdressFacture` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")
    ' A single ALTER adds four address columns, but only "Rue" is passed as the column argument.
    ' The AFTER clauses chain them so they land in the order Commentaire, Rue, Ville, Province,
    ' CodePostal, with CodePostal capped at 20 characters.
    G_DBConnection.AddColumnToTable("FactureCommentaireHistorique", "Rue", "ALTER TABLE `FactureCommentaireHistorique` " & vbCrLf &
                                                                           "ADD COLUMN `Rue` VARCHAR(250) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Commentaire`, " & vbCrLf &
                                                                           "ADD COLUMN `Ville` VARCHAR(250) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Rue`, " & vbCrLf &
                                                                           "ADD COLUMN `Province` VARCHAR(250) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Ville`, " & vbCrLf &
                                                                           "ADD COLUMN `CodePostal` VARCHAR(20) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Province`;", True, "DATABASE()")


    Dim pTextValue As String = "SommaireComptab"

    Dim pColAddSelect As String

    ' Sums inside the GroupFacture = 1 rows split the amounts. CAR_Fact adds
    ' MontantBrut+MontantTaxe for TypePol 'A', plus, for non-DIV codes, the fee (zeroed when
    ' HonPayedByCie is true, with NULL read as false) and FDMontant+FDMontantTaxe. Example: brut
    ' 100, tax 9, fee 20, FD 5+1 gives 135. Tax goes to TPA_Paya when Ci.Tax is 'Assureur' and to
    ' TPA otherwise, including a NULL Tax, so each tax amount counts once.
    pColAddSelect = "'' AS TEXT," & vbCrLf &
    "SUM(IF(LCSC.`GroupFacture` = 1, IF(O.TypePol = 'A',MontantBrut+MontantTaxe,0)+IF(O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe,0),0)) AS CAR_Fact," & vbCrLf &
    "SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantBrut`- MontantComiComp,0)) AS Prime," & vbCrLf &
    "SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantComiComp`,0)) AS MontantComiComp," & vbCrLf &
    "SUM(IF(Ci.`Tax` = 'Assureur' AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA_Paya," & vbCrLf &
    "SUM(IF( (Ci.`Tax` <> 'Assureur' OR Ci.Tax IS NULL) AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA,"

    ' Hon and HonByCies split Honoraire on the same HonPayedByCie test. The Encaissement,
    ' Remboursement, Ajustement and NSF families multiply by LCSC.DebitCredit so that credits and
    ' debits carry their sign. NSF = 2 rows count every component, while NSF = 3 rows count only
    ' the fee and FD. Taux gives commission over brut as a percent rounded to 2 places: 15 over
    ' 100 gives 15.00, and a zero brut total yields NULL under MySQL division.
    pColAddSelect = pColAddSelect & vbCrLf &
    "SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire),0)) AS Hon," & vbCrLf & "SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0),0)) AS HonByCies," & vbCrLf &
    "SUM(IF(O.`Code` <> 'DIV' AND O.NSF = 0 AND LCSC.`GroupFacture` = 1,O.FDMontant + O.FDMontantTaxe,0)) AS FraisDivers," & vbCrLf &
    "SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS CAR_Interets," & vbCrLf &
    "SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS Interets," & vbCrLf &
    "SUM(IF(LCSC.`Code` = 'ACP',O.`MontantBrut`,0)) AS Acompte," & vbCrLf &
    "SUM(IF(LCSC.`Code` IN ('E','F') AND O.`NSF` <= 1,(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Encaissement," & vbCrLf &
    "SUM(IF(LCSC.`Code` IN ('E','F') AND O.`NSF` <= 1,(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Encaissement," & vbCrLf &
    "SUM(IF(LCSC.`Code` IN ('E','F') AND O.`NSF` <= 1, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Encaissement," & vbCrLf &
    "SUM(IF(LCSC.`Code` = 'M',(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Remboursement," & vbCrLf &
    "SUM(IF(LCSC.`Code` = 'M',(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Remboursement," & vbCrLf &
    "SUM(IF(LCSC.`Code` = 'M', (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Remboursement," & vbCrLf &
    "SUM(IF(O.`NSF` = 2, (O.`MontantBrut` + O.`MontantTaxe` + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS NSF," & vbCrLf &
    "SUM(IF(O.`NSF` = 3, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`, 0)) AS Hon_NSF," & vbCrLf &
    "SUM(IF(O.`NSF` = 3 , (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_NSF," & vbCrLf &
    "SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Ajustement," & vbCrLf &
    "SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Ajustement," & vbCrLf &
    "SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Ajustement," & vbCrLf &
    "SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) AS AgenceDirect," & vbCrLf &
    "SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) AS Commission," & vbCrLf &
    "ROUND(SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) / SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) * 100,2) AS Taux," & vbCrLf &
    "SUM(IF( LCSC.`Code` IN('E','M','T','F'),`MontantTaxe` * -1,0)) AS PAYABLE_TPA," & vbCrLf &
    "SUM(IF(LCSC.`GroupFacture` = 1, F.`FDAssu`,0)) AS FDAssu," & vbCrLf &
    "SUM(IF(LCSC.`GroupFacture` = 1, F.`FDCab`+F.`FDProd`+F.`FDUser`+F.`FDSuc`+F.`FDAutre`,0)) AS FDAutre," & vbCrLf &
    "O.FKSuccursale AS ID"
    ' Replaces the stored select columns of the "SommaireComptab" report with the list built
    ' above. The column string must keep its trailing "O.FKSuccursale AS ID" and must have no
    ' trailing comma after it.
    UpdateRapportTable.UpdateTable(pTextValue, pColAddSelect, UpdateRapportCol.SelectColumns)

    ' ShowByCie defaults to 1, so existing Cabinets rows keep showing by company. The other flags
    ' here default to 0.
    G_DBConnection.AddColumnToTable("Cabinets", "ShowByCie", "ALTER TABLE `Cabinets` ADD COLUMN `ShowByCie` TINYINT(1) DEFAULT 1 NULL;", True, "DATABASE()")
    ' FKCautionementLink has no default, so existing policies get NULL. The procedure below reads
    ' it through IFNULL(...,0) > 0, which treats NULL as having no link.
    G_DBConnection.AddColumnToTable("Polices", "FKCautionementLink", "ALTER TABLE `Polices` ADD COLUMN `FKCautionementLink` INT(11);", True, "DATABASE()")
    G_DBConnection.AddColumnToTable("Employers", "FKUtilisateurCaution", "ALTER TABLE `Employers` ADD COLUMN `FKUtilisateurCaution` INT(11)", True, "DATABASE()")

    Dim oRoutine As Routine = New Routine

    ' The routine is configured before registration. ChangeTab is False and the type marks it as a
    ' stored procedure rather than a function.
    oRoutine.ChangeTab = False
    oRoutine.RoutineType = e_RoutineType.StoredProc
    ' The procedure takes five parameters. pWhere and pGroup are appended as is after the joins,
    ' so callers must include the WHERE and GROUP BY keywords themselves. A NULL pOrder becomes an
    ' empty string, so no ordering is applied.
    oRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT, pFicheClient INT)"
    ' The procedure first rebuilds two temporary tables for the single client pFicheClient.
    ' SinistreTemp counts claims per policy. FaceTemp takes the UNION of the auto, home and
    ' commercial property rows, and because UNION removes duplicates, NbProp is 1 whenever any
    ' exists. The procedure then concatenates the SELECT and runs it as a prepared statement. A
    ' blank pChamps selects the default column list. The colour strings flag policies that have
    ' properties, a non-empty PWLien or a bond link, as well as policies that have claims.
    oRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	   
	DROP TEMPORARY TABLE IF EXISTS  SinistreTemp;
	CREATE TEMPORARY TABLE SinistreTemp (`FKFicheClient` INT(11),
	  `NoPolice` INT(11),
	  `NbSin` INT(11),
	  INDEX (`FKFicheClient`, `NoPolice`));

	INSERT INTO SinistreTemp (FKFicheClient,NoPolice,NbSin) (SELECT `FKFicheClient`, `NoPolice`, COUNT(`FKFicheClient`) AS `NbSin`
						  FROM `Sinistres` WHERE Sinistres.FKFicheClient = pFicheClient
						  GROUP BY `FKFicheClient`,`NoPolice`);

	DROP TEMPORARY TABLE IF EXISTS  FaceTemp;
	CREATE TEMPORARY TABLE FaceTemp (`FKFicheClient` INT(11),
	  `NoPolice` INT(11),
	  `NbProp` INT(11),
	  INDEX (`FKFicheClient`, `NoPolice`));

	INSERT INTO FaceTemp (FKFicheClient, NoPolice, NbProp)  (SELECT AHCP.`FKFicheClient` AS `FKFicheClient`,
						  AHCP.`NoPolice` AS `NoPolice`,
						  COUNT(AHCP.`FKFicheClient`) AS `NbProp`
						  FROM ((SELECT AP.`FKFicheClient` AS `FKFicheClient`,AP.`NoPolice` AS `NoPolice` FROM `AutoProp` AS AP WHERE AP.FKFicheClient = pFicheClient) UNION
								(SELECT HP.`FKFicheClient` AS `FKFicheClient`,HP.`NoPolice` AS `NoPolice` FROM `HabiProp` AS HP WHERE HP.FKFicheClient = pFicheClient) UNION
								(SELECT CP.`FKFicheClient` AS `FKFicheClient`,CP.`NoPolice` AS `NoPolice` FROM `CommProp` AS CP WHERE CP.FKFicheClient = pFicheClient)) AS AHCP
						  GROUP BY AHCP.`FKFicheClient`,AHCP.`NoPolice`);

	SET pChampsDefault = CONCAT(""
		`P`.`PKPolice`           AS `PKPolice`,
		`P`.`PoliceNum`          AS `PoliceNumOrder`,
		CAST(`P`.`PoliceNum` AS CHAR CHARSET utf8) AS `PoliceNum`,
		`P`.`FKMode`             AS `FKMode`,
		`P`.`FKCabinet`          AS `FKCabinet`,
		`P`.`FKSuccursales`      AS `FKSuccursales`,
		`P`.`FKFicheClient`      AS `FKFicheClient`,
		`P`.`FKAssure`           AS `FKAssure`,
		`P`.`FKEmployer`         AS `FKEmployer`,
		`P`.`FKCie`              AS `FKCie`,    
		`P`.`FKFinancier`        AS `FKFinancier`,
		`P`.`FKClasse`           AS `FKClasse`,
		`P`.`IsMaster`           AS `IsMaster`,
		IFNULL(`P`.`NoContractFinancement`,'') AS `F_NoContract`,
		CAST(`P`.`DateEffective` AS DATE) AS `DateEffective`,
		CAST(`P`.`DateEcheance` AS DATE) AS `DateEcheance`,
		DateDlk(CAST(`P`.`DateEcheance` AS DATE), 1) AS `DateEcheanceDlkEn`,
		DateDlk(CAST(`P`.`DateEcheance` AS DATE), 0) AS `DateEcheanceDlkFR`,
		CAST(`P`.`DateCreation` AS DATE) AS `DateCreation`,
		`P`.`Montant`            AS `Montant`,
		`P`.`PrimeTotal`         AS `PrimeTotal`,
		`P`.`PrimeAnnuel`        AS `PrimeAnnuel`,
		`P`.`SoldePrime`         AS `SoldePrime`,
		`P`.`SoldeNonTax`        AS `SoldeNonTax`,
		`P`.`SoldeTax`           AS `SoldeTax`,
		`P`.`SoldeHon`           AS `SoldeHon`,
		`P`.`Solde`              AS `Solde`,
		`P`.`SoldeAcompte`       AS `SoldeAcompte`,
		`P`.`Taxe`               AS `Taxe`,
		`P`.`Honoraire`          AS `Honoraire`,
		`P`.`CommissionPourcent` AS `CommissionPourcent`,
		`P`.`CommissionMontant`  AS `CommissionMontant`,
		`P`.`Notes`              AS `Notes`,
		`P`.`Groupe`             AS `Groupe`,
		`P`.`NoPolice`           AS `NoPolice`,
		`P`.`TaskDate`           AS `TaskDate`,
       `P`.`FKCautionementLink` AS `FKCautionementLink`,
		`SP`.`NomCourtFR`        AS `SP_NomCourtFR`,
		`SP`.`NomCourtEN`        AS `SP_NomCourtEN`,
		`SP`.`NomLongFR`         AS `SP_NomLongFR`,
		`SP`.`NomLongEN`         AS `SP_NomLongEN`,
		`SP`.`Code`              AS `SP_Code`,
		`CL`.`DescCourtFR`       AS `CL_DescCourtFR`,
		`CL`.`DescCourtEN`       AS `CL_DescCourtEN`,
		`CL`.`DescLongFR`        AS `CL_DescLongFR`,
		`CL`.`DescLongEN`        AS `CL_DescLongEN`,
		`CL`.`Classe`            AS `CL_Classe`,
		`CI`.`NomCourtFR`        AS `CI_NomCourtFR`,
		`CI`.`NomCourtEN`        AS `CI_NomCourtEN`,
		`CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,
		`CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,
		`CI`.`NomLongFR`         AS `CI_NomLongFR`,
		`CI`.`NomLongEN`         AS `CI_NomLongEN`,
		`CI`.`Couleur`           AS `CI_Couleur`,
		`G`.`DescCourtFR`        AS `G_DescCourtFR`,
		`G`.`DescCourtEN`        AS `G_DescCourtEN`,
		`G`.`DescLongFR`         AS `G_DescLongFR`,
		`G`.`DescLongEN`         AS `G_DescLongEN`,
		`M`.`TextFR`             AS `M_TextFR`,
		`M`.`TextEN`             AS `M_TextEN`,
		`M`.`CodeFR`             AS `M_CodeFR`,
		`M`.`CodeEN`             AS `M_CodeEN`,
		IFNULL(`F`.`ShortCode`,'')  AS `F_ShortCode`,
		IF((`NP`.`NbProp` > 0) OR (`P`.`PWLien` IS NOT NULL AND `P`.`PWLien` <> '') OR (IFNULL(P.FKCautionementLink,0) > 0),_utf8'0,0,200,0,1',_utf8'0,0,0,0,0') AS `GenreForeColor`,
		IF((`NS`.`NbSin` > 0),_utf8'0,180,0,0,1',_utf8'0,0,0,0,0') AS `LigneForeColor`,
		`P`.`PWLien`,
		  IF(P.HasScans,_utf8'255,255,255,0',_utf8'0') AS `ImageBackColor`,
		TRIM(Concat(`C`.`Prenom`, ' ' ,`C`.`Nom`))   AS `A_NomAssurer`,
			"", pFicheClient, "" AS SubRequestFicheClient"");
	SET pRequete = CONCAT(""FROM `Polices` `P`
			  LEFT JOIN `lstStatusPolice` `SP`
				ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice`
			  LEFT JOIN `Classes` `CL`
				ON `P`.`FKClasse` = `CL`.`PKClasse`
			  LEFT JOIN `CieDetails` `CI`
				ON `P`.`FKCie` = `CI`.`PKCieDetail`
			  LEFT JOIN `Genres` `G`
				ON `P`.`FKGenre` = `G`.`PKGenre`
			  LEFT JOIN Financiers AS F
				ON F.PKFInancier = IF(P.FKMode = 1,P.FKFinancier,P.PaymentMethod)
			  LEFT JOIN `LstMode` `M`
				ON `P`.`FKMode` = `M`.`PKMode`
			  LEFT JOIN FaceTemp AS `NP`
				ON  `P`.`FKFicheClient` = `NP`.`FKFicheClient` AND  `P`.`PoliceNum` = `NP`.`NoPolice`
			  LEFT JOIN SinistreTemp AS `NS`
				ON `P`.`FKFicheClient` = `NS`.`FKFicheClient`
				AND `P`.`PoliceNum` = `NS`.`NoPolice`
		  LEFT JOIN `Clients` `C`
				ON `P`.`FKAssure` = `C`.`PKClient`"");
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere, ""  "",pGroup, "" "", IFNULL(pOrder,''));
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere, ""  "",pGroup, "" "", IFNULL(pOrder,''));
	END IF;
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt; 
END"

    ' Stores the routine definition in the dictionary under the procedure name, which is the key
    ' that later steps use to find it.
    AddToDictio("SP_V_DetailsPolicesAvecCouleurs", oRoutine)

    ' AccessSMS is placed after AccessWeb and defaults to 0, so existing licences start without
    ' SMS access.
    G_DBConnection.AddColumnToTable("Licences", "AccessSMS", "ALTER TABLE `Licences` ADD COLUMN `AccessSMS` TINYINT(1) DEFAULT 0 NULL AFTER `AccessWeb`;", True, "DATABASE()")
    ' Existing branches get 45 days as the default value of NbJourAvantInfoRenou.
    G_DBConnection.AddColumnToTable("Succursales", "NbJourAvantInfoRenou", "ALTER TABLE `Succursales` ADD COLUMN `NbJourAvantInfoRenou` SMALLINT(3) DEFAULT 45 NULL;", True, "DATABASE()")

  End Sub
  ''' <summary>
  ''' Runs the Zenmelia changes before the Ixmelix changes. Anything in the second routine that
  ''' relies on the first must keep this order.
  ''' </summary>
  Private Sub Changement_1_16_25()

    ChangementZenmelia_1_16_25()

    ChangementIxmelix_1_16_25()

  End Sub

End Module
