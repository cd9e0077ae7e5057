' Applies a fixed sequence of MySQL schema and report-definition changes through the shared
' connection mEvroren.G_DBConnection. The first routine rewrites report query pieces through
' UpdateRapportTable.UpdateTable and creates or seeds tables. It also adds columns and indexes and
' builds two stored procedures as Routine objects handed to AddToDictio. The order matters where
' later statements alter tables that earlier statements create, as with ConciliationCieAsso. The
' second routine runs two further sub-steps and only then writes the value 51 to
' Licences.SubUpdate.
Imports Evroren
Imports Evroren.cEmetteur
Imports Evroren.cGroupement
Partial Public Module Changement_1_16
#Region "CHANGEMENTS - ZENMELIA"

    Private Sub ChangementZenmelia_1_16_25()

        ' MyRoutine, TableName and Query are reused across steps, so each one is fully reassigned
        ' before every call that reads it.
        Dim MyRoutine As mEvroren.Routine
        Dim InsertDictionnaire As Dictionary(Of String, String)
        Dim TableName As String
        Dim Query As String

        TableName = "BorderoEmtGCR"
        ' The FROM text for BorderoEmtGCR, given without the FROM keyword. CPM finds the highest
        ' DLSequence per client and policy, so CP and CC join only rows at that sequence. CC is
        ' matched on CommProp's maximum, not on its own. The final inner JOIN on FIND_IN_SET keeps
        ' a policy only when its FKGenre appears in an EmetteurGroupe's comma list. A genre listed
        ' in two groups yields two rows.
        Query = "Operation AS O
JOIN CieDetails AS CD
  ON CD.PKCieDetail = O.FKCie
JOIN Emetteur AS E
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies
JOIN LstCodeSousCodes AS LCSC
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`
JOIN Polices AS P
  ON P.`FKFicheClient` = O.`FKClient`
  AND P.`PoliceNum` = O.`FkPolice`
JOIN Clients AS C
  ON C.`PKClient` = P.`FKAssure`
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM
  ON CPM.FKFicheClient = P.`FKFicheClient`
  AND CPM.NoPolice = P.`PoliceNum`
LEFT JOIN CommProp AS CP
  ON CP.`FKFicheClient` = P.`FKFicheClient`
  AND CP.`NoPolice` = P.`PoliceNum`
  AND CP.`DlSequence` = CPM.MaxSequence
LEfT JOIN CommChantier AS CC
  ON CC.`FKFicheClient` = P.`FKFicheClient`
  AND CC.`NoPolice` = P.`PoliceNum`
  AND CC.`DlSequence` = CPM.MaxSequence
LEFT JOIN `CommChantierChoix` AS CA
  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`
LEFT JOIN `CommChantierChoix` AS CT
  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`
LEFT JOIN `CommChantierChoix` AS CM
  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`
LEFT JOIN Employers AS EP
  ON EP.`PKEmployer` = P.`FKEmployer`
LEFT JOIN Classes AS CL
  ON CL.`PKClasse` = P.`FKClasse`
LEFT JOIN AssoCodeSousCodeCommercial AS ACSCC
  ON ACSCC.CodeName = LCSC.Code
