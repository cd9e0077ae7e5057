Partial Module Changement_1_18

    ''' <summary>
    ''' Applies the 1.18.70 database changes for cheques and reconciliation. It registers new texts
    ''' for SP_V_InfoChequeGL and SP_V_DocumentConciliation through AddToDictio, adds or reshapes
    ''' columns on B2B2C, Operation, ConciliationTableLog, ConciliationTable, Licences and
    ''' DroitUtilisateurs, creates GLDateFiscaleHistory, relabels sub-code 62 and rewrites the
    ''' DepotAutre report definitions. The Operation column is added before its index. The
    ''' ConciliationTableLog rename and the ConciliationTable columns must be in place before
    ''' SP_V_DocumentConciliation is called, because it reads FKConciliationAssureur, IsConsolidated
    ''' and NumCombine.
    ''' </summary>
    Private Sub ChangementMaxime_1_18_70()

        ' SP_V_InfoChequeGL spells GH.Amount out by splitting it into groups and looking each one
        ' up in ChiffreEnLettre. For 1234567.89, the billion key is FLOOR(1234567.89 % 1e12 / 1e9)
        ' = 0, million is 1, thousand is 234 and hundred is 567; the cents key '89' is the text
        ' after the dot of FORMAT(Amount,2). A key with no matching row yields NULL, and that part
        ' becomes ''. A million group of 1 gives the singular 'million' and a thousand group of 1
        ' gives plain 'mille'. French hundreds ending in 'cent' above 199, or ending in
        ' 'quatre-vingt', gain an 's'.
        Dim pRoutine = New Routine With
        {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc,
            .RoutineVariables = "(pWhere TEXT)",
            .RoutineDefinition = "BEGIN 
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
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00'))AS ValeurCentFR , 
			  CONCAT(RPAD(TRIM(CONCAT( 
 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  
 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00')) AS ValeurCentEN, 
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
  			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,0)) AS MontantBrut, 
			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet, 
			  SUM(IF(GCF.ComptePayeCommission = GC.PKGLCode, GO.Amount,0)) AS MontantCommission,
			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode AND GPTC.DescFR = 'Vacance', GO.Amount,0)) AS MontantVacance,
			  SUM(IF(IFNULL(GPTC.`SectionPaye`,'') = 'RetenuesEtDroits', GO.Amount,0)) AS RetenuSupp,
			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE, 
			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP, 
			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ, 
			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed, 
 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv, 
			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,			   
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
			LEFT JOIN GLConfigurationPayeTypeCompte AS GPTC
			  ON GPTC.PKGLConfigurationPayeTypeCompte = GO.FKGLConfigurationPayeTypeCompte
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
        }
        ' The spelled-out text is right-padded with '-' to GREATEST(55, estimate). Each present
        ' group adds its LENGTH plus its unit word and a space (11 for ' milliards'), and a
        ' missing group adds 0. ValeurCentFR/EN then append the cents key as two digits, or '00'
        ' when no row matched. Operations come from every transaction listed in GH.FKGLTransaction
        ' and are classed by destination code, or by source code when the destination is 0. AE,
        ' RQAP and RRQ add the total account and subtract the employer account, and Retenu is
        ' gross minus net. pWhere must carry its own WHERE keyword; without a GROUP BY in it, the
        ' SUM columns fold every matched row into one.
        AddToDictio("SP_V_InfoChequeGL", pRoutine)

        ' Existing B2B2C rows get IsPersonnel = 0, and the column accepts NULL, so readers can see
        ' 0, 1 or NULL.
        G_DBConnection.AddColumnToTable("B2B2C", "IsPersonnel", "ALTER TABLE `B2B2C` ADD COLUMN `IsPersonnel` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' The (FKGLGestion, NewDate) key serves lookups of one gestion by date. DateChanged
        ' defaults to the insert time.
        G_DBConnection.CreateTableWhitSql("GLDateFiscaleHistory", "CREATE TABLE `GLDateFiscaleHistory` (
  `PKGLDateFiscaleHistory` int NOT NULL AUTO_INCREMENT,
  `FKGLGestion` INT (11),
  `FKEmployer` INT (11),
  `OldDate` DATE,
  `NewDate` DATE,
  `DateChanged` datetime DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKGLDateFiscaleHistory`),
  KEY `FKGLGestion` (`FKGLGestion`,`NewDate`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;", "0", "DATABASE()")

        ' FKConciliationTable is nullable and has no default, so every existing operation starts
        ' with NULL; it is placed after NSF in the column order.
        G_DBConnection.AddColumnToTable("Operation", "FKConciliationTable", "ALTER TABLE `Operation`
ADD COLUMN `FKConciliationTable` INT (11) NULL AFTER `NSF`;", True, "DATABASE()")

        ' SP_V_DocumentConciliation joins ConciliationTableLog.FKConciliationAssureur to this
        ' PKConciliationAssureur with an inner join, so a log whose assureur key has no row here
        ' returns no reconciliation rows.
        G_DBConnection.RemoveAutoNumber("ConciliationAssureur", "PKConciliationAssureur")

        ' Path allows up to 200 characters and sits after FileName; logs written before this step
        ' read NULL.
        G_DBConnection.AddColumnToTable("ConciliationTableLog", "Path", "ALTER TABLE `ConciliationTableLog`
ADD COLUMN `Path` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FileName`;", True, "DATABASE()")

        ' This renames FKConcilAssureur instead of adding a column. SP_V_DocumentConciliation
        ' joins on the new name.
        G_DBConnection.AddColumnToTable("ConciliationTableLog", "FKConciliationAssureur", "ALTER TABLE `ConciliationTableLog`
CHANGE `FKConcilAssureur` `FKConciliationAssureur` INT NULL;", True, "DATABASE()")

        ' The index is on the column added just above, so it must come after that step.
        G_DBConnection.AddIndexToTable("Operation", "FKConciliationTable", "FKConciliationTable")

        ' Besides adding IsConsolidated, this drops ConcilationDate and NotFound.
        G_DBConnection.AddColumnToTable("ConciliationTable", "IsConsolidated", "ALTER TABLE `ConciliationTable`   
	DROP COLUMN `ConcilationDate`, 
	DROP COLUMN `NotFound`, 
	ADD COLUMN `IsConsolidated` TINYINT(1) DEFAULT 0 NULL AFTER `TauxCommission`;", True, "DATABASE()")

        ' DEFAULT 0 also fills existing rows, so automatic reconciliation stays off for every
        ' licence and user until it is set.
        G_DBConnection.AddColumnToTable("Licences", "ConciliationAutomatique", "ALTER TABLE `Licences` ADD COLUMN `ConciliationAutomatique` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Like the Licences flag, D_ConciliationAutomatique is a nullable TINYINT(1) starting at
        ' 0. The two live in different tables, so setting one leaves the other at 0.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_ConciliationAutomatique", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_ConciliationAutomatique` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' The description is compared first, so a rerun changes nothing. If row 62 is missing, the
        ' UPDATE matches no row.
        If G_DBConnection.GetDataScalar("SELECT DescMoyenFR FROM LstCodeSousCodes WHERE PKCodeSousCode = 62") <> "Chèque scanné" Then
            ' Both descriptions are written, but only the French one is compared, so an English
            ' text changed elsewhere is overwritten only when the French text also differs from
            ' 'Chèque scanné'.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET DescMoyenFR = 'Chèque scanné', DescMoyenEN = 'Scanned checks' WHERE PKCodeSousCode = 62;")
        End If

        ' Groups codes by SousCode into one footer total each, filtered by 'FKCodeSousCode IN
        ' (list)'. Code 62 is kept even when AfficherDansDepotJournalier is off. The EN version
        ' below differs only in the description columns.
        UpdateRapportTable.UpdateTable("DepotAutre", "Groupe
Texte|Execute
SELECT CAST(CONCAT(""Total ("",DescCourteFR,""):"",DescMoyenFR) AS CHAR) AS ""C0"", ""Sum(MontantTotal)"" AS ""C2"", CAST(CONCAT(""FKCodeSousCode IN ("",GROUP_CONCAT(PKCodeSousCode),"")"")AS CHAR) AS ""C3"", PKCodeSousCode AS ""ID""  FROM LstCodeSousCodes WHERE `AfficherDansDepotJournalier` OR PKCodeSousCode = 62 GROUP BY SousCode", UpdateRapportCol.FooterResumeFR)

        ' Each SousCode group gives one footer line. Codes 60 and 62 in the same group could yield
        ' C3 'FKCodeSousCode IN (60,62)', while C0 and ID take their description and key from one
        ' row of that group. C2 is the literal text Sum(MontantTotal), not a computed sum.
        UpdateRapportTable.UpdateTable("DepotAutre", "Groupe
Texte|Execute
SELECT CAST(CONCAT(""Total ("",DescCourteEN,""):"",DescMoyenEN) AS CHAR) AS ""C0"", ""Sum(MontantTotal)"" AS ""C2"", CAST(CONCAT(""FKCodeSousCode IN ("",GROUP_CONCAT(PKCodeSousCode),"")"")AS CHAR) AS ""C3"", PKCodeSousCode AS ""ID""  FROM LstCodeSousCodes WHERE `AfficherDansDepotJournalier` OR PKCodeSousCode = 62 GROUP BY SousCode", UpdateRapportCol.FooterResumeEN)

        ' The amounts are sign-inverted, so a stored -100.00 shows as 100.00. NULL parts count as
        ' 0, so a missing fee or tax does not null MontantTotal.
        UpdateRapportTable.UpdateTable("DepotAutre", "O.FKSuccursale,
O.GLTransfered,
O.PkOperation,
GROUP_CONCAT(DISTINCT O.FKClient  SEPARATOR ' | ') AS FKClient,
GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) SEPARATOR ' | ') AS Nom,
GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) SEPARATOR ' | ') AS NomInvert,
O.DateEff,
LCSC.DescCourteFR AS LCSC_DescCourteFR,
LCSC.DescCourteEN AS LCSC_DescCourteEN,
O.FKCodeSousCode,
SUM(IFNULL(O.MontantBrut,0))*-1 AS MontantBrut,
SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, 
O.Reference", UpdateRapportCol.SelectColumns)

        ' NbUniquePolice counts, for log vPK, the rows of each NoPolice that have no NumCombine.
        ' It is copied twice because MySQL cannot open the same temporary table more than once in
        ' one query, and each UNION branch needs its own copy. The temporary tables are dropped
        ' first so that a second call in the same session does not fail on an existing table. The
        ' three branches match the policy number with leading zeros stripped: plain, with a 'D_'
        ' prefix, or with an '_A' suffix ('000123' matches '123', 'D_123' and '123_A'). GROUP BY
        ' PKConciliationTable merges the branches, and GROUP_CONCAT lists every policy that
        ' matched. Rows whose NoPolice is NULL find no NbUniquePolice row and are left out.
        ' Combined rows share OrderPK through NumCombine.
        pRoutine = New Routine With
            {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc,
            .RoutineVariables = "(vPK INTEGER)",
            .RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pGroupBy TEXT;
	DROP TEMPORARY TABLE IF EXISTS `NomClient`;
	
	CREATE TEMPORARY TABLE NomClient(
	PKClient INT(11),
	FullName VARCHAR(400),
	INDEX (`FullName`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	
	INSERT INTO NomClient
	(SELECT PKClient,
	TRIM(CONCAT(TRIM(IFNULL(C.Nom, '')),' ',TRIM(IFNULL(C.Prenom, ''))))
	FROM Clients AS C);
	

	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice`;
	CREATE TEMPORARY TABLE NbUniquePolice(
	NoPolice VARCHAR(20),
	NbCopy INT(11),
	INDEX (`NoPolice`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	INSERT INTO NbUniquePolice
   (SELECT NoPolice, SUM(IF(NumCombine IS NULL,1,0))
	 FROM ConciliationTable 
	 WHERE FKConciliationTableLog = vPK
	 GROUP BY NoPolice);
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice1`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice2`;
	CREATE TEMPORARY TABLE NbUniquePolice1 AS SELECT * FROM NbUniquePolice;
	CREATE TEMPORARY TABLE NbUniquePolice2 AS SELECT * FROM NbUniquePolice;
	SET pRequete = CONCAT(""SELECT PKConciliationTable,
				NomClient,
				NoPolice,
				DateEff,
				PrimeFacture,
				Honoraire,
				MontantCommission,
				TauxCommission,
				IsConsolidated,
				GROUP_CONCAT(DISTINCT StatusPolice) AS StatusPolice,
				GROUP_CONCAT(FCPolice) AS FCPolice, 
				GROUP_CONCAT(PoliceNum) AS PoliceNum,
				NomAssu,
				NbCopy,
               NumCombine,
               IFNULL(NumCombine,PKConciliationTable) AS OrderPK,
               1 AS Ordre
				FROM (
				SELECT CT.`PKConciliationTable`,
				TRIM(CT.`NomClient`) AS NomClient,
				CT.`NoPolice`,
				CT.DateEff,
				CT.`PrimeFacture`,
				CT.`Honoraire`,
				CT.`MontantCommission`,
				CT.`TauxCommission`,
				CT.IsConsolidated,
				CONCAT(P.FKFicheClient,'-',P.PoliceNum) AS StatusPolice,
				P.FKFicheClient AS FCPolice, 
				P.PoliceNum AS PoliceNum,
				CA.NomAssu,
				NbCopy,
               NumCombine
				FROM `ConciliationTable` AS CT
				LEFT JOIN Polices AS P
				  ON P.NoPolice = TRIM(LEADING '0' FROM CT.NoPolice)  
				JOIN ConciliationTableLog AS CTL
				  ON CTL.PKConciliationTableLog = CT.FKConciliationTableLog
				JOIN ConciliationAssureur AS CA
				  ON CA.PKConciliationAssureur = CTL.FKConciliationAssureur
				JOIN NbUniquePolice AS NUP
				  ON NUP.NoPolice = CT.NoPolice
				WHERE CT.`FKConciliationTableLog` = "", vPK,""
				UNION 
				SELECT CT.`PKConciliationTable`,
				TRIM(CT.`NomClient`) AS NomClient,
				CT.`NoPolice`,
				CT.DateEff,
				CT.`PrimeFacture`,
				CT.`Honoraire`,
				CT.`MontantCommission`,
				CT.`TauxCommission`,
				CT.IsConsolidated,
				CONCAT(P.FKFicheClient,'-',P.PoliceNum) AS StatusPolice,
				P.FKFicheClient AS FCPolice, 
				P.PoliceNum AS PoliceNum,
				CA.NomAssu,
				NbCopy,
               NumCombine
				FROM `ConciliationTable` AS CT
				LEFT JOIN Polices AS P
				  ON P.NoPolice = CONCAT('D_',TRIM(LEADING '0' FROM CT.NoPolice))
				JOIN ConciliationTableLog AS CTL
				  ON CTL.PKConciliationTableLog = CT.FKConciliationTableLog
				JOIN ConciliationAssureur AS CA
				  ON CA.PKConciliationAssureur = CTL.FKConciliationAssureur
				JOIN NbUniquePolice1 AS NUP
				  ON NUP.NoPolice = CT.NoPolice
				WHERE CT.`FKConciliationTableLog` = "", vPK,""
				UNION
				SELECT CT.`PKConciliationTable`,
				TRIM(CT.`NomClient`) AS NomClient,
				CT.`NoPolice`,
				CT.DateEff,
				CT.`PrimeFacture`,
				CT.`Honoraire`,
				CT.`MontantCommission`,
				CT.`TauxCommission`,
				CT.IsConsolidated,
				CONCAT(P.FKFicheClient,'-',P.PoliceNum) AS StatusPolice,
				P.FKFicheClient AS FCPolice, 
				P.PoliceNum AS PoliceNum,
				CA.NomAssu,
				NbCopy,
               NumCombine
				FROM `ConciliationTable` AS CT
				LEFT JOIN Polices AS P
				  ON P.NoPolice = CONCAT(TRIM(LEADING '0' FROM CT.NoPolice)  ,'_A')
				JOIN ConciliationTableLog AS CTL
				  ON CTL.PKConciliationTableLog = CT.FKConciliationTableLog
				JOIN ConciliationAssureur AS CA
				  ON CA.PKConciliationAssureur = CTL.FKConciliationAssureur
				JOIN NbUniquePolice2 AS NUP
				  ON NUP.NoPolice = CT.NoPolice
				WHERE CT.`FKConciliationTableLog` = "", vPK,"") AS O"");
	SET pGroupBy = ""GROUP BY PKConciliationTable"";
	SET @pRequete = CONCAT(pRequete,' ', pGroupBy);
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
	DROP TEMPORARY TABLE IF EXISTS `NomClient`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice1`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice2`;
END"
            }
        ' UNION without ALL drops identical branch rows, so a ConciliationTable row that matches
        ' none of the three policy forms appears once. GROUP_CONCAT skips NULLs, so its
        ' StatusPolice, FCPolice and PoliceNum come out NULL. NbCopy example: three rows in log
        ' vPK with NoPolice '00123', one of them with NumCombine 45, give NbCopy 2. All four
        ' temporary tables are dropped again at the end of the procedure.
        AddToDictio("SP_V_DocumentConciliation", pRoutine)
        ' SP_V_DocumentConciliation reads NumCombine, so this column must exist before that
        ' procedure runs.
        G_DBConnection.AddColumnToTable("ConciliationTable", "NumCombine", "ALTER TABLE `ConciliationTable`
ADD COLUMN `NumCombine` INT NULL AFTER `FKConciliationTableLog`;", True, "DATABASE()")

    End Sub
End Module
