Partial Module Changement_1_18


    ''' <summary>
    ''' Applies one batch of database changes in a fixed order. Four stored procedures are defined
    ''' and passed to AddToDictio, report column lists are stored through UpdateTable, CommProp
    ''' gains columns whose code lists are then seeded, a table and two keys are added, and
    ''' FilesSansPapier rows are reassigned. The code seeding is guarded by row counts, and the
    ''' closing UPDATE matches nothing once applied, so those steps do not repeat on a second run.
    ''' </summary>
    Private Sub ChangementIxmelix_1_18_30()

        ' Reused for all four procedure definitions. Each definition is built on a new instance
        ' rather than by changing the one already handed to AddToDictio.
        Dim mRoutine As mEvroren.Routine

        ' SP_V_ClosingPromoteur fills a temporary table with one row per client file and policy,
        ' then runs a caller-shaped SELECT over it joined to policy, client, insurer and promoter
        ' names. Each Period flag is 1 when its date lies from pDateDe up to but not including
        ' pDateA, because the end bound is pDateA minus one second, which is 23:59:59 of the
        ' previous day. A missing date is replaced by 1900-01-01, so it scores 0 unless pDateDe is
        ' that early.
        mRoutine = New mEvroren.Routine With {.ChangeTab = False}
        ' Inside the VB literal each doubled quote becomes one double quote, so the procedure's
        ' string constants are double-quoted SQL strings. That reading depends on the server not
        ' running with ANSI_QUOTES.
        mRoutine.RoutineType = e_RoutineType.StoredProc
        ' Parameters are positional. pWhere, pGroup and pOrder are pasted verbatim after the FROM
        ' text, so each must carry its own keyword, such as a whole WHERE clause, or be an empty
        ' string. MySQL CONCAT returns NULL when any argument is NULL, so a NULL in any of them
        ' leaves nothing to PREPARE. An empty pChamps selects the default column list. An empty
        ' pChampsSUM skips the second, totals result set, which reuses pWhere but not pGroup or
        ' pOrder.
        mRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT,pChampsSUM TEXT,pDateDe DATE, pDateA DATE)"
        ' Rows merge on the (FkFicheClient, NoPolice) key through ON DUPLICATE KEY UPDATE, so the
        ' order of the phases decides which value survives. Quotations set DateCot. The first
        ' downloaded AutoProp sequence (lowest DLSequence with FkDownload set) sets DateSoum and
        ' MntSoum. HabiProp runs next and overwrites both for a policy found in each; its amount
        ' is the sum of HabiEmplacements.Prime for that sequence, or NULL when there are no
        ' locations. New-business invoices then set NoIARD, DateNouv and both amounts, creating
        ' rows that had no quotation. The table is dropped before creation and again at the end.
        mRoutine.RoutineDefinition = "BEGIN  
DECLARE pRequete TEXT;  
DECLARE pRequeteSUM TEXT;  
DECLARE pChampsDefault TEXT;  
  
-- ******************************** --  
-- Creation d'une table temporaire --  
-- ******************************** --  
DROP TEMPORARY TABLE IF EXISTS tmpClosing ;  
CREATE TEMPORARY TABLE tmpClosing (  
  `FkFicheClient` INT (11) NOT NULL,  
  `NoPolice` INT (11),  
  `NoIARD` VARCHAR (200),  
  `DateCot` DATETIME,  
  `DateSoum` DATETIME,  
  `MntSoum` DECIMAL (12, 2),  
  `DateNouv` DATETIME,  
  `MntNouv` DECIMAL (12, 2),  
  `MntNouvCom` DECIMAL (12, 2),  
  PeriodCot TINYINT (1),  
  PeriodSoum TINYINT (1),  
  PeriodNouv TINYINT (1),   
PRIMARY KEY (`FkFicheClient`,NoPolice)  
);  
  
-- ******************************** --  
-- Ajout des quotation  --  
-- ******************************** --  
INSERT INTO tmpClosing  
(  
	FKFicheClient,   
	`NoPolice`,  
	`NoIARD`,  
	DateCot  
)  
SELECT   
	O.`FKClient` AS FKFicheClient,   
	O.`FkPolice`,  
	O.`NoIARD`,  
	O.`DateOp`  
FROM Operation AS O  
WHERE O.`Code`='Q' AND O.`SousCode` LIKE 'N%'  
ON DUPLICATE KEY UPDATE DateCot = O.`DateOp`;  
  
  
-- ******************************** --  
-- de la date de la premiere face downloader --  
-- ******************************** --  
INSERT INTO tmpClosing  
(  
	FKFicheClient,   
	`NoPolice`,  
	DateSoum,  
	MntSoum  
)  
SELECT * FROM   
(  
SELECT   
	A.FKFicheClient,   
	A.`NoPolice`,  
	MIN(A.`DlDate`) AS `DlDate`,  
	MIN(A.`TotPrm`) AS `TotPrm`  
FROM AutoProp AS A   
	JOIN (SELECT FKFicheClient, NoPolice, MIN(DLSequence) AS MinSequence FROM AutoProp WHERE NOT ISNULL(`FkDownload`) GROUP BY FKFicheClient, NoPolice) AS AM  
	  ON AM.FKFicheClient = A.`FKFicheClient` AND AM.NoPolice = A.`NoPolice` AND AM.MinSequence = A.DLSequence  
WHERE NOT ISNULL(A.`FkDownload`) -- AND A.`DlDate`>'2014-01-01'   
GROUP BY A.`FKFicheClient`,A.`NoPolice`  
) AS dta  
ON DUPLICATE KEY UPDATE DateSoum = dta.`DlDate`,MntSoum=dta.TotPrm;  
  
INSERT INTO tmpClosing  
(  
	FKFicheClient,   
	`NoPolice`,  
	DateSoum,  
	MntSoum  
)  
SELECT * FROM   
(  
SELECT   
	P.FKFicheClient,   
	P.`NoPolice`,  
	P.`DlDate`,  
	SUM(HE.Prime) AS TotPrm  
FROM HabiProp AS P   
	JOIN (SELECT FKFicheClient, NoPolice, MIN(DLSequence) AS MinSequence FROM HabiProp WHERE NOT ISNULL(`FkDownload`) GROUP BY FKFicheClient, NoPolice) AS PM  
	  ON PM.FKFicheClient = P.`FKFicheClient` AND PM.NoPolice = P.`NoPolice` AND PM.MinSequence = P.DLSequence  
	LEFT JOIN HabiEmplacements AS HE ON P.`FKFicheClient`=HE.FKFicheClient AND P.`NoPolice` = HE.NoPolice AND P.DLSequence=HE.DLSequence  
WHERE NOT ISNULL(P.`FkDownload`) -- AND P.`DlDate`>'2014-01-01'   
GROUP BY P.`FKFicheClient`,P.`NoPolice`  
) AS dta  
ON DUPLICATE KEY UPDATE DateSoum = dta.`DlDate`,MntSoum=dta.TotPrm;  
  
  
-- ******************************** --  
-- des factures de nouvelle --  
-- ******************************** --  
INSERT INTO tmpClosing  
(  
	FKFicheClient,   
	`NoPolice`,  
	`NoIARD`,  
	DateNouv,  
	MntNouv,  
	MntNouvCom  
)  
SELECT   
	O.`FKClient` AS FKFicheClient,   
	O.`FkPolice`,  
	O.`NoIARD`,  
	O.`DateOp`,  
	O.`MontantBrut`,  
	O.MontantComiComp  
FROM Operation AS O  
WHERE O.`Code`='N' AND O.`SousCode` IN ('-','N','P','Q')  
ON DUPLICATE KEY UPDATE NoIARD = O.`NoIARD`,DateNouv=O.`DateOp`,MntNouv=O.`MontantBrut`,MntNouvCom =O.MontantComiComp;  
  
-- ******************************** --  
--  --  
-- ******************************** --  
UPDATE tmpClosing SET PeriodCot = IFNULL(DateCot,'1900-01-01') BETWEEN pDateDe AND DATE_ADD(pDateA,INTERVAL -1 SECOND);  
UPDATE tmpClosing SET PeriodSoum = IFNULL(DateSoum,'1900-01-01') BETWEEN pDateDe AND DATE_ADD(pDateA,INTERVAL -1 SECOND);  
UPDATE tmpClosing SET PeriodNouv = IFNULL(DateNouv,'1900-01-01') BETWEEN pDateDe AND DATE_ADD(pDateA,INTERVAL -1 SECOND);  
  
  
SET pChampsDefault = ""	TC.`FkFicheClient`,  
	TC.`NoPolice`,  
	TC.`NoIARD`,  
	TC.`DateCot`,  
	TC.`DateSoum`,  
	TC.`MntSoum`,  
	TC.`DateNouv`,  
	TC.`MntNouv`,  
	TC.PeriodCot,  
	TC.PeriodSoum,  
	TC.PeriodNouv,  
	TRIM(CONCAT(C.`Prenom`,' ',C.`Nom`)) AS NomClient,  
	CD.`NomMoyenFR` AS AssureurFR,  
	CD.`NomMoyenEN` AS AssureurEN,  
	PP1.`DescFR` AS Prom1FR,  
	PP1.`DescEN` AS Prom1EN,  
	PP2.`DescFR` AS Prom2FR,  
	PP2.`DescEN` AS Prom2EN"";  
    
  SET pRequete = ""FROM tmpClosing AS TC  
	LEFT JOIN Polices AS P ON TC.FkFicheClient=P.`FKFicheClient` AND TC.NoPolice=P.`PoliceNum`  
	LEFT JOIN Clients AS C ON C.`PKClient` = P.`FKClient`  
	LEFT JOIN CieDetails AS CD ON CD.`PKCieDetail`=P.`FKCie`  
	LEFT JOIN `PromoteurPolice` AS PP1 ON PP1.`PKPromoteurPolice` = P.`FKPromoteurPolice1`  
	LEFT JOIN `PromoteurPolice` AS PP2 ON PP2.`PKPromoteurPolice` = P.`FKPromoteurPolice2`"";  
	  
IF TRIM(pChamps) = """" THEN  
	SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder,"";"");  
ELSE   
	SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder,"";"");  
END IF;  
   
PREPARE stmt FROM @pRequete;  
EXECUTE stmt;  
  
IF TRIM(pChampsSUM) <> """" THEN  
	SET @pRequeteSUM = CONCAT("" Select "",pChampsSUM,"" "",pRequete,"" "",pWhere,"";"");  
	PREPARE stmt FROM @pRequeteSUM;  
	EXECUTE stmt;  
END IF;  
DROP TEMPORARY TABLE IF EXISTS tmpClosing ;  
  
    END"

        Dim String_Routine As String = "SP_V_ClosingPromoteur"

        AddToDictio(String_Routine, mRoutine)


        ' From here on String_Routine holds the report key passed to UpdateTable, not a procedure
        ' name.
        String_Routine = "PromoCommClosing"

        ' These default columns use the TC, C, CD, PP1 and PP2 aliases defined by the FROM text of
        ' SP_V_ClosingPromoteur. They include MntNouvCom, which the procedure's own default list
        ' leaves out.
        Dim mSQL As String = "TC.`FkFicheClient`, 
	TC.`NoPolice`, 
	TC.`NoIARD`, 
	TC.`DateCot`, 
	TC.`DateSoum`, 
	TC.`MntSoum`, 
	TC.`DateNouv`, 
	TC.`MntNouv`, 
	TC.`MntNouvCom`, 
	TC.PeriodCot, 
	TC.PeriodSoum, 
	TC.PeriodNouv, 
	TRIM(CONCAT(C.`Prenom`,' ',C.`Nom`)) AS NomClient, 
	CD.`NomMoyenFR` AS AssureurFR, 
	CD.`NomMoyenEN` AS AssureurEN, 
	PP1.`DescFR` AS Prom1FR, 
	PP1.`DescEN` AS Prom1EN, 
	PP2.`DescFR` AS Prom2FR, 
	PP2.`DescEN` AS Prom2EN"

        UpdateTable(String_Routine, mSQL, UpdateRapportCol.SelectColumns)

        ' The totals row uses the same aliases in the same order as the column list: text and date
        ' columns become '' and amounts are summed. Summing the 0/1 Period flags counts the rows
        ' inside the window; for example, flags 1, 0 and 1 give 2.
        mSQL = "	'' as `FkFicheClient`, 
	'' as `NoPolice`, 
	'' as `NoIARD`, 
	'' as `DateCot`, 
	'' as `DateSoum`, 
	SUM(TC.`MntSoum`) AS `MntSoum`, 
	'' as `DateNouv`, 
	SUM(TC.`MntNouv`) AS MntNouv, 
	SUM(TC.`MntNouvCom`) AS `MntNouvCom`, 
	sum(PeriodCot) as PeriodCot, 
	sum(PeriodSoum) as PeriodSoum, 
	sum(PeriodNouv) as PeriodNouv, 
	'' AS NomClient, 
	'' AS AssureurFR, 
	'' AS AssureurEN, 
	'' AS Prom1FR, 
	'' AS Prom1EN, 
	'' AS Prom2FR, 
	'' AS Prom2EN"

        UpdateTable(String_Routine, mSQL, UpdateRapportCol.FooterSum)

        String_Routine = "PromoCommClosingSum1"
        ' The summary lists each distinct first-promoter name once, comma-separated, within each
        ' group the caller forms. The six totals match those of the PromoCommClosing footer.
        mSQL = "	SUM(TC.`MntSoum`) AS `MntSoum`,  
	SUM(TC.`MntNouv`) AS MntNouv,  
	SUM(TC.`MntNouvCom`) AS MntNouvCom,  
	SUM(PeriodCot) AS PeriodCot,  
	SUM(PeriodSoum) AS PeriodSoum,  
	SUM(PeriodNouv) AS PeriodNouv,  
	GROUP_CONCAT(DISTINCT PP1.`DescFR` SEPARATOR ', ') AS Prom1FR,  
	GROUP_CONCAT(DISTINCT PP1.`DescEN` SEPARATOR ', ') AS Prom1EN,  
	PP2.`DescFR` AS Prom2FR,  
	PP2.`DescEN` AS Prom2EN"
        UpdateTable(String_Routine, mSQL, UpdateRapportCol.SelectColumns)

        String_Routine = "PromoCommClosingSum1"
        ' The footer for the same report keeps the six totals and blanks the four promoter
        ' columns, so the totals row carries no name.
        mSQL = "	SUM(TC.`MntSoum`) AS `MntSoum`,  
	SUM(TC.`MntNouv`) AS MntNouv,  
	SUM(TC.`MntNouvCom`) AS MntNouvCom,  
	SUM(PeriodCot) AS PeriodCot,  
	SUM(PeriodSoum) AS PeriodSoum,  
	SUM(PeriodNouv) AS PeriodNouv,  
	'' AS Prom1FR,  
	'' AS Prom1EN,  
	'' AS Prom2FR,  
	'' AS Prom2EN"
        UpdateTable(String_Routine, mSQL, UpdateRapportCol.FooterSum)

        String_Routine = "PromoCommClosingSum2"
        ' Same totals as PromoCommClosingSum1, but the first promoter's French and English names
        ' are returned directly instead of as a concatenated list.
        mSQL = "	SUM(TC.`MntSoum`) AS `MntSoum`, 
	SUM(TC.`MntNouv`) AS MntNouv, 
	SUM(TC.`MntNouvCom`) AS MntNouvCom, 
	SUM(PeriodCot) AS PeriodCot, 
	SUM(PeriodSoum) AS PeriodSoum, 
	SUM(PeriodNouv) AS PeriodNouv, 
	PP1.`DescFR` AS Prom1FR, 
	PP1.`DescEN` AS Prom1EN, 
	PP2.`DescFR` AS Prom2FR, 
	PP2.`DescEN` AS Prom2EN"
        UpdateTable(String_Routine, mSQL, UpdateRapportCol.SelectColumns)


        String_Routine = "PromoCommClosingSum2"
        ' As with Sum1, the footer keeps the totals and blanks every promoter column.
        mSQL = "	SUM(TC.`MntSoum`) AS `MntSoum`, 
	SUM(TC.`MntNouv`) AS MntNouv, 
	SUM(TC.`MntNouvCom`) AS MntNouvCom, 
	SUM(PeriodCot) AS PeriodCot, 
	SUM(PeriodSoum) AS PeriodSoum, 
	SUM(PeriodNouv) AS PeriodNouv, 
	'' AS Prom1FR, 
	'' AS Prom1EN, 
	'' AS Prom2FR, 
	'' AS Prom2EN"
        UpdateTable(String_Routine, mSQL, UpdateRapportCol.FooterSum)


        '--------------------------------------------
        '20/12/2016
        '--------------------------------------------
        mRoutine = New mEvroren.Routine With {.ChangeTab = False}
        mRoutine.RoutineType = e_RoutineType.StoredProc
        ' There are four parameters here, with no totals query and no date window. pWhere, pGroup
        ' and pOrder are pasted raw, as in the closing procedure, and no trailing semicolon is
        ' appended.
        mRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' MinMax holds one row per NoMemoOriginal chain: the lowest and highest PkTache, the task
        ' count, and the earliest and latest DateModifier, with values at or before 1900-01-01
        ' clamped to that date; NULL dates are skipped by MIN and MAX. The first task joins to its
        ' creator and the last task (EndTache) joins to its closer through inner joins, so a chain
        ' missing either employee drops out. NoPolice comes from Polices, or else from PoliceVie
        ' with every 'V' stripped from FKPolice, so 'V123' matches PoliceNum '123'. MinMax stays
        ' until the next call's DROP.
        mRoutine.RoutineDefinition = "BEGIN  
  
DECLARE pRequete TEXT;  
DECLARE pChampsDefault TEXT;  
  
DROP TEMPORARY TABLE IF EXISTS MinMax;  
CREATE TEMPORARY TABLE MinMax (`Premier` INT(11),  
  `Dernier` INT(11),  
  `PremierDate` DATETIME,  
  `DernierDate` DATETIME,  
  `CountTache` INT(11),  
  INDEX (`Premier`),  
  INDEX (`Dernier`)  
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;  
    
INSERT INTO MinMax (SELECT MIN(PkTache) AS Premier, MAX(PkTache) AS Dernier, MIN(IF(DateModifier<='1900-01-01 00:00:00','1900-01-01 00:00:00',DateModifier)) AS PremierDate,  
					MAX(IF(DateModifier<='1900-01-01 00:00:00','1900-01-01 00:00:00',DateModifier)) AS DernierDate, COUNT(PkTache) AS CountTache  
					FROM Taches  
					GROUP BY NoMemoOriginal);  
  
SET pChampsDefault = ""Creator.Prenom AS CreatorPrenom,  
	Creator.Nom AS CreatorNom,  
	CONCAT(Creator.Prenom, ' ', Creator.Nom) AS CreatorNomPrenom,  
	Closer.Prenom AS CloserPrenom,  
	Closer.Nom AS CloserNom,  
	CONCAT(Closer.Prenom, ' ', Closer.Nom) AS CloserNomPrenom,  
	MinMax.*,  
	EndTache.FKFicheClient,  
	EndTache.FKPolice,  
	IFNULL(P.NoPolice,PV.`NoPolice`) AS NoPolice,  
	C.Prenom AS ClientPrenom,  
	C.Nom AS ClientNom,  
	CONCAT(C.Nom, ' ', C.Prenom) AS ClientNomPrenom,  
	CONCAT(C.Prenom, ' ', C.Nom) AS ClientPrenomNom,  
	MD.CodeModule AS Module, 
	TT.`NomTypeFR`, 
	TT.`NomTypeEN`, 
	TST.`NomSousTypeFR`, 
	TST.`NomSousTypeEN`"";  
  
SET pRequete = ""FROM Taches  
	JOIN  MinMax  
	  ON MinMax.Premier = Taches.PkTache  
	JOIN Taches AS EndTache  
	  ON EndTache.PkTache = MinMax.Dernier  
	JOIN Employers AS Creator  
	  ON Taches.FKEmployerDeQui = Creator.PKEmployer  
	JOIN Employers AS Closer  
	  ON EndTache.FKEmployerDeQui = Closer.PKEmployer  
	LEFT JOIN Polices AS P  
	  ON EndTache.FKPolice = P.PoliceNum   
	  AND EndTache.FKFicheClient = P.FKFicheClient  
	LEFT JOIN PoliceVie AS PV  
	  ON PV.`FKFicheClient` = EndTache.`FKFicheClient`  
	  AND PV.`PoliceNum` = REPLACE(EndTache.`FKPolice`,'V','')  
	LEFT JOIN Succursales AS S  
	  ON P.FKSuccursales = S.ID  
	LEFT JOIN FicheClient AS FC  
	  ON FC.PKFicheClient = EndTache.FKFicheClient  
	LEFT JOIN Modules AS MD  
	  ON FC.FKModule = MD.PKModule  
	LEFT JOIN Clients AS C  
	  ON C.PKClient = FC.FKClient 
	LEFT JOIN TachesType AS TT 
	  ON EndTache.`FkType` = TT.`PkType` 
	LEFT JOIN `TachesSousType` AS TST 
	  ON EndTache.`FkSousType` = TST.`PkSousType`"";  
  
  IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
  ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
  END IF;  
            
  PREPARE stmt FROM @pRequete;  
  
  EXECUTE stmt;  
END"

        String_Routine = "SP_V_TacheStatistique"
        AddToDictio(String_Routine, mRoutine)


        ' Adds six CommProp columns in one ALTER. The AFTER clauses chain each new column behind
        ' the previous one, starting from CouvertureDesc, which has no AFTER clause. RSLimit is
        ' DECIMAL(12) with no decimals, matching the whole-number CommRSLimit codes seeded below.
        ' RSActiviter is VARCHAR(5), which holds the single-letter CommRSActiviter codes.
        G_DBConnection.AddColumnToTable("CommProp", "CouvertureDesc", "ALTER TABLE `CommProp`    
	ADD COLUMN `CouvertureDesc` TEXT NULL, 
	ADD COLUMN `RSCouvertureDesc` TEXT NULL AFTER `CouvertureDesc`, 
	ADD COLUMN `RSRevenu` DECIMAL(12,2) NULL AFTER `RSCouvertureDesc`, 
	ADD COLUMN `RSLimit` DECIMAL(12) NULL AFTER `RSRevenu`, 
	ADD COLUMN `RSPrime` DECIMAL(12,2) NULL AFTER `RSLimit`, 
	ADD COLUMN `RSActiviter` VARCHAR(5) NULL AFTER `RSPrime`;", True, "DATABASE()")

        ' Seeds the CommRSActiviter list only when the group has no rows at all. A group holding
        ' even one row is left untouched, so a partly filled list is not completed here.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='CommRSActiviter';", 0) = 0 Then
            ' One call sends ten INSERT statements: an empty code with blank descriptions, then
            ' codes a to i, each with French and English text.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','','','',NULL,NULL,NULL,'',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','a','Entrepreneur général en construction et rénovation','General contractor in construction and renovation',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','b','Entrepreneur général en rénovation','General contractor in renovation',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','c','Entrepreneur général en construction neuve','General contractor in construction',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','d','Entrepreneur général incluant moins de 15% de travaux de toiture','General contractor including less than 15% of roofing',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','e','Entrepreneur général incluant plus de 15% de travaux de toiture','General contractor including more than 15% of roofing',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','f','Entrepreneur général incluant moins de 15% de travaux spécialisés','General contractor including less than 15% of specialized activities',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','g','Entrepreneur général incluant plus de 15% de travaux spécialisés','General contractor including more than 15% of specialized activities',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','h','Entrepreneur couvreur (Excluant les travaux à chaud)','Roofing contractor (Excluding hot work)',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSActiviter','i','Entrepreneur couvreur','Roofing contractor',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00');")
        End If

        ' Uses the same guard for CommRSLimit. The codes are limit amounts written as digits
        ' (2000000, 3000000, 5000000), their descriptions show the amounts with space-grouped
        ' thousands, and an empty code row comes first.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='CommRSLimit';", 0) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSLimit','','','',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSLimit','2000000','2 000 000','2 000 000',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSLimit','3000000','3 000 000','3 000 000',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('CommRSLimit','5000000','5 000 000','5 000 000',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00');")
        End If


        String_Routine = "Orphen"
        ' Stored as the Orphen report's UI entry, as comma-separated names with no spaces.
        mSQL = "Date,DateEch,Producteur,Assureur,Module,Succursale"
        UpdateTable(String_Routine, mSQL, UpdateRapportCol.UI)

        String_Routine = "Orphen"
        ' The Orphen report's ChampFKCIeName entry is an alias-qualified column, so it presumes
        ' Polices is aliased P in that report's query.
        mSQL = "P.FKCie"
        UpdateTable(String_Routine, mSQL, UpdateRapportCol.ChampFKCIeName)


        G_DBConnection.AddPrimaryIntegerKey("WebZoneClientQuestion", "PKQuestion")
        G_DBConnection.AddPrimaryIntegerKey("WebZoneClientQuestionnaire", "PKQuestionnaire")


        String_Routine = "Police"
        ' Cli_Nom and Cli_NomInvert give first-last and last-first name order, and TRIM removes
        ' the edge space when one name part is empty. Tel joins the cell, work and home numbers
        ' with spaces; since CONCAT returns NULL on any NULL argument, one NULL number makes Tel
        ' NULL. The eMc and eMa aliases match the two eMail joins in SP_V_DetailsPolicesRapport's
        ' FROM, which turn the client's and the insured's Courriel keys into addresses.
        mSQL = "P.FKFicheClient,  
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,  
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,  
CI.NomCourtFR  AS CI_NomCourtFR,  
CI.NomCourtEN  AS CI_NomCourtEN,  
M.CodeFR  AS M_CodeFR,  
M.CodeEN  AS M_CodeEN,  
P.PoliceNum,  
P.NoPolice,  
P.DateEffective,  
CL.DescCourtFR  AS CL_DescCourtFR,  
CL.DescCourtEN  AS CL_DescCourtEN,  
P.PrimeAnnuel,  
P.PrimeTotal AS Prime,  
Solde AS Solde,  
CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel,  
E.CodeUtil,  
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,  
MD.CodeModule AS Module, 
eMc.`eMail`		AS `eMc_Courriel`, 
eMa.`eMail`		AS `eMa_Courriel`"
        UpdateTable(String_Routine, mSQL, UpdateRapportCol.SelectColumns)

        '------------------------------------
        '15 janvier 2017
        '-------------------------------------


        mRoutine = New mEvroren.Routine With {.ChangeTab = False}
        mRoutine.RoutineType = e_RoutineType.StoredProc
        ' Same four positional parameters and raw splicing as SP_V_TacheStatistique.
        mRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Each default column is prefixed with its table alias (P_, C_, A_ and so on), which keeps
        ' C and A apart even though both come from Clients. As an example, PrimeTotal 1000 and
        ' Honoraire 50 give P_PrimeTotHonoraire 1050, and adding Taxe 90 gives 1140. P_Taxable is
        ' PrimeTotal minus NonTaxable, and a NULL operand makes the result NULL. CPM finds each
        ' policy's highest CommProp DLSequence, and CP joins only that row. No default column
        ' reads CP or F, so they serve caller-supplied pChamps and pWhere.
        mRoutine.RoutineDefinition = "BEGIN  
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
			  ON F.PKFinancier = P.FKFinancier "";  
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
          END IF;  
            
          PREPARE stmt FROM @pRequete;  
	  EXECUTE stmt;  
END"
        String_Routine = "SP_V_DetailsPolicesRapport"

        AddToDictio(String_Routine, mRoutine)

        '----------------------------------------------------------------------------------
        '27 janvier 2017
        '----------------------------------------------------------------------------------
        G_DBConnection.CreateTableWhitSql("SimplePinDemande", "CREATE TABLE `SimplePinDemande` (   
  `PKSimplePinDemande` INT(11) NOT NULL AUTO_INCREMENT, 
  `Demande` TEXT, 
  `UrlToUse` VARCHAR(500), 
  `Retour` TEXT, 
  PRIMARY KEY (`PKSimplePinDemande`) 
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        '----------------------------------------------------------------------------------
        '22 janvier 2017
        '----------------------------------------------------------------------------------
        mRoutine = New mEvroren.Routine With {.ChangeTab = False}
        ' In SP_V_Resultat, Honor sums Honoraire per GroupForResultat only for codes whose
        ' GroupFacture is nonzero. Its text ends at "WHERE LCSC.GroupFacture", which either stands
        ' alone as the condition or is followed by AND (pWhere). The final filter keeps groups 4
        ' and 5 unconditionally, keeps other groups when T.Prime is nonzero or NULL, and orders by
        ' CustomOrder.
        mRoutine.RoutineType = e_RoutineType.StoredProc
        ' pWhere is inserted twice, once into each Operation subquery. It must therefore be a bare
        ' condition with no WHERE keyword, written against the O and LCSC aliases that both
        ' subqueries define. A blank pWhere skips both insertions.
        mRoutine.RoutineVariables = "(pWhere TEXT)"
        ' T totals Operation per NumOperation and FKPolice for codes whose GroupForResultat is
        ' above 0. A zero premium sum becomes NULL, so HAVING keeps such a row only when its
        ' commission is nonzero. A reversed operation moves to group 5 when its distinct
        ' RenversementNumOper count within the same month and year is even: two move it, one keeps
        ' its own group. Every 'result' RapportsGroupe row is left-joined to T, so an empty group
        ' shows zeros. ComPour is Com/Prime*100, so 150/1000 gives 15.0000, and DECIMAL(6,4) holds
        ' at most 99.9999.
        mRoutine.RoutineDefinition = "BEGIN       
   DECLARE RequeteAvWhere TEXT;  
   DECLARE RequeteApWhere TEXT;  
	DECLARE RequeteLJSelect TEXT; 
	DECLARE RequeteLJWhere TEXT; 
	DECLARE RequeteAnWhere TEXT; 
 
	SET RequeteAvWhere = ""  
	SELECT `DescFR`,`DescEN`,  
	IF(SUM(T.Prime)IS NULL,0,COUNT(*)) 	AS trns,  
	IF(SUM(T.Prime)IS NULL,0,AVG(T.Prime)) 	AS MoyPrime,  
	IF(SUM(T.Prime)IS NULL,0,SUM(T.Prime)) 	AS Prime,  
	IF(SUM(T.Prime)IS NULL,0,AVG(T.Com)) 	AS MoyCom,  
	IF(SUM(T.Prime)IS NULL,0,SUM(T.Com)) 	AS Com,  
	IF(SUM(T.Prime)IS NULL,0,CAST((SUM(T.Com)/Sum(T.Prime))*100 as decimal(6,4))) 		AS ComPour,  
	Honor.montantHon AS Hon  
	FROM	   
	`RapportsGroupe` RG LEFT JOIN (SELECT   
	IF(SUM(`MontantBrut`)=0,NULL,SUM(`MontantBrut`)) AS Prime,  
	IF(SUM(`MontantBrut` + `MontantTaxe`)=0,NULL,SUM(`MontantBrut` + `MontantTaxe`)) AS PrimeTaxe,  
	SUM(`MontantComiComp`) AS Com,  
	IF(MAX(`RenversementNumOper`) <> 0,IF((SELECT COUNT(DISTINCT(O2.RenversementNumOper)) FROM Operation O2 WHERE O2.NumOperation = O.NumOperation AND MONTH(O2.DatePeriode)=MONTH(O.`DatePeriode`) AND YEAR(O2.DatePeriode)=YEAR(O.`DatePeriode`))%2=0,5,GroupForResultat),GroupForResultat)  AS Groupe  
	FROM `Operation` O JOIN `LstCodeSousCodes` LCSC ON O.`FKCodeSousCode` = LCSC.`PKCodeSousCode` WHERE GroupForResultat > 0 "";   
 
	SET RequeteApWhere = "" GROUP BY `NumOperation`,`FKPolice` HAVING Prime <> 0 OR Com <> 0) AS T  ON T.Groupe = RG.`PK` ""; 
 
	SET RequeteLJSelect = "" LEFT JOIN (SELECT SUM(O.Honoraire) AS montantHon, LCSC.GroupForResultat 
							FROM Operation AS O 
							JOIN LstCodeSousCodes AS LCSC 
							  ON LCSC.PKCodeSOusCode = O.FKCodeSousCode 
							WHERE LCSC.GroupFacture ""; 
	 
	SET RequeteLJWhere = ""GROUP BY GroupForResultat) AS Honor 
						    ON RG.PK = Honor.GroupForResultat""; 
 	 
	SET RequeteAnWhere = "" WHERE RG.`Groupe`='result' AND ( RG.`PK` = 4 OR RG.`PK` = 5 OR ( RG.`PK` <> 4 AND (T.Prime <> 0 OR T.Prime IS NULL))) GROUP BY RG.`PK` ORDER BY RG.`CustomOrder`;"";  
	  IF TRIM(pWhere) = """" THEN SET @pRequete = CONCAT(RequeteAvWhere,"" "",RequeteApWhere,"" "",RequeteLJSelect, "" "" , RequeteLJWhere, "" "", RequeteAnWhere);  
          ELSE SET @pRequete = CONCAT(RequeteAvWhere,"" AND ("",pWhere,"") "",RequeteApWhere,"" "",RequeteLJSelect, "" AND ("",pWhere,"") "" , RequeteLJWhere, "" "", RequeteAnWhere); 
          END IF;  
            
          PREPARE stmt FROM @pRequete;  
	  EXECUTE stmt;  
END"

        String_Routine = "SP_V_Resultat"
        AddToDictio(String_Routine, mRoutine)

        ' Switches FilesSansPapier rows from FKFicheClient to FKPolice assignment when they
        ' already carry a nonzero policy key. Rows with FKPolice 0 keep their assignment. Once
        ' this runs the WHERE matches nothing, so repeating it changes no rows.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE FilesSansPapier SET Assigned='FKPolice' WHERE FKPolice <> 0 AND Assigned = 'FKFicheClient';")


    End Sub

End Module
