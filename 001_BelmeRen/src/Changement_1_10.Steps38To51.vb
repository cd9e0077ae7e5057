Partial Public Module Changement_1_10

    ''' <summary>
    ''' Inserts the PoliceClient report and then sets GroupNSF on one code row. The report's Tables
    ''' text holds the rest of its query: the joins, the WHERE and two further UNION parts. The
    ''' first part gives one detail row per policy whose status code is N or R. The second gives one
    ''' row per FKFicheClient with PutInOne TRUE and the client's contact text. The third gives one
    ''' row per FKFicheClient with SUM(PrimeAnnuel) and SUM(CommissionMontant) in the detail row's
    ''' PrimeAnnuel and CommissionMontant positions. Because Tables carries all of this, the
    ''' report's Where, GroupBy and Having fields are left NULL.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_38()
        ' The insert runs only when no report has this Ident, so running the step again adds no
        ' duplicate.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'PoliceClient'") = 0 Then
            ' Every double-quoted VB literal is sent to MySQL as is; MySQL reads \' as a quote and
            ' \r\n as a line break. The three UNION parts must keep the same 18 columns in the
            ' same order. The {0} in each part receives the same filter.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) values('0','PoliceClient','Sommaire de clients avec polices en vigueur','Summary of client with actives policy','Liste des clients avec des polices en vigueurs','Liste des clients avec des polices en vigueurs','DescCourtFR,DescCourtEN,NomCourtFR,NomCourtEN,CodeFR,CodeEN,NoPolice,NomCourtFR,NomCourtEN,DateEcheance,PrimeAnnuel,CommissionPourcent,CommissionMontant,CodeUtil','DescCourtFR,DescCourtEN,NomCourtFR,NomCourtEN,CodeFR,CodeEN,NoPolice,NomCourtFR,NomCourtEN,DateEcheance,PrimeAnnuel,CommissionPourcent,CommissionMontant,CodeUtil','p.`FKFicheClient`,\r\np.PoliceNum, \r\nc.DescCourtFR, \r\nc.DescCourtEN, \r\ncd.NomCourtFR, \r\ncd.NomCourtEN, \r\nm.CodeFR, \r\nm.CodeEN, \r\np.NoPolice, \r\nlsp.NomCourtFR AS StatusFR, \r\nlsp.NomCourtEN AS StatusEN, \r\np.DateEcheance, \r\np.PrimeAnnuel, \r\np.CommissionPourcent, \r\np.CommissionMontant, \r\ne.CodeUtil,\r\nFALSE AS PutInOne,\r\n\'\' As PutInOneText\r\n','Polices p\r\nJOIN lstStatusPolice lsp \r\n  ON lsp.PKStatusPolice = p.FKStatusPolice\r\nJOIN CieDetails cd \r\n  ON cd.PKCieDetail = p.FKCie\r\nJOIN Classes c \r\n  ON p.FKClasse = c.PKClasse\r\nJOIN LstMode m \r\n  ON p.FKMode = m.PKMode\r\nJOIN Employers e \r\n  ON e.PKEmployer = p.FKEmployer\r\nWHERE lsp.Code IN (\'N\', \'R\') AND {0}\r\nUNION\r\nSELECT\r\np.`FKFicheClient`,\r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL,\r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL,\r\nTRUE AS PutInOne,\r\nCONCAT(p.FKFicheClient, \'-\',IFNULL(C.Prenom, \'\'), \' \',IFNULL(C.Nom, \'\'), \' \',IFNULL(C.Rue, \'\'), \' \',IFNULL(C.App,\'\'), \' \',IFNULL(C.Ville,\'\'), \' \',IFNULL(C.Province,\'\'), \' \',IFNULL(C.Pays,\'\'), \' \',IFNULL(C.TelCell,\'\'),\'/\', IFNULL(C.TelTrav,\'\'), \'/\', IFNULL(C.Telephone,\'\')) AS PutInOneText\r\nFROM Polices p\r\nJOIN lstStatusPolice lsp \r\n  ON lsp.PKStatusPolice = p.FKStatusPolice\r\nJOIN Clients AS C\r\n  ON C.PKClient = p.`FKClient`\r\nWHERE lsp.Code IN (\'N\', \'R\') AND {0}\r\nGROUP BY p.`FKFicheClient`\r\nUNION\r\nSELECT \r\np.`FKFicheClient`,\r\n5000, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL,\r\nNULL, \r\nNULL, \r\nNULL, \r\nSUM(p.PrimeAnnuel), \r\nNULL, \r\nSUM(p.CommissionMontant), \r\nNULL,\r\nFALSE AS PutInOne,\r\n\'\' AS PutInOneText\r\nFROM Polices p\r\nJOIN lstStatusPolice lsp \r\n  ON lsp.PKStatusPolice = p.FKStatusPolice\r\nWHERE lsp.Code IN (\'N\', \'R\') AND {0}\r\nGROUP BY p.`FKFicheClient`',NULL,NULL,NULL,'ORDER BY `FKFicheClient`, `PoliceNum`',NULL,NULL,NULL,'Producteur,Assureur,Module,Succursale',NULL,'Evroren',NULL,'p.FKSuccursales','p.FKModule',NULL,NULL,NULL,NULL,'p.FKEmployer',NULL,NULL,'p.FKCie',NULL,NULL,NULL,NULL,'1','ClientPolice','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2015-03-20 13:18:47');")
        End If

        ' This runs on every pass, whether or not the report was inserted; setting the same value
        ' again changes nothing.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET GroupNSF = 1 WHERE PKCodeSousCode = 62")
    End Sub

    ''' <summary>
    ''' Only delegates to ChangementZenmelia_1_10_42.
    ''' </summary>
    Private Sub Changement_1_10_42()
        ChangementZenmelia_1_10_42()
    End Sub
    ''' <summary>
    ''' Adds three composite indexes, each named NewMod, on three different tables. MySQL index
    ''' names only need to be unique within one table, so reusing the name causes no clash.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_42()
        ' In these composite indexes, the order of the columns decides which leading column sets a
        ' query can use.
        G_DBConnection.AddIndexToTable("DroitRapport_Rapports", "NewMod", "FKRapport, FKModule, FKEmployer")
        ' A query can use this index when it filters on FKSuccursale alone, FKSuccursale with
        ' FKEmployer, or all three columns. A filter on FKEmployer or FKType alone cannot use it.
        G_DBConnection.AddIndexToTable("Commissions", "NewMod", "FKSuccursale, FKEmployer, FKType")
        ' With FKEmployer first, lookups by employer alone can use this index, and so can lookups
        ' by employer and branch together; lookups by FKSuccursale alone cannot.
        G_DBConnection.AddIndexToTable("DroitAdministrateurs", "NewMod", "FKEmployer, FKSuccursale")
    End Sub
    ''' <summary>
    ''' Only delegates to ChangementZenmelia_1_10_45.
    ''' </summary>
    Private Sub Changement_1_10_45()
        ChangementZenmelia_1_10_45()
    End Sub
    ''' <summary>
    ''' Builds a Routine for the stored procedure SP_V_InfoChequeGL and hands it to AddToDictio
    ''' under that name. The procedure joins each GLCheque to its GL operations and looks up the
    ''' amount in words through five LEFT JOINs on ChiffreEnLettre, one per group of digits.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_45()
        ' R is used without New, so Routine must be a value type for these assignments to work.
        Dim R As Routine

        R.ChangeTab = False
        ' The body uses PREPARE and EXECUTE, which MySQL allows inside a stored procedure, so the
        ' query text can be built at run time from pWhere.
        R.RoutineType = e_RoutineType.StoredProc
        ' pWhere is the procedure's only argument. Its text is concatenated into the prepared SQL
        ' as is, so whatever it holds becomes part of the executed query.
        R.RoutineVariables = "(pWhere TEXT)"
        ' pWhere is appended verbatim after the last join, so it must carry its own WHERE and
        ' GROUP BY. Without GROUP BY, the SUM and GROUP_CONCAT columns fold every matching row
        ' into one.
        R.RoutineDefinition = "BEGIN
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
			  DATE_FORMAT(GH.`Date`,'%y %m %d') AS DateAMJ, 
			  DATE_FORMAT(GH.`Date`,'%d %m %y') AS DateJMA, 
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d %m %Y') AS DateFinPerJMA, 
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y %m %d') AS DateFinPerAMJ, 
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
			  GT.`DatePeriodePaye`,
             GROUP_CONCAT(DISTINCT CONCAT(IFNULL(GI.Numero,''),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture"";
			  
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

        ' Each join key takes one group of digits from GH.Amount. For 1234567.89, CELMil gets
        ' FLOOR((1234567.89 % 1000000000) / 1000000) = 1. CELTho gets FLOOR(234567.89 / 1000) =
        ' 234. CELCent gets FLOOR(567.89) = 567. CELSous gets '89', the text after the point in
        ' FORMAT(Amount,2). In French, a group equal to 1 drops the plural, for example "million"
        ' or plain "mille". The IFNULL(LENGTH(x),-11)+11 terms count a suffix only when its group
        ' exists. The words are then dash-padded to at least 55 characters; with only "cinq cent",
        ' the target is GREATEST(55, 10) = 55.
        AddToDictio("SP_V_InfoChequeGL", R)
    End Sub

    ''' <summary>
    ''' Only delegates to ChangementZenmelia_1_10_51.
    ''' </summary>
    Private Sub Changement_1_10_51()
        ' Step absent from the sources, its work unknown: ChangementStoredProc_1_10_51()
        ChangementZenmelia_1_10_51()
    End Sub

    ''' <summary>
    ''' Makes two schema changes on separate tables, Sinistres and Employers. Each helper call takes
    ''' the table and column names apart from the SQL text it runs.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_51()

        ' This widens Vehicule to VARCHAR(100) in utf8 and keeps it nullable.
        G_DBConnection.AlterColumnToTable("Sinistres", "Vehicule", "VARCHAR(100)", "ALTER TABLE `Sinistres` CHANGE `Vehicule` `Vehicule` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

        ' The UPDATE must follow the ALTER, because it writes to the column that the ALTER adds.
        ' Only existing passwords exactly 88 characters long are flagged; every other row keeps
        ' the default of 0.
        G_DBConnection.AddColumnToTable("Employers", "PwdIsCiphered", "ALTER TABLE `Employers` ADD COLUMN `PwdIsCiphered` TINYINT(1) DEFAULT 0 NULL AFTER `Password`; UPDATE Employers SET PwdIsCiphered = TRUE WHERE LENGTH(`PassWord`) = 88;", True, "DATABASE()")

    End Sub

End Module
