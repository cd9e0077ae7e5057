Imports Evroren.IG_SOC
Partial Public Module Changement_1_15
#Region "Sous Programme de Changement de version"

    ''' <summary>
    ''' Version step 1.15.40. The billing subtype insert at the end is guarded by a count check. The
    ''' calls before it are made unconditionally each time this step runs.
    ''' </summary>
    Private Sub ChangementMaxime_1_15_40()
        ' Each row's DlSequence is built as the client key, then the policy number left-padded to
        ' five digits, then a branch digit. For client 123 and policy 7, the header is 123000070,
        ' vehicle rows are 123000071, location rows are 123000072 and the closing row is
        ' 123000079. The final ORDER BY therefore lists each policy's header, then its vehicles,
        ' then its locations, then an empty row. MySQL LPAD shortens longer strings to the given
        ' length, so this key stays unique per policy only for policy numbers under 100000.
        G_DBConnection.addRapport("DetailPolPerso", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)" & vbCrLf &
                           "values('0','DetailPolPerso','Détail des polices en vigeur des lignes personnelles','Details of the policies in force of personal lines','Détail des polices en vigeur des lignes personnelles','Details of the policies in force of personal lines',NULL,NULL,'P.FKFicheClient,P.PoliceNum,CONCAT(\'C\',P.FKFicheClient,\'P\',P.PoliceNum,\' - \', IFNULL(C.Prenom,\'\'), \' \', IFNULL(C.Nom,\'\'), \', \', IFNULL(CD.`NomMoyenFR`,\'---\'),\'(\',IFNULL(P.`NoPolice`,\'---\'), \') : \',DATE(P.`DateEffective`), \' <--> \', DATE(P.`DateEcheance`) ) AS PutInOneText,\'\' AS Info1,\'\' AS `Info2`,\'\' AS `Info3`,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),0) AS UNSIGNED) AS DlSequence, 1 AS PutInOne, 1 AS NeedToBeBold','Polices AS P\r\n" &
                           "	LEFT JOIN Clients AS C ON\r\n" &
                           "		C.`PKClient`= P.`FKClient`\r\n" &
                           "	LEFT JOIN CieDetails AS CD\r\n" &
                           "		ON P.`FKCie` = CD.`PKCieDetail`\r\n" &
                           "WHERE P.`FKStatusPolice` IN (3,4) {0}\r\n" &
                           "UNION ALL\r\n" &
                           "SELECT AV.FKFicheClient,AV.NoPolice AS PoliceNum,\'\' AS PutInOneText,AV.`Marque` AS Info1,VT.`DescFR` AS Info2 ,AV.Annee AS Info3 ,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),1) AS UNSIGNED) AS DLSequence, 0 AS PutInOne, 0 AS NeedToBeBold \r\n" &
                            "FROM `AutoVehicules` AS AV \r\n" &
                            "	JOIN (SELECT FKFicheClient,NoPolice,MAX(`DlSequence`) AS `DlSequence` FROM `AutoVehicules` GROUP BY FKFicheClient,NoPolice) AS MDlSeq\r\n" &
                            "		ON AV.`FKFicheClient` = MDlSeq.`FKFicheClient` AND AV.`NoPolice`=MDlSeq.`NoPolice` AND AV.`DlSequence`=MDlSeq.`DlSequence`\r\n" &
                            "	JOIN Polices AS P ON P.`FKFicheClient`= AV.FKFicheClient AND P.`PoliceNum` = AV.NoPolice\r\n" &
                            "	LEFT JOIN (SELECT `Code`,DescFR,DescEN FROM EvrorenPublic.CodeCSIO WHERE Groupe=\'BODCT\' GROUP BY `Code`) AS VT\r\n" &
                            "		ON AV.Type=VT.Code\r\n" &
                            "WHERE P.`FKStatusPolice` IN (3,4) {0}\r\n" &
                            "UNION ALL\r\n" &
                            "SELECT HE.FKFicheClient,HE.NoPolice AS PoliceNum,\'\' AS PutInOneText,HE.`DescrFormule` AS Info1,HE.`Rue` AS Info2 ,HE.`Ville` AS Info3 ,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),2) AS UNSIGNED) ASDLSequence, 0 AS PutInOne, 0 AS NeedToBeBold \r\n" &
                            "FROM `HabiEmplacements` AS HE \r\n" &
                            "	JOIN (SELECT FKFicheClient,NoPolice,MAX(`DlSequence`) AS `DlSequence` FROM `HabiEmplacements` GROUP BY FKFicheClient,NoPolice) AS MDlSeq\r\n" &
                            "		ON HE.`FKFicheClient` = MDlSeq.`FKFicheClient` AND HE.`NoPolice`=MDlSeq.`NoPolice` AND HE.`DlSequence`=MDlSeq.`DlSequence`\r\n" &
                            "	JOIN Polices AS P ON P.`FKFicheClient`= HE.FKFicheClient AND P.`PoliceNum` = HE.NoPolice\r\n" &
                            "WHERE P.`FKStatusPolice` IN (3,4) {0}\r\n" &
                            "UNION ALL\r\n" &
                            "SELECT NULL AS FKFicheClient, NULL AS PoliceNum,\'\' AS PutInOneText,\'\' AS Info1,\'\' AS `Info2`,\'\' AS `Info3`,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),9) AS UNSIGNED) AS DlSequence, 0 AS PutInOne, 0 AS NeedToBeBold\r\n" &
                            "FROM Polices AS P\r\n" &
                            "	LEFT JOIN CieDetails AS CD\r\n" &
                            "		ON P.`FKCie` = CD.`PKCieDetail`\r\n" &
                            "WHERE P.`FKStatusPolice` IN (3,4) {0}\r\n" &
                            "ORDER BY `DlSequence`','',NULL,NULL,'',NULL,NULL,NULL,NULL,'Date,DateEch,DateEff,Producteur,TypePol,Assureur,Module,Succursale','ChampDateEffName','Evroren',NULL,'P.FKSuccursales','P.FKModule','P.DateEffective','P.DateEcheance',NULL,NULL,'P.FKEmployer',NULL,NULL,NULL,NULL,NULL,'P.FKCie','P.FKGenre',NULL,NULL,NULL,'1','WhereFormatAnd','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2018-01-08 13:40:08');")

        ' The source branch keeps only transaction type 3 and reports FKCodeDestination as 0. The
        ' destination branch keeps only operations with no REnverseBy and reports FKCodeSource as
        ' 0. Each row therefore shows one side of an operation. {0} is the list of GL code keys,
        ' and {1} and {2} are the filters for each side. Zero amounts are left out of both.
        UpdateRapportTable.UpdateTable("SomVersement", "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO" & vbCrLf &
                                       "JOIN GLCode AS GC" & vbCrLf &
                                       "  ON GC.`PKGLCode` = GO.`FKCodeSource`" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`" & vbCrLf &
                                       "WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}" & vbCrLf &
                                       "UNION ALL" & vbCrLf &
                                       "SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO" & vbCrLf &
                                       "JOIN GLCode AS GC" & vbCrLf &
                                       "  ON GC.`PKGLCode` = GO.`FKCodeDestination`" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`" & vbCrLf &
                                       "WHERE GO.REnverseBy IS NULL AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {2}) AS GI", UpdateRapportCol.Tables)

        ' This text is the same as the SomVersement expression; only the report key differs.
        UpdateRapportTable.UpdateTable("SomVersementFed", "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO" & vbCrLf &
                                       "JOIN GLCode AS GC" & vbCrLf &
                                       "  ON GC.`PKGLCode` = GO.`FKCodeSource`" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`" & vbCrLf &
                                       "WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}" & vbCrLf &
                                       "UNION ALL" & vbCrLf &
                                       "SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO" & vbCrLf &
                                       "JOIN GLCode AS GC" & vbCrLf &
                                       "  ON GC.`PKGLCode` = GO.`FKCodeDestination`" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`" & vbCrLf &
                                       "WHERE GO.REnverseBy IS NULL AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {2}) AS GI", UpdateRapportCol.Tables)

        ' This text is the same as the SomVersement expression; only the report key differs.
        UpdateRapportTable.UpdateTable("SomVersementProv", "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO" & vbCrLf &
                                       "JOIN GLCode AS GC" & vbCrLf &
                                       "  ON GC.`PKGLCode` = GO.`FKCodeSource`" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`" & vbCrLf &
                                       "WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}" & vbCrLf &
                                       "UNION ALL" & vbCrLf &
                                       "SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO" & vbCrLf &
                                       "JOIN GLCode AS GC" & vbCrLf &
                                       "  ON GC.`PKGLCode` = GO.`FKCodeDestination`" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`" & vbCrLf &
                                       "WHERE GO.REnverseBy IS NULL AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {2}) AS GI", UpdateRapportCol.Tables)


        ' Aging is measured back from the reference date {1}. Current covers the month before {1}.
        ' 30 covers one to two months before, 60 covers two to three months, and 90 covers
        ' anything older. An entry 45 days before {1} lands in 30. Entries dated on or after {1}
        ' fall in no bucket, though their Amount is still returned.
        UpdateRapportTable.UpdateTable("SommChronFour", "(SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount, DatePeriode," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 90Pos," & vbCrLf &
                                       "0 AS 90Neg," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0))  AS 60Pos," & vbCrLf &
                                       "0 AS 60Neg," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount,0)) AS 30Pos," & vbCrLf &
                                       "0 AS 30Neg," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount,0)) AS CurrentPos," & vbCrLf &
                                       "0 AS CurrentNeg" & vbCrLf &
                                       "FROM GLInvoice AS GI" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf &
                                       "JOIN GLOperation AS GO" & vbCrLf &
                                       "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf &
                                       "  AND FKCodeDestination = 0" & vbCrLf &
                                       "  AND `FKGLInvoicePay` IS NULL" & vbCrLf &
                                       "  AND FKGLPaiementMethod = 5" & vbCrLf &
                                       "  AND HisContreEcriture" & vbCrLf &
                                       "WHERE GO.FKPourEntityType = 'Fournisseur' AND GI.FKGLGestion = {3} AND {2}" & vbCrLf &
                                       "UNION ALL" & vbCrLf &
                                       "SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount * -1, DatePeriode," & vbCrLf &
                                       "0 AS 90Pos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 90Neg," & vbCrLf &
                                       "0 AS 60Pos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 60Neg," & vbCrLf &
                                       "0 AS 30Pos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount * -1,0)) AS 30Neg," & vbCrLf &
                                       "0 AS CurrentPos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount * -1,0)) AS CurrentNeg" & vbCrLf &
                                       "FROM GLInvoice AS GI" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf &
                                       "JOIN GLOperation AS GO" & vbCrLf &
                                       "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf &
                                       "  AND FKCodeSource = 0" & vbCrLf &
                                       "  AND `FKGLInvoicePay` IS NOT NULL" & vbCrLf &
                                       "  AND HisContreEcriture" & vbCrLf &
                                       "  AND FKGLPaiementMethod <> 5" & vbCrLf &
                                       "WHERE GO.FKPourEntityType = 'Fournisseur' AND FKGLTransactionType = 4 AND GI.FKGLGestion = {3} AND {2}" & vbCrLf &
                                       "UNION ALL" & vbCrLf &
                                       "SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount * -1, DatePeriode," & vbCrLf &
                                       "0 AS 90Pos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 90Neg," & vbCrLf &
                                       "0 AS 60Pos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 60Neg," & vbCrLf &
                                       "0 AS 30Pos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount * -1,0)) AS 30Neg," & vbCrLf &
                                       "0 AS CurrentPos," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount * -1,0)) AS CurrentNeg" & vbCrLf &
                                       "FROM GLInvoice AS GI" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf &
                                       "JOIN GLOperation AS GO" & vbCrLf &
                                       "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf &
                                       "  AND FKCodeSource = 0" & vbCrLf &
                                       "  AND `FKGLInvoicePay` IS NULL" & vbCrLf &
                                       "  AND FKGLPaiementMethod = 5" & vbCrLf &
                                       "  AND HisContreEcriture" & vbCrLf &
                                       "WHERE GO.FKPourEntityType = 'Fournisseur' AND GI.FKGLGestion = {3} AND {2}" & vbCrLf &
                                       "UNION ALL" & vbCrLf &
                                       "SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount, DatePeriode," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 90Pos," & vbCrLf &
                                       "0 AS 90Neg," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 60Pos," & vbCrLf &
                                       "0 AS 60Neg," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount,0)) AS 30Pos," & vbCrLf &
                                       "0 AS 30Neg," & vbCrLf &
                                       "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount,0)) AS CurrentPos," & vbCrLf &
                                       "0 AS CurrentNeg" & vbCrLf &
                                       "FROM GLInvoice AS GI" & vbCrLf &
                                       "JOIN GLTransaction AS GT" & vbCrLf &
                                       "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf &
                                       "JOIN GLOperation AS GO" & vbCrLf &
                                       "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf &
                                       "  AND FKCodeDestination = 0" & vbCrLf &
                                       "  AND `FKGLInvoicePay` IS NOT NULL" & vbCrLf &
                                       "  AND HisContreEcriture" & vbCrLf &
                                       "  AND FKGLPaiementMethod <> 5" & vbCrLf &
                                       "WHERE GO.FKPourEntityType = 'Fournisseur' AND FKGLTransactionType = 4 AND GI.FKGLGestion = {3} AND {2}) AS GO", UpdateRapportCol.Tables)

        ' The Routine filled in this With block describes a stored procedure, which is passed to
        ' AddToDictio after End With. Each run of the procedure gathers the latest detail rows of
        ' each policy, builds one SELECT from the caller's fragments and the fixed FROM clause,
        ' then prepares and executes it. The result set is returned directly to the caller, and
        ' nothing is stored beyond two session temporary tables.
        Dim nroutine As Routine
        ' The body first drops and rebuilds the temporary tables CommPropMax and
        ' HabiEmplacementMax on every call. Each holds MAX(DlSequence) per FKFicheClient and
        ' NoPolice, so every call sees the current latest sequence. MySQL temporary tables belong
        ' to one connection, so two sessions calling at once keep separate copies. Both tables are
        ' indexed on client and policy, which serves the LEFT JOINs that match them against each
        ' policy.
        With nroutine
            .ChangeTab = False
            ' CommProp and CommCouvertures join on CommPropMax.MaxSequence. CommChantier joins on
            ' IFNULL(CommPropMax.MaxSequence, 0), so its row is chosen by the CommProp sequence
            ' and not its own. HabiEmplacements joins on its own maximum. The last join to
            ' EmetteurGroupe is an inner join on FIND_IN_SET(FKGenre, LstFKGenre), so a policy
            ' whose genre is in no group's list is dropped. A genre listed in two groups repeats
            ' the policy's rows.
            .RoutineType = e_RoutineType.StoredProc
            ' The four TEXT names here are the ones the body's CONCAT reads, so renaming one means
            ' editing the body the same way. In the default columns, each SUM is multiplied by
            ' COUNT(DISTINCT PkOperation) / COUNT(*) to undo join fan-out. For example, one
            ' operation with MontantBrut 100 repeated over three coverage rows sums to 300, and
            ' 300 × 1 / 3 gives 100. Prime divides out Flex: Prime 1100 with Flex 10 gives
            ' ROUND(1100 / 1.10) = 1000.
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
            ' CONCAT returns NULL if any argument is NULL, and PREPARE then fails. Callers must
            ' pass '' rather than NULL for pWhere, pGroup and pOrder. A NULL pChamps also fails,
            ' because TRIM(NULL) = "" is not true and the ELSE branch concatenates the NULL. The
            ' fragments are joined verbatim with single spaces, so pWhere must carry its own WHERE
            ' keyword, and likewise for GROUP BY and ORDER BY. The default column list mixes SUM
            ' and GROUP_CONCAT with plain columns, so without a pGroup the whole result collapses
            ' into a single row.
            .RoutineDefinition = "BEGIN" & vbCrLf &