JOIN `EmetteurGroupe` AS EG ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)"

        UpdateRapportTable.UpdateTable(TableName, Query, UpdateRapportCol.Tables)

        TableName = "BorderoEmtGCR"
        ' Column list without SELECT. AdressChantier trims each worksite part, joins the parts
        ' with single spaces, then collapses a double space. Rue '12 A', empty App and Ville 'B'
        ' give '12 A  B' and then '12 A B'. Prime removes the Flex percentage: Prime 1100 with
        ' Flex 10 gives 1100/1.10 = 1000. Frais is FDMontant plus Honoraire, and PrimeNette is
        ' MontantBrut minus MontantComiComp.
        Query = "C.`Rue`,
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')), ' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, 
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, 
TRIM(IFNULL(CC.App,'')) AS AppChantier, 
TRIM(IFNULL(CC.Ville,'')) AS VilleChantier,
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier, 
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier, 
IFNULL(CA.`Display_EN`,'') AS AffectationEN, 
IFNULL(CA.`Display_FR`,'') AS AffectationFR, 
IFNULL(CT.`Display_EN`,'') AS TypeChantierEN, 
IFNULL(CT.`Display_FR`,'') AS TypeChantierFR, 
CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN, 
CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR, 
P.`NoPolice`,  
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom, 
C.`Ville`, 
C.`Province`, 
C.`CodePostal`, 
CP.`LimParSin`, 
CP.`LimParYear`, 
CP.`Franchise`, 
CP.`NbRepresentant`, 
CAST(P.`DateEffective` AS DATE) AS `DateEffective`, 
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, 
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, 
CP.`Flex`, 
CP.`PrimeAnnuel`, 
CP.TypeGCR, 
CP.CoteGCR,
CP.MontantCautionGCR, 
P.PrimeAnnuel AS AnnuelPolice, 
SUM(O.`MontantBrut`) AS MontantBrut, 
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, 
SUM(O.`MontantTaxe`) AS MontantTaxe, 
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, 
SUM(O.`MontantComiComp`) AS MontantComiComp, 
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,
GROUP_CONCAT(DISTINCT ACSCC.DescFR) AS CodeCommFR,
GROUP_CONCAT(DISTINCT ACSCC.DescEN) AS CodeCommEN"

        UpdateRapportTable.UpdateTable(TableName, Query, UpdateRapportCol.SelectColumns)


        ' Seeds four one-letter codes that the BorderoEmtGCR query joins on through
        ' ACSCC.CodeName. Their descriptions are then merged with GROUP_CONCAT(DISTINCT).
        mEvroren.G_DBConnection.CreateTableWhitSql("AssoCodeSousCodeCommercial", "CREATE TABLE `AssoCodeSousCodeCommercial` (
  `PKAssoCodeSousCodeCommercial` int(11) NOT NULL AUTO_INCREMENT,
  `CodeName` varchar(7) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DescFR` varchar(7) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DescEN` varchar(7) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKAssoCodeSousCodeCommercial`),
  KEY `CodeName` (`CodeName`)
) ENGINE=InnoDB AUTO_INCREMENT=1 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;
insert into `AssoCodeSousCodeCommercial` (`CodeName`, `DescFR`, `DescEN`) values('N','NEW','NEW');
insert into `AssoCodeSousCodeCommercial` (`CodeName`, `DescFR`, `DescEN`) values('X','CXL','CXL');
insert into `AssoCodeSousCodeCommercial` (`CodeName`, `DescFR`, `DescEN`) values('A','END','END');
insert into `AssoCodeSousCodeCommercial` (`CodeName`, `DescFR`, `DescEN`) values('R','REN','REN');", "0", "DATABASE()")

        ' One ALTER adds two columns, EmployerAdditionnel and then AssuAdditionnel placed after
        ' it, although only the first name is passed as the column argument.
        mEvroren.G_DBConnection.AddColumnToTable("CommProp", "EmployerAdditionnel", "ALTER TABLE `CommProp`
  ADD COLUMN `EmployerAdditionnel` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NoteInfoSup`,
  ADD COLUMN `AssuAdditionnel` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `EmployerAdditionnel`;", True, "DATABASE()")


        mEvroren.G_DBConnection.AddIndexToTable("AskedRapportLog", "FKEmployer", "FKEmployer")
        mEvroren.G_DBConnection.AddIndexToTable("AskedRapportLog", "DateAsked", "DateAsked")

        ' The parameter names do not match their use. pOrder is compared with FKGLGestion. Result
        ' accounts (Code >= 4000 or HisDividende) dated before pWhere go into one retained-earnings
        ' amount. pGroup is the exclusive upper bound on DatePeriode. Source rows add and
        ' destination rows subtract. A NULL DatePeriode counts as 1900-01-01, so it falls before
        ' any bound. Both temporary tables are truncated after creation because IF NOT EXISTS
        ' keeps them, with their rows, across calls in the same session. BenificeNonRep always
        ' holds one row, so the JOIN without ON adds its value to every account. A negative
        ' balance shows as a positive Debit: -250 gives Debit 250 and Credit 0. An account with no
        ' operations shows 0 in both columns. When pChamps is blank the default columns are used;
        ' otherwise pChamps is put into the SQL text as written. The FKGLGestion value is bound
        ' through the ? placeholder, and 18446744073709551615 is the unsigned 64-bit maximum, a
        ' limit that returns every row.
        MyRoutine = New mEvroren.Routine
        ' The parameter list in RoutineVariables must keep the names pWhere, pOrder, pChamps and
        ' pGroup because the body refers to them directly.
        MyRoutine.ChangeTab = False
        MyRoutine.RoutineType = e_RoutineType.StoredProc
        MyRoutine.RoutineVariables = "(pWhere DATE,pOrder TEXT,pChamps TEXT,pGroup DATE)"
        ' With the default columns, an account flagged BenificeNonRep shows the computed
        ' retained-earnings amount instead of its own GLOperBalVerif balance. For a result
        ' account, GLOperBalVerif keeps only operations whose period is on or after pWhere and
        ' before pGroup. Other accounts take everything before pGroup.
        MyRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	
	CREATE TEMPORARY TABLE IF NOT EXISTS BenificeNonRep(
					`BenificeNonRep` DECIMAL(13,2));
	
	TRUNCATE BenificeNonRep;
	
	INSERT INTO BenificeNonRep(SELECT IFNULL(SUM(IFNULL(GO.Amount,0)),0) AS BenificeNonRep
				FROM GLCode AS GC 
				JOIN  (
				SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount  AS Amount, DateOperation, DateEffective, DatePeriode
				FROM GLOperation
				WHERE IFNULL(FKCodeSource,0) <> 0
				AND  DatePeriode < pWhere
				UNION ALL
				SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, (Amount * -1), DateOperation, DateEffective, DatePeriode
				FROM GLOperation
				WHERE IFNULL(FKCodeDestination,0) <> 0
				AND  DatePeriode < pWhere
				)AS GO
				  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`
				WHERE GC.`Active` AND GC.`FKTypeCode` = 2
				AND GC.`FKGLGestion` = pOrder
				AND (GC.`Code` >= 4000 OR GC.HisDividende));
				
	UPDATE BenificeNonRep AS BNR
	JOIN (SELECT SUM(IFNULL(GO.Amount,0) * IF(GO.FKCodeSource = 0, -1, 1)) AS Amount
		FROM GLOperation AS GO
		LEFT JOIN GLCode AS GC
		  ON GC.PKGLCode = IF(GO.FKCodeSource = 0, GO.FKCodeDestination, GO.FKCodeSource)
		WHERE GC.BenificeNonRep
		  AND IFNULL(DatePeriode,'1900-01-01') < pGroup
		  AND GC.`FKGLGestion` = pOrder)AS G
	SET BNR.BenificeNonRep = BNR.BenificeNonRep + IFNULL(G.Amount,0);
	
	CREATE TEMPORARY TABLE IF NOT EXISTS `GLOperBalVerif`(  
				  `FKGLCode` INT(11) NOT NULL,
				  `Amount` DECIMAL(13,2),
				  PRIMARY KEY (`FKGLCode`)
				) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	
	TRUNCATE GLOperBalVerif;
	
	INSERT INTO GLOperBalVerif (SELECT IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS FKGLCode,
	SUM(Amount * IF(FKCodeSource = 0,-1,1)) AS Amount
	FROM GLOperation AS GO
	JOIN GLCode AS GC
	  ON GC.PKGLCode = IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource)
	WHERE IFNULL(DatePeriode,'1900-01-01') < pGroup
	  AND IF(GC.Code >= 4000 OR GC.HisDividende,IFNULL(DatePeriode,'1900-01-01') >= pWhere,TRUE)
	  AND GC.FKGLGestion = pOrder
	GROUP BY GC.PKGLCode);
				
	SET pChampsDefault = ""GC.PKGLCode,
	GC.Code, 
	GC.Name,
	IF(IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount) < 0,IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount) * -1,0) AS Debit,
	IF(IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount) >= 0,IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount),0) AS Credit"";
 
	SET pRequete = ""FROM GLCode AS GC
			LEFT JOIN GLOperBalVerif AS GO
			  ON GO.FKGLCode = GC.PKGLCode
			JOIN BenificeNonRep AS NR
			WHERE GC.FKTypeCode = 2
			  AND GC.FKGLGestion = ?"";
	SET @pGestion = pOrder;
	IF TRIM(pChamps) = """" THEN 
		SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" ORDER BY GC.`Code` LIMIT 18446744073709551615"");
	ELSE 
		SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" ORDER BY GC.`Code` LIMIT 18446744073709551615"");
	END IF;
	
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt USING @pGestion;    
END"
        AddToDictio("SP_V_BalanceVerif", MyRoutine)

        TableName = "DetailsEmp"
        ' Full footer query with placeholders: {0} is the WHERE condition and {1} to {11} are GL
        ' code values. Amounts on {4}, {6} and {8} are negated, and a NoReference starting 'REV-'
        ' flips the sign again. For example, 50 on {4} with 'REV-7' gives -50 and then 50.
        ' MontantRetenu is {1} minus {2}: 1000 and 700 give 300. DateEffective is one day past the
        ' latest date.
        Query = "SELECT 
GO.FKPourEntity,
ADDDATE(MAX(GO.DateEffective),1) AS DateEffective,
'Total' AS DisplayDateFR,
'Total' AS DisplayDateEN,
'' AS NoCheque,
SUM(IF(GO.CodeGL = {1} OR GO.CodeGL = {11}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
1 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
JOIN GLCode AS GC
  ON GC.PKGLCode = GO.CodeGL
WHERE {0}"
        UpdateRapportTable.UpdateTable(TableName, Query, UpdateRapportCol.FooterSum)

        MyRoutine = New mEvroren.Routine
        MyRoutine.ChangeTab = False
        MyRoutine.RoutineType = e_RoutineType.StoredProc
        MyRoutine.RoutineVariables = "(pWhere TEXT)"
        ' pWhere is inserted twice, after "GroupForResultat > 0" and after "LCSC.GroupFacture".
        ' Both subqueries alias Operation as O and LstCodeSousCodes as LCSC, so the filter must
        ' use only those. An operation with reversals whose distinct RenversementNumOper count is
        ' even is moved to group 5. A Prime summing to 0 becomes NULL, so HAVING keeps it only
        ' when Com is nonzero. ComPour is Com/Prime*100: 150 over 1000 gives 15.0000. Groups 4 and
        ' 5 always appear, and the other groups appear when their premium is nonzero or absent.
        ' Rows are ordered by CustomOrder.
        MyRoutine.RoutineDefinition = "BEGIN      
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
	IF(MAX(`RenversementNumOper`) <> 0,IF((SELECT COUNT(DISTINCT(O2.RenversementNumOper)) FROM Operation O2 WHERE O2.NumOperation = O.NumOperation)%2=0,5,GroupForResultat),GroupForResultat)  AS Groupe 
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
        AddToDictio("SP_V_Resultat", MyRoutine)


        ' The new SMS flag defaults to 0, so existing reports are unflagged.
        mEvroren.G_DBConnection.AddColumnToTable("Rapports", "SMS", "ALTER TABLE `Rapports` ADD COLUMN `SMS` TINYINT (1) DEFAULT 0 NULL COMMENT 'Savoir si c\'est un rapport relier a l\'utilisation de SMS' AFTER `Comptabilite`", True, "DATABASE()")

        TableName = "HonParPol"
        ' TF.Result splits each amount between MontantCie and MontantCab, so the two always add up
        ' to Montant for the same group.
        Query = "PKFicheClient,
PoliceNum,
NoPolice,
PkOperation,
PKClient,
P.FKFicheClient,
CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName,
OperationSplited.NumOperation,
OperationSplited.DatePeriode,
OperationSplited.DateEff,
OperationSplited.DateOp,
SUM(OperationSplited.Montant) AS Montant,
SUM(IF(TF.Result,OperationSplited.Montant,0)) AS MontantCie,
SUM(IF(TF.Result,0,OperationSplited.Montant)) AS MontantCab,
DescFR,
DescEN,
Type"
        UpdateRapportTable.UpdateTable(TableName, Query, UpdateRapportCol.SelectColumns)

        TableName = "HonParPol"
        ' The footer repeats the same sums but blanks every identifying column and labels DescFR
        ' and DescEN as 'Total'. It must list the same aliases as the select columns above.
        Query = "'' AS PKFicheClient, 
'' AS PoliceNum, 
'' AS NoPolice, 
'' AS PkOperation,
'' AS PKClient, 
'' AS FKFicheClient, 
'' AS NumOperation, 
'' AS  ClientName, 
'' AS DatePeriode, 
'' AS DateEff, 
'' AS DateOp, 
SUM(OperationSplited.Montant) AS Montant, 
SUM(IF(TF.Result,OperationSplited.Montant,0)) AS MontantCie,
SUM(IF(TF.Result,0,OperationSplited.Montant)) AS MontantCab,
'Total' AS DescFR, 
'Total' AS DescEN, 
'' AS Type"
        UpdateRapportTable.UpdateTable(TableName, Query, UpdateRapportCol.FooterSum)

        TableName = "HonParPol"
        ' The same thirteen column names serve both as default visible columns and, in the next
        ' call, as columns available for totals.
        Query = "PKFicheClient,ClientName,DatePeriode,NumOperation,PkOperation,PoliceNum,NoPolice,DateEff,Montant,MontantCie,MontantCab,DescFR,DescEN"
        UpdateRapportTable.UpdateTable(TableName, Query, UpdateRapportCol.ChampsVisibleDefault)

        TableName = "HonParPol"
        Query = "PKFicheClient,ClientName,DatePeriode,NumOperation,PkOperation,PoliceNum,NoPolice,DateEff,Montant,MontantCie,MontantCab,DescFR,DescEN"
        UpdateRapportTable.UpdateTable(TableName, Query, UpdateRapportCol.ChampsTotalDispo)

        mEvroren.G_DBConnection.CreateTableWhitSql("ConciliationCieAsso", "CREATE TABLE `ConciliationCieAsso` (
  `PKConciliationCieAsso` INT(11) NOT NULL AUTO_INCREMENT,
  `FKConciliationTableLog` INT(11) DEFAULT NULL,
  `FKRegroupementDeCies` INT(11) DEFAULT NULL,
  PRIMARY KEY (`PKConciliationCieAsso`)
) ENGINE=INNODB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

        mEvroren.G_DBConnection.AddColumnToTable("ConciliationTable", "NotFound", "ALTER TABLE `ConciliationTable` ADD COLUMN `NotFound` TINYINT (1) DEFAULT 0 NULL AFTER `ConcilationDate`;", True, "DATABASE()")
        ' CHANGE renames Assureur and sets its type to INT. The column name passed is the one
        ' after the rename.
        mEvroren.G_DBConnection.AddColumnToTable("ConciliationTableLog", "FKConcilAssureur", "ALTER TABLE `ConciliationTableLog` CHANGE `Assureur` `FKConcilAssureur` INT (11) NULL;", True, "DATABASE()")

        mEvroren.G_DBConnection.CreateTableWhitSql("ConciliationAssureur", "CREATE TABLE `ConciliationAssureur` (
  `PKConciliationAssureur` int(11) NOT NULL AUTO_INCREMENT,
  `NomAssu` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKConciliationAssureur`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;
INSERT INTO ConciliationAssureur(NomAssu) VALUES('L\'Unique');
INSERT INTO ConciliationAssureur(NomAssu) VALUES('Intact');", "0", "DATABASE()")

        mEvroren.G_DBConnection.AddColumnToTable("ConciliationCieAsso", "NomCieSuc", "ALTER TABLE `ConciliationCieAsso` ADD COLUMN `NomCieSuc` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FKRegroupementDeCies`;", True, "DATABASE()")
        mEvroren.G_DBConnection.AddColumnToTable("ConciliationCieAsso", "FKConciliationAssureur", "ALTER TABLE `ConciliationCieAsso` CHANGE `FKConciliationTableLog` `FKConciliationAssureur` INT (11) NULL;", True, "DATABASE()")
        ' Actif defaults to 1, so both seeded insurers start active.
        mEvroren.G_DBConnection.AddColumnToTable("ConciliationAssureur", "Actif", "ALTER TABLE `ConciliationAssureur` ADD COLUMN `Actif` TINYINT (1) DEFAULT 1 NULL AFTER `NomAssu`", True, "DATABASE()")

        ' The row with key 7 is inserted only when a count shows it absent, so running this step
        ' again does not duplicate it.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM ClientCommunicationList WHERE PKClientCommunicationList = 7") = 0 Then
            InsertDictionnaire = New Dictionary(Of String, String)
            InsertDictionnaire.Add("PKClientCommunicationList", "7")
            InsertDictionnaire.Add("DescFR", "Texto")
            InsertDictionnaire.Add("DescEN", "SMS")
            InsertDictionnaire.Add("DescCommFR", "Texto")
            InsertDictionnaire.Add("DescCommEN", "SMS")
            mEvroren.G_DBConnection.Insert("ClientCommunicationList", InsertDictionnaire)
        End If

        ' UpdateDate defaults to CURRENT_TIMESTAMP, so an insert needs only FKEmployer.
        mEvroren.G_DBConnection.CreateTableWhitSql("ScheduledTaskLog", "CREATE TABLE `ScheduledTaskLog` (
  `PKScheduledTaskLog` int(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` int(11) DEFAULT NULL,
  `UpdateDate` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKScheduledTaskLog`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

        ' Seeds a 'None' row and a column-based filter on HasAddiEmploye. It then adds one row per
        ' active Financiers entry, and the LEFT JOIN with IS NULL skips any financier already
        ' present.
        mEvroren.G_DBConnection.CreateTableWhitSql("EmetteurFiltreDocument", "CREATE TABLE `EmetteurFiltreDocument` (
  `PKEmetteurFiltreDocument` int(11) NOT NULL AUTO_INCREMENT,
  `NomFiltreFR` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NomFiltreEN` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL,
  `IsOnFinancement` tinyint(1) DEFAULT '0',
  `FKFinancier` int(11) DEFAULT NULL,
  `FiltreOnColumn` tinyint(1) DEFAULT '0',
  `ColumnName` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKEmetteurFiltreDocument`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;

INSERT INTO EmetteurFiltreDocument(NomFiltreFR, NomFiltreEN)
VALUES('Aucun','None');

INSERT INTO EmetteurFiltreDocument(NomFiltreFR, NomFiltreEN, FiltreOnColumn, ColumnName)
VALUES('Employé additionnel','Additional employee',1,'HasAddiEmploye');

INSERT INTO EmetteurFiltreDocument (FKFinancier, NomFiltreFR, NomFiltreEN, IsOnFinancement)
(SELECT F.PKFinancier, F.NomMoyenFR, F.NomMoyenEN, 1 AS IsOnFinancement
FROM Financiers AS F
LEFT JOIN EmetteurFiltreDocument AS EFD
  ON EFD.FKFinancier = F.PKFinancier
WHERE Actif
  AND EFD.PKEmetteurFiltreDocument IS NULL);", "0", "DATABASE()")

    End Sub

#End Region

    ''' <summary>
    ''' Both sub-steps run before Licences.SubUpdate is set to 51. An exception in either one ends
    ''' this routine before that update is written.
    ''' </summary>
    Private Sub Changement_1_16_50()
        ChangementZenmelia_1_16_50()

        ChangementIxmelix_1_16_50()
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 51;")
    End Sub

End Module
