' Applies one database schema and data upgrade step against the shared connection held by
' mEvroren.G_DBConnection. The steps run in a fixed order. First it creates a table when the
' information schema lacks it, adds columns, and corrects a misspelled occupation label in four
' columns. It then defines a stored procedure that builds a cheque query with the amount in French
' and English words. Next it inserts or rewrites report definitions in the Rapports table, and
' finally it creates a table for client card data. Each step is a separate statement, so a failure
' partway leaves the earlier steps applied.
Partial Public Module Changement_1_15
    ''' <summary>
    ''' Runs its steps strictly top to bottom. The two report copies further down read existing
    ''' Rapports rows ('Operation_Nouvelle' and 'NewNQote'), so those source rows must already exist
    ''' when this runs.
    ''' </summary>
    Private Sub ChangementMaxime_1_15_20()
        ' The count is scoped with DATABASE(), so a table of the same name in another schema does
        ' not count. CreateOperFactMontParJour runs only when the current schema has no table
        ' named OperFactureMontantParJour.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE table_name = 'OperFactureMontantParJour' AND TABLE_SCHEMA = DATABASE()", 0) = 0 Then
            CreateOperFactMontParJour()
        End If

        ' One ALTER statement adds both TauxComHon and TauxFD, and the call is keyed by the name
        ' TauxComHon alone. TauxFD is placed AFTER TauxComHon, so it relies on that column being
        ' created in the same statement. Both columns are DECIMAL(5,2) and nullable, which holds
        ' values up to 999.99.
        mEvroren.G_DBConnection.AddColumnToTable("Employers", "TauxComHon", "ALTER TABLE `Employers`   
  ADD COLUMN `TauxComHon` DECIMAL(5,2) NULL ,
  ADD COLUMN `TauxFD` DECIMAL(5,2) NULL AFTER `TauxComHon`;", True, "DATABASE()")

        ' MessageExtra is placed after the existing Extra column, so B2B2CActionDone must already
        ' have a column named Extra or the ALTER fails.
        mEvroren.G_DBConnection.AddColumnToTable("B2B2CActionDone", "MessageExtra", "ALTER TABLE `B2B2CActionDone` ADD COLUMN `MessageExtra` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Extra`;", True, "DATABASE()")

        ' Replaces the misspelled label with the correct one in four columns across three tables,
        ' sent as one multi-statement batch. Only the Clients update compares the trimmed value,
        ' so entries in the other three columns that carry padding spaces are not matched. Once a
        ' row is corrected it no longer matches, so running the batch again changes nothing.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Clients
SET Occupation = 'Industrie alimentaire'
WHERE TRIM(Occupation) = 'Industrie alimantaire';

UPDATE AutoConducteurs
SET CondProfession = 'Industrie alimentaire'
WHERE CondProfession = 'Industrie alimantaire';

UPDATE HabiProp
SET Profess1 = 'Industrie alimentaire'
WHERE Profess1 = 'Industrie alimantaire';

UPDATE HabiProp
SET Profess2 = 'Industrie alimentaire'
WHERE Profess2 = 'Industrie alimantaire';")

        ' One Routine object describes the whole stored procedure before it is handed to
        ' AddToDictio.
        Dim lRoutine As Routine

        lRoutine = New Routine
        lRoutine.ChangeTab = False
        ' Marks the routine as a stored procedure rather than another routine kind, so the
        ' definition below must be a BEGIN...END procedure body.
        lRoutine.RoutineType = e_RoutineType.StoredProc
        ' The single TEXT parameter is appended verbatim after the FROM and JOIN text. The caller
        ' must supply the full WHERE and GROUP BY text, because the select list mixes SUM
        ' aggregates with per-cheque columns.
        lRoutine.RoutineVariables = "(pWhere TEXT)"
        ' Builds three pieces: a select list (pChampsDefault), a FROM/JOIN clause (pRequete), and
        ' the caller's pWhere. It joins them into a session variable, because PREPARE accepts only
        ' a literal or user variable, and then executes the result. The amount is spelled out by
        ' joining ChiffreEnLettre once per three-digit group, with keys taken by modulo and
        ' division. For example, Amount 1234.56 gives the thousands key FLOOR((1234.56 %
        ' 1000000)/1000) = 1 and the hundreds key FLOOR(1234.56 % 1000) = 234. The cents text
        ' comes from the part after the point in FORMAT(Amount,2).
        lRoutine.RoutineDefinition = "BEGIN 
DECLARE pRequete TEXT; 
    DECLARE pChampsDefault TEXT; 
     
    SET pChampsDefault = ""RPAD(TRIM(CONCAT( 
			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ', 
			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',   
			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',   
			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR , 
			  RPAD(TRIM(CONCAT( 
  			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN, 
			  CONCAT(RPAD(TRIM(CONCAT( 
			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ', 
			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',   
			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',   
			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))  
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00'))AS ValeurCentFR , 
			  CONCAT(RPAD(TRIM(CONCAT( 
 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  
 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00')) AS ValeurCentEN, 
			  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ,  
			  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ,  
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%d-%m-%Y') AS DateDebutPayeJMA,  
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%Y-%m-%d') AS DateDebutPayeAMJ,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`, 
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2, 
			  FLOOR(GH.Amount) AS Chiffre,  
			  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, 
			  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN, 
			  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents, 
			  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant,  
			  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr, 
			  GH.`NoCheque`, 
			  GH.`OrderTo`, 
			  GH.`Amount`, 
			  GH.`Rue`, 
			  GH.`App`, 
			  GH.`Ville`, 
			  GH.`Province`, 
			  GH.`CodePostal`, 
  			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,0)) AS MontantBrut, 
			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet, 
			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE, 
			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP, 
			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ, 
			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed, 
 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv, 
			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,			   
			  IFNULL(GT.`NombreHeure`,0) AS NombreHeure, 
			GROUP_CONCAT(DISTINCT CONCAT(REPLACE(REPLACE(IFNULL(GI.Numero,''),'@','#'),';',','),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture""; 
			   
	SET pRequete = ""FROM GLCheque AS GH 
			JOIN GLOperation AS GO 
			  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`) 
			JOIN GLTransaction AS GT 
			  ON GO.`FKGLTransaction` = GT.PKGLTransaction 
			JOIN GLCode AS GC 
			  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination) 
			JOIN GLConfiguration AS GCF 
			  ON GCF.FKGLGestion = GC.FKGLGestion 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil 
			  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil 
			  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho 
			  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent 
			  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000)) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous  
			  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) 
           LEFT JOIN GLInvoice AS GI 
             ON GI.PKGLInvoice = GT.FKGLInvoice""; 
			   
	SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere); 
                     
        PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
END"
        ' Registers the routine definition under the procedure name SP_V_InfoChequeGL; callers
        ' that invoke the procedure must use this exact name.
        AddToDictio("SP_V_InfoChequeGL", lRoutine)
        ' Adds the Retention report. Its query pairs each non-reversed N or R operation OP with a
        ' non-reversed R operation OC on the same client and policy whose effective date is
        ' exactly one year later. OP is taken from the period shifted back a year, between {0} and
        ' {1}, and {2} carries extra filters. For example, OP gross 1000 and OC gross 1100 with
        ' SousCode other than C gives MontantAug 100 and MontantRetention 100. With no OC,
        ' MontantRetention is -1000 and MontantRetentionV2 is 0. The footer reuses the FKClient
        ' and FkPolice columns to show the retention ratios.
        mEvroren.G_DBConnection.addRapport("Retention", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','Retention','Rétention','Retention','Rétention','Retention',NULL,NULL,'OP.`FKClient`,OP.`FkPolice`,\r\nOP.`DateEff` AS DateEffPR,OP.`DatePeriode` AS DatePerPR, OP.`MontantBrut` AS MtPR, OP.`MontantComiComp` AS MtComPR, \r\nCSCP.DescFR AS CSCPR_DescFR, CSCP.DescEN AS CSCPR_DescEN,\r\nOC.`DateEff` AS DateEffMT,OC.`DatePeriode` AS DatePerMT, OC.`MontantBrut` AS MtMT, OC.`MontantComiComp` AS MtComMT, \r\nCSCC.DescFR AS CSCMT_DescFR, CSCC.DescEN AS CSCMT_DescEN,\r\nIFNULL(OC.`MontantBrut`,0)-OP.`MontantBrut` AS MontantAug,\r\nIF(OC.Code IS NULL, \'Perdu\',IF(OC.`SousCode`=\'C\',\'Continuiter\',\'\')) AS StatusPol,\r\nIF(OC.Code IS NULL, -OP.`MontantBrut`,IF(OC.`SousCode`=\'C\',0,IFNULL(OC.`MontantBrut`,0)-OP.`MontantBrut`)) AS MontantRetention,\r\nIF(OC.Code IS NULL, 0,IF(OC.`SousCode`=\'C\',0,IFNULL(OC.`MontantBrut`,0)-OP.`MontantBrut`)) AS MontantRetentionV2,\r\nIF(OC.`SousCode`=\'C\',0,1) AS NbFacture,\r\nIF(OC.Code IS NULL, 0,IF(OC.`SousCode`=\'C\',0,1)) AS Rentention,\r\n1 AS NbFacture2ans,\r\nIF(OC.Code IS NULL,0,1) AS Rentention2ans,\r\nCONCAT(E.Prenom,\' \',E.Nom) AS NomProducteur','Operation AS OP \r\n	LEFT JOIN Operation AS OC ON \r\n			OC.`FKClient` = OP.`FKClient` AND \r\n			OC.`FkPolice` = OP.`FkPolice` AND \r\n			OC.`DateEff` = DATE_ADD(OP.`DateEff`,INTERVAL 1 YEAR) AND\r\n			OC.Code = \'R\' AND OC.`Renverse` =0\r\n	JOIN CieDetails AS CD ON\r\n			OP.FKCie= CD.PKCieDetail AND\r\n			NOT CD.`HisCIME`\r\n	LEFT JOIN Employers AS E ON\r\n			IFNULL(OC.`PkProducteur`,OP.`PkProducteur`) = E.PKEmployer\r\n	LEFT JOIN LstCodeSousCodes as CSCP ON\r\n			OP.FKCodeSousCode=CSCP.PKCodeSousCode\r\n	LEFT JOIN LstCodeSousCodes as CSCC ON\r\n			OC.FKCodeSousCode=CSCC.PKCodeSousCode\r\nWHERE \r\n	(OP.Code =\'N\' OR OP.`Code` = \'R\') AND OP.`Renverse`=0 AND\r\n	OP.`DatePeriode` >= DATE_ADD(\'{0}\', INTERVAL -1 YEAR) AND OP.`DatePeriode` < DATE_ADD(\'{1}\', INTERVAL -1 YEAR)\r\n  {2}',NULL,NULL,NULL,NULL,'	sum(IF(OC.Code IS NULL, 0,IF(OC.SousCode=\'C\',0,1))) / sum(IF(OC.SousCode=\'C\',0,1)) as FKClient,\r\n	sum(IF(OC.Code IS NULL,0,1)) / sum(1) AS FkPolice,\r\n	\'\' AS DateEffPR, \'\' AS DatePerPR, sum(OP.MontantBrut) AS MtPR, sum(OP.MontantComiComp) AS MtComPR, \r\n	\'\' AS CSCPR_DescFR, \'\' AS CSCPR_DescEN,\r\n	\'\' AS DateEffMT, \'\' AS DatePerMT, sum(OC.MontantBrut) AS MtMT, sum(OC.MontantComiComp) AS MtComMT, \r\n	\'\' AS CSCMT_DescFR, \'\' AS CSCMT_DescEN,\r\n	sum(IFNULL(OC.MontantBrut,0)-OP.MontantBrut) AS MontantAug,\r\n	\'\' AS StatusPol,\r\n	sum(IF(OC.Code IS NULL, -OP.MontantBrut,IF(OC.SousCode=\'C\',0,IFNULL(OC.MontantBrut,0)-OP.MontantBrut))) AS MontantRetention,\r\n	sum(IF(OC.Code IS NULL, 0,IF(OC.SousCode=\'C\',0,IFNULL(OC.MontantBrut,0)-OP.MontantBrut))) AS MontantRetentionV2,\r\n	sum(IF(OC.SousCode=\'C\',0,1)) AS NbFacture,\r\n	sum(IF(OC.Code IS NULL, 0,IF(OC.SousCode=\'C\',0,1))) AS Rentention,\r\n	sum(1) AS NbFacture2ans,\r\n	sum(IF(OC.Code IS NULL,0,1)) AS Rentention2ans,\r\n	\'\' AS NomProducteur\r\n',NULL,NULL,NULL,'Date,DateEff,DatePer,Producteur,TypePol,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'OP.FKSuccursale','OP.FKModule',NULL,NULL,NULL,'OP.DatePeriode','OP.PkProducteur',NULL,NULL,NULL,NULL,'OP.FKCie','OP.FKGenre','OP.FKCodeSousCode','OP.TypePol',NULL,'1','FormatDate','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-11-30 16:22:36');")
        ' Clones the Operation_Nouvelle row through INSERT ... SELECT. It keeps every column
        ' except the identifier, the four descriptions and Where, which becomes O.Code = 'A'. The
        ' French texts use a backtick in place of an apostrophe, so the single-quoted SQL literal
        ' is not ended early. If no source row exists, the SELECT returns nothing and no report is
        ' inserted.
        mEvroren.G_DBConnection.addRapport("OperationAvenant", "INSERT INTO `Rapports` ( 
  `FKCabinet`, 
  `Ident`, 
  `DescFR`, 
  `DescEN`, 
  `DescTxtFR`, 
  `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKCategorieVie`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
) 
SELECT 
  `FKCabinet`, 
  'OperationAvenant' AS `Ident`, 
  'Opérations d`avenant' AS `DescFR`, 
  'Policy change operations' `DescEN`, 
  'Liste des opérations d`avenant' AS `DescTxtFR`, 
  'Policy change Operations list' AS `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  'O.Code = \'A\'' AS `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKCategorieVie`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
FROM 
  `Rapports`WHERE Ident = 'Operation_Nouvelle';")
        ' Clones the NewNQote report under a new identifier. In SelectColumns, every P.PrimeTotal
        ' is replaced with P.PrimeAnnuel, so the copy reports annual premiums. The REPLACE
        ' expression has no alias, which is fine because INSERT ... SELECT matches columns by
        ' position. The copy depends on NewNQote existing when this runs.
        mEvroren.G_DBConnection.addRapport("NewNQoteAnnuel", "INSERT INTO `Rapports` ( 
  `FKCabinet`, 
  `Ident`, 
  `DescFR`, 
  `DescEN`, 
  `DescTxtFR`, 
  `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKCategorieVie`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
) 
SELECT 
  `FKCabinet`, 
  'NewNQoteAnnuel' AS `Ident`, 
  'Nouvelle et cotation non vendu annuelle' AS `DescFR`, 
  'New and quote not sold (annualy)' AS `DescEN`, 
  'Nouvelle et cotation non vendu annuelle' AS `DescTxtFR`, 
  'New and quote not sold (annualy)' AS `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  REPLACE(`SelectColumns`,'P.PrimeTotal','P.PrimeAnnuel'), 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKCategorieVie`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
FROM 
  `Rapports`WHERE Ident = 'NewNQote';")
        ' Switches the operation code filter from 'A' to 'J' only in reports whose identifier
        ' matches taxe%Ajust%. The second LIKE limits the update to rows that still hold the 'A'
        ' filter, so a repeated run finds nothing to change.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET `Where`=REPLACE(`Where`,'O.`Code` = \'A\'','O.`Code` = \'J\'') WHERE Ident LIKE 'taxe%Ajust%' AND `Where` LIKE '%O.`Code` = \'A\'%';")
        ' Sets the select list of the PommoCommPol report. Each percentage amount is rounded to
        ' two decimals before it is summed. For example, PourcentDePrime 5 and PrimeTotal 1234
        ' give PrimePourcent 61.70. Total is MontantFixe + PrimePourcent + CommPourcent, and
        ' TotalAnnuel swaps in the annual premium share. PrAnnuelPourcent itself is not part of
        ' Total.
        UpdateRapportTable.UpdateTable("PommoCommPol", "P.`FKFicheClient`, 
P.`PoliceNum`, 
P.DateCreation, 
PP.`DescFR`, 
PP.`DescEN`, 
P.`PrimeTotal`, 
P.`PrimeAnnuel`, 
P.`CommissionMontant`, 
PP.`MontantFixe`, 
ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) AS PrimePourcent, 
ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) AS PrAnnuelPourcent, 
ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2) AS CommPourcent, 
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS Total, 
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS TotalAnnuel", UpdateRapportCol.SelectColumns)
        ' Sets the FROM text of the same report. The first branch links PromoteurPolice through
        ' FKPromoteurPolice1, and the UNION branch repeats the full column list through
        ' FKPromoteurPolice2. The column list here must stay identical in count and order to the
        ' one set just above, or the UNION fails. The placeholder {0} appears in both branches, so
        ' one filter applies to each. UNION drops duplicate rows, so identical rows from the two
        ' links appear once.
        UpdateRapportTable.UpdateTable("PommoCommPol", "Polices AS P 
JOIN `PromoteurPolice` AS PP 
  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice1` 
WHERE {0} 
UNION  
SELECT P.`FKFicheClient`, 
P.`PoliceNum`, 
P.DateCreation, 
PP.`DescFR`, 
PP.`DescEN`, 
P.`PrimeTotal`, 
P.`PrimeAnnuel`, 
P.`CommissionMontant`, 
PP.`MontantFixe`, 
ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) AS PrimePourcent, 
ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) AS PrAnnuelPourcent, 
ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2) AS CommPourcent, 
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS Total, 
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS TotalAnnuel 
FROM Polices AS P 
JOIN `PromoteurPolice` AS PP 
  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice2` 
WHERE {0} ", UpdateRapportCol.Tables)

        ' Creates the card table keyed by an auto-increment integer, linked to a client by
        ' FKFicheClient. TypeCarte accepts only the three listed values or NULL. Card number and
        ' security code are VARBINARY(128), so they hold raw bytes rather than text and are
        ' compared byte for byte.
        mEvroren.G_DBConnection.CreateTableWhitSql("InfoBancaireCredit", "CREATE TABLE `InfoBancaireCredit` ( 
  `PKInfoBancaireCredit` INT(11) NOT NULL AUTO_INCREMENT, 
  `FKFicheClient` INT(11) DEFAULT NULL, 
  `Nom` VARCHAR(30) COLLATE utf8_unicode_ci DEFAULT NULL, 
  `TypeCarte` ENUM('Visa','MasterCard','Amex'), 
  `NoCarte` VARBINARY(128) DEFAULT NULL, 
  `NoSecurite` VARBINARY(128) DEFAULT NULL, 
  PRIMARY KEY (`PKInfoBancaireCredit`) 
) ENGINE=INNODB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
    End Sub

End Module