"	DECLARE pRequete TEXT; " & vbCrLf &
"	DECLARE pChampsDefault TEXT; " & vbCrLf &
"	" & vbCrLf &
"	DROP TEMPORARY TABLE IF EXISTS  CommPropMax;  " & vbCrLf &
"	CREATE TEMPORARY TABLE CommPropMax (`FKFicheClient` INT(11),  " & vbCrLf &
"	`NoPolice` INT(11),  " & vbCrLf &
"	`MaxSequence` INT(11),  " & vbCrLf &
"	INDEX (`FKFicheClient`, `NoPolice`));  " & vbCrLf &
"   " & vbCrLf &
"	INSERT INTO CommPropMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   " & vbCrLf &
"                      FROM `CommProp`" & vbCrLf &
"                      GROUP BY `FKFicheClient`,`NoPolice`);" & vbCrLf &
"                      " & vbCrLf &
"	DROP TEMPORARY TABLE IF EXISTS  HabiEmplacementMax;  " & vbCrLf &
"	CREATE TEMPORARY TABLE HabiEmplacementMax (`FKFicheClient` INT(11),  " & vbCrLf &
"	`NoPolice` INT(11),  " & vbCrLf &
"	`MaxSequence` INT(11),  " & vbCrLf &
"	INDEX (`FKFicheClient`, `NoPolice`));  " & vbCrLf &
"   " & vbCrLf &
"	INSERT INTO HabiEmplacementMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   " & vbCrLf &
"                      FROM `HabiEmplacements`" & vbCrLf &
"                      GROUP BY `FKFicheClient`,`NoPolice`);" & vbCrLf &
"	" & vbCrLf &
"	SET pChampsDefault = ""C.`Rue`," & vbCrLf &
"				REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier," & vbCrLf &
"				TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier," & vbCrLf &
"				TRIM(IFNULL(CC.App,'')) AS AppChantier," & vbCrLf &
"				TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier," & vbCrLf &
"				TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier," & vbCrLf &
"				IFNULL(CA.`Display_EN`,'') AS AffectationEN," & vbCrLf &
"				IFNULL(CA.`Display_FR`,'') AS AffectationFR," & vbCrLf &
"				IFNULL(CT.`Display_EN`,'') AS TypeChantierEN," & vbCrLf &
"				IFNULL(CT.`Display_FR`,'') AS TypeChantierFR," & vbCrLf &
"				CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN," & vbCrLf &
"				CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR," & vbCrLf &
"				P.`NoPolice`, " & vbCrLf &
"				TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom," & vbCrLf &
"				C.`Ville`," & vbCrLf &
"				C.`Province`," & vbCrLf &
"				C.`CodePostal`," & vbCrLf &
"				CP.`LimParSin`," & vbCrLf &
"				CP.`LimParYear`," & vbCrLf &
"				CP.`Franchise`," & vbCrLf &
"				CP.`NbRepresentant`," & vbCrLf &
"				CAST(P.`DateEffective` AS DATE) AS `DateEffective`," & vbCrLf &
"				CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`," & vbCrLf &
"				(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime," & vbCrLf &
"				CP.`Flex`," & vbCrLf &
"				CP.`PrimeAnnuel`," & vbCrLf &
"				P.PrimeAnnuel AS AnnuelPolice," & vbCrLf &
"				SUM(O.`MontantBrut`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantBrut," & vbCrLf &
"				SUM(O.`FDMontant` + O.Honoraire) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Frais`," & vbCrLf &
"				SUM(O.`MontantTaxe`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantTaxe," & vbCrLf &
"				SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Total`," & vbCrLf &
"				SUM(O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantComiComp," & vbCrLf &
"				SUM(O.`MontantBrut` - O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `PrimeNette`," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Rue,NULL)) AS RueEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Ville,NULL)) AS VilleEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Province,NULL)) AS ProvEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.CPostal, NULL)) AS CPEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrAffectation, NULL)) AS DescAffectEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrRevetement, NULL)) AS DescRevEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.AnneeConst, NULL)) AS AnnConstEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.NbEtage, NULL)) AS NbEtageEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.MontantGlobal, NULL)) AS MntGlobalEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.RegleProportionnel, NULL)) AS ReglePropEmp1," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Rue,NULL)) AS RueEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Ville,NULL)) AS VilleEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Province,NULL)) AS ProvEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.CPostal, NULL)) AS CPEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrAffectation, NULL)) AS DescAffectEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrRevetement, NULL)) AS DescRevEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.AnneeConst, NULL)) AS AnnConstEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.NbEtage, NULL)) AS NbEtageEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.MontantGlobal, NULL)) AS MntGlobalEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.RegleProportionnel, NULL)) AS ReglePropEmp2," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`LimitGarantie`,NULL)) AS PropDmgLim," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2840-PersonalAdvertising',CCV.`LimitGarantie`,NULL)) AS PersLiability," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2841-MedicalPayments',CCV.`LimitGarantie`,NULL)) AS MedPaym," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`LimitGarantie`,NULL)) AS TTLLim," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`Franchise`,NULL)) TTLFranch," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Franchise`,NULL)) AS Deductible," & vbCrLf &
"				5000000 AS LimABC," & vbCrLf &
"				2000000 AS ProdOper," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2867-QPF6',CCV.`LimitGarantie`,NULL)) AS FPQ6," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Prime`,NULL)) AS CGLPrime," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Pourcent`,NULL)) AS PourEquip," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`LimitGarantie`,NULL)) AS LimEquip," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescEN`,NULL))  AS DescEquipEN," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescFR`,NULL)) AS DescEquipFR," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Franchise`,NULL)) AS FranchEquip," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Prime`,NULL)) AS PrimeEquip," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Pourcent`,NULL)) AS PourTool," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`LimitGarantie`,NULL)) AS LimTool," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescEN`,NULL)) AS DescToolEN," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescFR`,NULL)) AS DescToolFR," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Franchise`,NULL)) AS FranchTool," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Prime`,NULL)) AS PrimeTool," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Pourcent`,NULL)) AS PourContent," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`LimitGarantie`,NULL)) AS LimContent," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescEN`,NULL)) AS DescContentEN," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescFR`,NULL)) AS DescContentFR," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Franchise`,NULL)) AS FranchContent," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Prime`,NULL)) AS PrimeContent," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Pourcent`,NULL)) AS PourRental," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`LimitGarantie`,NULL)) AS LimRental," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescEN`,NULL)) AS DescRentalEN," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescFR`,NULL)) AS DescRentalFR," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Franchise`,NULL)) AS FranchRental," & vbCrLf &
"				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Prime`,NULL)) AS PrimeRental"";" & vbCrLf &
"" & vbCrLf &
"	SET pRequete = ""FROM Operation AS O" & vbCrLf &
"			JOIN CieDetails AS CD" & vbCrLf &
"			  ON CD.PKCieDetail = O.FKCie" & vbCrLf &
"			JOIN Emetteur AS E" & vbCrLf &
"			  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies" & vbCrLf &
"			JOIN LstCodeSousCodes AS LCSC" & vbCrLf &
"			  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & vbCrLf &
"			JOIN Polices AS P" & vbCrLf &
"			  ON P.`FKFicheClient` = O.`FKClient`" & vbCrLf &
"			  AND P.`PoliceNum` = O.`FkPolice`" & vbCrLf &
"			JOIN Clients AS C" & vbCrLf &
"			  ON C.`PKClient` = P.`FKAssure`" & vbCrLf &
"			LEFT JOIN CommPropMax AS CPM" & vbCrLf &
"			  ON CPM.FKFicheClient = P.`FKFicheClient`" & vbCrLf &
"			  AND CPM.NoPolice = P.`PoliceNum`" & vbCrLf &
"			LEFT JOIN HabiEmplacementMax AS HEM" & vbCrLf &
"			  ON HEM.FKFicheClient = P.`FKFicheClient`" & vbCrLf &
"			  AND HEM.NoPolice = P.`PoliceNum`" & vbCrLf &
"			LEFT JOIN CommProp AS CP" & vbCrLf &
"			  ON CP.`FKFicheClient` = P.`FKFicheClient`" & vbCrLf &
"			  AND CP.`NoPolice` = P.`PoliceNum`" & vbCrLf &
"			  AND CP.`DlSequence` = CPM.MaxSequence" & vbCrLf &
"			LEFT JOIN CommChantier AS CC" & vbCrLf &
"			  ON CC.`FKFicheClient` = P.`FKFicheClient`" & vbCrLf &
"			  AND CC.`NoPolice` = P.`PoliceNum`" & vbCrLf &
"			  AND CC.`DlSequence` = IFNULL(CPM.MaxSequence,0)" & vbCrLf &
"			LEFT JOIN HabiEmplacements AS HE" & vbCrLf &
"			  ON HE.FKFicheClient = P.FKFicheClient" & vbCrLf &
"			  AND HE.NoPolice = P.PoliceNum" & vbCrLf &
"			  AND HE.DlSequence = HEM.MaxSequence" & vbCrLf &
"			LEFT JOIN `CommChantierChoix` AS CA" & vbCrLf &
"			  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`" & vbCrLf &
"			LEFT JOIN `CommChantierChoix` AS CT" & vbCrLf &
"			  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`" & vbCrLf &
"			LEFT JOIN `CommChantierChoix` AS CM" & vbCrLf &
"			  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`" & vbCrLf &
"			LEFT JOIN Employers AS EP" & vbCrLf &
"			  ON EP.`PKEmployer` = P.`FKEmployer`" & vbCrLf &
"			LEFT JOIN Classes AS CL" & vbCrLf &
"			  ON CL.`PKClasse` = P.`FKClasse`" & vbCrLf &
"			LEFT JOIN CommCouvertures AS CCV" & vbCrLf &
"			  ON CCV.`FKFicheClient` = P.`FKFicheClient`" & vbCrLf &
"			  AND CCV.`NoPolice` = P.`PoliceNum`" & vbCrLf &
"			  AND CCV.`DlSequence` = CPM.MaxSequence" & vbCrLf &
"			LEFT JOIN EvrorenPublic.CodeCSIOXML AS CSIO" & vbCrLf &
"			  ON CSIO.PKCodeCSIOXML = SUBSTRING(CCV.`Code`,1,INSTR(CCV.`Code`,'-') -1)" & vbCrLf &
"			JOIN `EmetteurGroupe` AS EG " & vbCrLf &
"			  ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)"";" & vbCrLf &
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
"        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
"	END IF; " & vbCrLf &
"   " & vbCrLf &
"	PREPARE stmt FROM @pRequete; " & vbCrLf &
"	EXECUTE stmt; " & vbCrLf &
"END"

        End With
        ' Stored procedures are looked up by this name, so it must match the name callers use.
        AddToDictio("SP_V_BordereauCombineComm", nroutine)

        ' Existing companies get 0, so their payables keep deducting commission until the flag is
        ' set. The Payable_Ass, somprodass and SomProdModule expressions below read
        ' Ci.IncCommissionPayable. Those reports fail to run on a database where this column has
        ' not been added.
        G_DBConnection.AddColumnToTable("CieDetails", "IncCommissionPayable", "ALTER TABLE `CieDetails` ADD COLUMN `IncCommissionPayable` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Payable is filled only for companies with FKMode 1 and Recevable only for FKMode 2; the
        ' other column is 0. Payable = fees + tax when the insurer collects it + gross −
        ' commission. The commission is not deducted when IncCommissionPayable is set. Example:
        ' gross 1000, insurer tax 90, fees 20 and commission 150 give 960, or 1110 with the flag
        ' set. A NULL flag behaves like 0.
        UpdateRapportTable.UpdateTable("Payable_Ass", "Cli.FKFicheClient," & vbCrLf &
                                       "P.`NoPolice`," & vbCrLf &
                                       "TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`," & vbCrLf &
                                       "TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`," & vbCrLf &
                                       "Cl.DescCourtFR AS Cl_DescCourtFR," & vbCrLf &
                                       "Cl.DescCourtEN AS Cl_DescCourtEN," & vbCrLf &
                                       "`G`.`DescCourtFR` AS `G_DescCourtFR`," & vbCrLf &
                                       "`G`.`DescCourtEN` AS `G_DescCourtEN`," & vbCrLf &
                                       "`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`," & vbCrLf &
                                       "`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`," & vbCrLf &
                                       "`O`.`DateEff`, " & vbCrLf &
                                       "SUM(VMTF.MtFDCie) AS FraisDivers," & vbCrLf &
                                       "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA," & vbCrLf &
                                       "`MontantBrut`," & vbCrLf &
                                       "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal," & vbCrLf &
                                       "O.`TauxComiComp` AS TauxComiComp," & vbCrLf &
                                       "`MontantComiComp`," & vbCrLf &
                                       "IF(Ci.FKMode = 1, IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`), 0) AS Payable," & vbCrLf &
                                       "IF(Ci.FKMode = 2, IFNULL(SUM(VMTF.MtFDCabinet + VMTF.MtFDProd),0)+IF(Ci.`Tax`='Cabinet', `MontantTaxe`, 0 ) + `MontantComiComp` + O.Honoraire, 0) AS Recevable," & vbCrLf &
                                       "O.Honoraire AS Honoraire," & vbCrLf &
                                       "IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) AS HonoraireCie," & vbCrLf &
                                       "Ci.NomCourtFR, " & vbCrLf &
                                       "Ci.NomCourtEN," & vbCrLf &
                                       "Ci.FKRegroupementDeCies", UpdateRapportCol.SelectColumns)

        ' Agence rows are TypePol 'A' and Direct rows are any other value. A NULL TypePol fails
        ' both tests and is left out of every split column. Only Payable_Agence honours
        ' IncCommissionPayable; Payable_Direct always deducts the commission.
        UpdateRapportTable.UpdateTable("somprodass", "Ci.NomLongFR," & vbCrLf &
                                       "Ci.NomLongEN," & vbCrLf &
                                       "Ci.CodeAgent," & vbCrLf &
                                       "Ci.FKRegroupementDeCies," & vbCrLf &
                                       "Ci.FKSuccursale," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct," & vbCrLf &
                                       "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie," & vbCrLf &
                                       "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence," & vbCrLf &
                                       "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD," & vbCrLf &
                                       "SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD", UpdateRapportCol.SelectColumns)


        ' This uses the same Agence/Direct split and commission rules as somprodass, reported per
        ' module instead of per company. IncCommissionPayable again applies only to the Agence
        ' payable.
        UpdateRapportTable.UpdateTable("SomProdModule", "M.CodeModule," & vbCrLf &
                                       "M.FkSuccursale," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct," & vbCrLf &
                                       "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct," & vbCrLf &
                                       "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie," & vbCrLf &
                                       "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence," & vbCrLf &
                                       "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct", UpdateRapportCol.SelectColumns)

        ' The insert runs only when no subtype with CodeType 'Facturation' exists, so running this
        ' step again adds no duplicate.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TachesSousType WHERE CodeType = 'Facturation'") = 0 Then
            ' The row is active, has IsTelRouge 0, uses the same French and English name, and has
            ' FkType 4. Its CodeType is the same text the COUNT above tests, which is what lets
            ' that guard see this row on the next run.
            G_DBConnection.ExecuteNonQueryDistant("insert into `TachesSousType` (`NomSousTypeFR`, `FkType`, `NomSousTypeEN`, `CodeType`, `IsTelRouge`, `Actif`, `UpdateDate`) " & vbCrLf &
                                                  "values('Facturation','4','Facturation','Facturation','0','1','1900-01-01 00:00:00');")
        End If
    End Sub

#End Region

End Module
