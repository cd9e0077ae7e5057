' Applies one batch of database changes in a fixed order through G_DBConnection,
' UpdateRapportTable and AddToDictio. It widens a Cabinets column and registers two stored
' procedures built as Routine objects. It rewrites the SQL fragments of several stored report
' definitions and adds a new report that reads from the second procedure. It also creates
' conciliation, operation and report-log tables. Later steps rely on earlier ones: the
' FirstYearCancel column updates follow its insert, and the AskedRapportLog alter and truncate
' follow its creation.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Module Changement_1_15

    ''' <summary>
    ''' Runs every step in source order with no branching. The single pRoutine variable is
    ''' reassigned to a new Routine before the second procedure is described, so the two registered
    ''' definitions are separate objects.
    ''' </summary>
    Private Sub ChangementZenmelia_1_15_60()

        ' The ALTER keeps the column name and sets SMALLINT(2) with DEFAULT 0 and NULL allowed, so
        ' a Cabinets row inserted without a value gets 0.
        G_DBConnection.AlterColumnToTable("Cabinets", "EMailRequired", "SMALLINT(2)", "ALTER TABLE `Cabinets` CHANGE `EMailRequired` `EMailRequired` SMALLINT(2) DEFAULT 0 NULL;", False)


        ' Carries the first procedure's description to AddToDictio, then is replaced by a fresh
        ' instance for SP_V_FirstYearOnly.
        Dim pRoutine As Routine
        pRoutine = New Routine
        pRoutine.ChangeTab = False
        pRoutine.RoutineType = e_RoutineType.StoredProc
        ' The procedure splices these four TEXT values into SQL unchanged. pWhere, pGroup and
        ' pOrder must therefore each carry their own keyword (WHERE, GROUP BY, ORDER BY) or be
        ' empty strings. If any one is NULL, CONCAT yields NULL and the statement cannot be
        ' prepared.
        pRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        pRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT; 
	DECLARE pChampsDefault TEXT; 
	
	DROP TEMPORARY TABLE IF EXISTS  CommPropMax;  
	CREATE TEMPORARY TABLE CommPropMax (`FKFicheClient` INT(11),  
	`NoPolice` INT(11),  
	`MaxSequence` INT(11),  
	INDEX (`FKFicheClient`, `NoPolice`));  
	
	DROP TEMPORARY TABLE IF EXISTS InfoMontantEmetteur;
	CREATE TEMPORARY TABLE InfoMontantEmetteur(FKFicheClient INT(11),
	FKPolice INT(11),
	MontantBrut DECIMAL(12,2),
	MontantComiComp DECIMAL(12,2),
	MontantTaxe DECIMAL(12,2),
	FDMontant DECIMAL(12,2),
	Honoraire DECIMAL(12,2),
	INDEX(FKFicheClient, FKPolice));
		   
	INSERT INTO CommPropMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   
                      FROM `CommProp`
                      GROUP BY `FKFicheClient`,`NoPolice`);
                      
	DROP TEMPORARY TABLE IF EXISTS  HabiEmplacementMax;  
	CREATE TEMPORARY TABLE HabiEmplacementMax (`FKFicheClient` INT(11),  
	`NoPolice` INT(11),  
	`MaxSequence` INT(11),  
	INDEX (`FKFicheClient`, `NoPolice`));  
   
	INSERT INTO HabiEmplacementMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   
                      FROM `HabiEmplacements`
                      GROUP BY `FKFicheClient`,`NoPolice`);
	
	SET pChampsDefault = ""C.`Rue`,
				REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,
				TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,
				TRIM(IFNULL(CC.App,'')) AS AppChantier,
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
				MIN(O.DateEff) AS DateEffOper,
				LCSC.CodeBordereaux,
				LCSC.DescMoyenFR,
				LCSC.DescMoyenEN,
				CP.Recette,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` IN (SELECT CodesXML FROM `CommCouvOrdre` WHERE Categ LIKE 'Responsabilité%'), CCV.Description, NULL)) AS DescOp,
				CP.`LimParSin`,
				CP.`LimParYear`,
				CP.`Franchise`,
				CP.`NbRepresentant`,
				CAST(P.`DateEffective` AS DATE) AS `DateEffective`,
				CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,
				(ROUND(CP.`PrimeAvantFlex`/((100 + CP.Flex)/100),0)) AS Prime,
				CP.`Flex`,
				CP.`PrimeAnnuel`,
				P.PrimeAnnuel AS AnnuelPolice,
				(IME.`MontantBrut`) AS MontantBrut,
				(IME.`FDMontant` + IME.Honoraire) AS `Frais`,
				(IME.`MontantTaxe`) AS MontantTaxe,
				(IME.`MontantBrut` + IME.`MontantTaxe` + IME.`Honoraire` + IME.`FDMontant`) AS `Total`,
				(IME.`MontantComiComp`) AS MontantComiComp,
				(IME.`MontantBrut` - IME.`MontantComiComp`) AS `PrimeNette`,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Rue,NULL)) AS RueEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Ville,NULL)) AS VilleEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Province,NULL)) AS ProvEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.CPostal, NULL)) AS CPEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrAffectation, NULL)) AS DescAffectEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrRevetement, NULL)) AS DescRevEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.AnneeConst, NULL)) AS AnnConstEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.NbEtage, NULL)) AS NbEtageEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.MontantGlobal, NULL)) AS MntGlobalEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.RegleProportionnel, NULL)) AS ReglePropEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Rue,NULL)) AS RueEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Ville,NULL)) AS VilleEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Province,NULL)) AS ProvEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.CPostal, NULL)) AS CPEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrAffectation, NULL)) AS DescAffectEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrRevetement, NULL)) AS DescRevEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.AnneeConst, NULL)) AS AnnConstEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.NbEtage, NULL)) AS NbEtageEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.MontantGlobal, NULL)) AS MntGlobalEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.RegleProportionnel, NULL)) AS ReglePropEmp2,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`LimitGarantie`,NULL)) AS PropDmgLim,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2840-PersonalAdvertising',CCV.`LimitGarantie`,NULL)) AS PersLiability,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2841-MedicalPayments',CCV.`LimitGarantie`,NULL)) AS MedPaym,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`LimitGarantie`,NULL)) AS TTLLim,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`Franchise`,NULL)) TTLFranch,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Franchise`,NULL)) AS Deductible,
				5000000 AS LimABC,
				2000000 AS ProdOper,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2867-QPF6',CCV.`LimitGarantie`,NULL)) AS FPQ6,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Prime`,NULL)) AS CGLPrime,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Pourcent`,NULL)) AS PourEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`LimitGarantie`,NULL)) AS LimEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescEN`,NULL))  AS DescEquipEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescFR`,NULL)) AS DescEquipFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Franchise`,NULL)) AS FranchEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Prime`,NULL)) AS PrimeEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Pourcent`,NULL)) AS PourTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`LimitGarantie`,NULL)) AS LimTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescEN`,NULL)) AS DescToolEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescFR`,NULL)) AS DescToolFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Franchise`,NULL)) AS FranchTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Prime`,NULL)) AS PrimeTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Pourcent`,NULL)) AS PourContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`LimitGarantie`,NULL)) AS LimContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescEN`,NULL)) AS DescContentEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescFR`,NULL)) AS DescContentFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Franchise`,NULL)) AS FranchContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Prime`,NULL)) AS PrimeContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Pourcent`,NULL)) AS PourRental,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`LimitGarantie`,NULL)) AS LimRental,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescEN`,NULL)) AS DescRentalEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescFR`,NULL)) AS DescRentalFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Franchise`,NULL)) AS FranchRental,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Prime`,NULL)) AS PrimeRental"";

	SET pRequete = ""FROM Operation AS O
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
			LEFT JOIN CommPropMax AS CPM
			  ON CPM.FKFicheClient = P.`FKFicheClient`
			  AND CPM.NoPolice = P.`PoliceNum`
			LEFT JOIN HabiEmplacementMax AS HEM
			  ON HEM.FKFicheClient = P.`FKFicheClient`
			  AND HEM.NoPolice = P.`PoliceNum`
			LEFT JOIN CommProp AS CP
			  ON CP.`FKFicheClient` = P.`FKFicheClient`
			  AND CP.`NoPolice` = P.`PoliceNum`
			  AND CP.`DlSequence` = CPM.MaxSequence
			LEFT JOIN CommChantier AS CC
			  ON CC.`FKFicheClient` = P.`FKFicheClient`
			  AND CC.`NoPolice` = P.`PoliceNum`
			  AND CC.`DlSequence` = IFNULL(CPM.MaxSequence,0)
			LEFT JOIN HabiEmplacements AS HE
			  ON HE.FKFicheClient = P.FKFicheClient
			  AND HE.NoPolice = P.PoliceNum
			  AND HE.DlSequence = HEM.MaxSequence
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
			LEFT JOIN CommCouvertures AS CCV
			  ON CCV.`FKFicheClient` = P.`FKFicheClient`
			  AND CCV.`NoPolice` = P.`PoliceNum`
			  AND CCV.`DlSequence` = CPM.MaxSequence
			LEFT JOIN EvrorenPublic.CodeCSIOXML AS CSIO
			  ON CSIO.PKCodeCSIOXML = SUBSTRING(CCV.`Code`,1,INSTR(CCV.`Code`,'-') -1)
			JOIN InfoMontantEmetteur AS IME
			  ON IME.FKFicheClient = O.FKClient
			  AND IME.FKPolice = O.FkPolice
			JOIN `EmetteurGroupe` AS EG 
			  ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)"";
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
	END IF; 
   
	SET @QT = CONCAT(""INSERT INTO InfoMontantEmetteur
	(SELECT O.FKClient, O.FkPolice, SUM(O.MontantBrut), sum(O.MontantComiComp), sum(O.MontantTaxe), sum(O.FDMontant), sum(O.Honoraire)
	FROM Operation AS O
	JOIN CieDetails AS CD
	  ON CD.PKCieDetail = O.FKCie
	JOIN LstCodeSousCodes AS LCSC
	  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`
	JOIN Polices AS P
	  ON P.`FKFicheClient` = O.`FKClient`
	  AND P.`PoliceNum` = O.`FkPolice`
	JOIN `EmetteurGroupe` AS EG 
	  ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`) "",pWhere,"" "",pGroup, "");"");
	  
	PREPARE QT FROM @QT;
	EXECUTE QT;
	PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
	DEALLOCATE PREPARE QT;
	DEALLOCATE PREPARE stmt;
END"


        ' Registers the procedure under the name SP_V_BordereauCombineComm, the same kind of name
        ' a report's Tables field holds when the report reads from a procedure, as FirstYearCancel
        ' does below.
        AddToDictio("SP_V_BordereauCombineComm", pRoutine)

        ' Sets the first SELECT list of the DetailPolPerso union. Its nine columns must match the
        ' count and order of the three other branches written into Tables just below. DlSequence
        ' is an ordering key built as client, then policy padded to five digits, then a row-type
        ' digit. Client 12 with policy 3 gives '12'+'00003'+'0' = 12000030, the header row, which
        ' NeedToBeBold marks in bold.
        UpdateRapportTable.UpdateTable("DetailPolPerso", "P.FKFicheClient,
P.PoliceNum,
CONCAT('C',P.FKFicheClient,'P',P.PoliceNum,' - ', IFNULL(C.Prenom,''), ' ', IFNULL(C.Nom,''),'  Prod: ', TRIM(IFNULL(E.Prenom,'')), ' ', TRIM(IFNULL(E.Nom,'')), ', ', IFNULL(CD.`NomMoyenFR`,'---'),' (',IFNULL(P.`NoPolice`,'---'), '), ', FORMAT(P.`PrimeAnnuel`,2) ,' $ : ',DATE(P.`DateEffective`), ' <--> ', DATE(P.`DateEcheance`) ) AS PutInOneText,
'' AS Info1,
'' AS `Info2`,
'' AS `Info3`,
CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),0) AS UNSIGNED) AS DlSequence,
1 AS PutInOne,
1 AS NeedToBeBold", UpdateRapportCol.SelectColumns)

        ' Each branch ends its DlSequence with a different digit: 1 for vehicles, 2 for locations
        ' and 9 for an all-blank separator. ORDER BY DlSequence therefore places each policy's
        ' vehicles and locations under its header, followed by an empty line. Every branch filters
        ' policy status 3 or 4 and then appends the {0} placeholder, so the text that fills it
        ' must be empty or begin with a connective such as AND. The vehicle and location branches
        ' keep only the rows at the highest DlSequence per client and policy. The VT subquery
        ' groups by Code so each vehicle joins at most one description.
        UpdateRapportTable.UpdateTable("DetailPolPerso", "Polices AS P 
LEFT JOIN Clients AS C ON 
  C.`PKClient`= P.`FKClient` 
LEFT JOIN CieDetails AS CD 
  ON P.`FKCie` = CD.`PKCieDetail`
LEFT JOIN Employers AS E
  ON E.PKEmployer = P.FKEmployer
WHERE P.`FKStatusPolice` IN (3,4) {0} 
UNION ALL 
SELECT AV.FKFicheClient,AV.NoPolice AS PoliceNum,'' AS PutInOneText,AV.`Marque` AS Info1,VT.`DescFR` AS Info2 ,AV.Annee AS Info3 ,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),1) AS UNSIGNED) AS DLSequence, 0 AS PutInOne, 0 AS NeedToBeBold  
FROM `AutoVehicules` AS AV  
JOIN (SELECT FKFicheClient,NoPolice,MAX(`DlSequence`) AS DlSequence FROM `AutoVehicules` GROUP BY FKFicheClient,NoPolice) AS MDlSeq 
  ON AV.`FKFicheClient` = MDlSeq.`FKFicheClient` AND AV.`NoPolice`=MDlSeq.`NoPolice` AND AV.`DlSequence`=MDlSeq.`DlSequence` 
JOIN Polices AS P ON P.`FKFicheClient`= AV.FKFicheClient AND P.`PoliceNum` = AV.NoPolice 
LEFT JOIN (SELECT `Code`,DescFR,DescEN FROM EvrorenPublic.CodeCSIO WHERE Groupe='BODCT' GROUP BY `Code`) AS VT 
  ON AV.Type=VT.Code 
WHERE P.`FKStatusPolice` IN (3,4) {0} 
UNION ALL 
SELECT HE.FKFicheClient,HE.NoPolice AS PoliceNum,'' AS PutInOneText,HE.`DescrFormule` AS Info1,HE.`Rue` AS Info2 ,HE.`Ville` AS Info3 ,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),2) AS UNSIGNED) ASDLSequence, 0 AS PutInOne, 0 AS NeedToBeBold  
FROM `HabiEmplacements` AS HE  
JOIN (SELECT FKFicheClient,NoPolice,MAX(`DlSequence`) AS DlSequence FROM `HabiEmplacements` GROUP BY FKFicheClient,NoPolice) AS MDlSeq 
  ON HE.`FKFicheClient` = MDlSeq.`FKFicheClient` AND HE.`NoPolice`=MDlSeq.`NoPolice` AND HE.`DlSequence`=MDlSeq.`DlSequence` 
JOIN Polices AS P ON P.`FKFicheClient`= HE.FKFicheClient AND P.`PoliceNum` = HE.NoPolice 
WHERE P.`FKStatusPolice` IN (3,4) {0} 
UNION ALL 
SELECT NULL AS FKFicheClient, NULL AS PoliceNum,'' AS PutInOneText,'' AS Info1,'' AS `Info2`,'' AS `Info3`,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),9) AS UNSIGNED) AS DlSequence, 0 AS PutInOne, 0 AS NeedToBeBold 
FROM Polices AS P 
LEFT JOIN CieDetails AS CD 
  ON P.`FKCie` = CD.`PKCieDetail` 
WHERE P.`FKStatusPolice` IN (3,4) {0} 
ORDER BY `DlSequence`", UpdateRapportCol.Tables)

        ' FKConciliationTableLog holds a PKConciliationTableLog key from the table created next.
        ' No foreign key is declared, so the link depends only on the code that writes both
        ' tables.
        G_DBConnection.CreateTableWhitSql("ConciliationTable", "CREATE TABLE `ConciliationTable`(  
  `PKConciliationTable` INT(11) NOT NULL AUTO_INCREMENT,
  `FKConciliationTableLog` INT(11),
  `NoPolice` VARCHAR(20) CHARSET utf8 COLLATE utf8_unicode_ci,
  `NomClient` VARCHAR(400) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DateEff` DATE,
  `PrimeFacture` DECIMAL(12,2),
  `Honoraire` DECIMAL(12,2),
  `MontantCommission` DECIMAL(12,2),
  `TauxCommission` DECIMAL(5,2),
  `ConcilationDate` DATETIME,
  PRIMARY KEY (`PKConciliationTable`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' DateImport fills itself with the insert time when no value is given.
        G_DBConnection.CreateTableWhitSql("ConciliationTableLog", "CREATE TABLE `ConciliationTableLog`(  
  `PKConciliationTableLog` INT(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT(11),
  `Assureur` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DateImport` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  `FileName` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKConciliationTableLog`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' The table has no primary key, so duplicate NumOperation rows are accepted. The index
        ' leads with MontantBrut and then DateEff, which serves lookups by amount, or by amount
        ' and date.
        G_DBConnection.CreateTableWhitSql("OperByNum", "CREATE TABLE `OperByNum`(
	  `NumOperation` INT(11) NOT NULL,
	  `NoIARD` VARCHAR(25) CHARSET utf8 COLLATE utf8_unicode_ci,
	  `MontantBrut` DECIMAL(12,2),
	  `TauxComiComp` DECIMAL(5,2),
	  `MontantComiComp` DECIMAL(12,2),
	  `DateEff` DATE,
	  INDEX (`MontantBrut`, `DateEff`)	  
	);", "0", "DATABASE()")

        ' The first branch takes only transaction type 3. It resolves the GL code from the source,
        ' falling back to the destination when the source is 0, and outputs 0 as the destination.
        ' The second branch takes any transaction type, always resolves the destination, and
        ' outputs 0 as the source. {0} is the GL code key list shared by both branches, while {1}
        ' and {2} are separate conditions, one per branch. Zero amounts are excluded. Because
        ' UNION ALL keeps duplicates, a type 3 operation with source 0 and destination 7, where 7
        ' is in the list, appears once in each branch unless {1} and {2} separate them.
        UpdateRapportTable.UpdateTable("SomVersement", "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = IF(GO.`FKCodeSource` = 0, GO.`FKCodeDestination`, GO.`FKCodeSource`)
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {2}) AS GI", UpdateRapportCol.Tables)

        ' Holds exactly the same text as SomVersement. The federal variant differs only in what
        ' the caller substitutes, so an edit to one of the three must be repeated in the others.
        UpdateRapportTable.UpdateTable("SomVersementFed", "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = IF(GO.`FKCodeSource` = 0, GO.`FKCodeDestination`, GO.`FKCodeSource`)
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {2}) AS GI", UpdateRapportCol.Tables)


        ' Holds the same text again for the provincial variant, kept in step with the two above.
        UpdateRapportTable.UpdateTable("SomVersementProv", "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = IF(GO.`FKCodeSource` = 0, GO.`FKCodeDestination`, GO.`FKCodeSource`)
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {2}) AS GI", UpdateRapportCol.Tables)

        ' A new instance, so the values set below do not touch the object already registered as
        ' SP_V_BordereauCombineComm.
        pRoutine = New Routine
        pRoutine.ChangeTab = False
        pRoutine.RoutineType = e_RoutineType.StoredProc
        pRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The body first fills TempOperAnnul through QT. For each operation O matched by pWhere,
        ' it follows O.NumOperation to the operation OO whose PkOperation it names, and stores
        ' OO.NumOperation with the earliest OO.DateEff per O.NumOperation and O.DateEff group. The
        ' report query then keeps only Operation rows whose NumOperation and DateEff both equal a
        ' stored pair. pWhere is inserted into both statements, so it may only name aliases
        ' present in each: O and CD. QT applies its own GROUP BY and ignores pGroup, which goes
        ' only into the report query.
        pRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;		
	
	DROP TEMPORARY TABLE IF EXISTS TempOperAnnul;
	CREATE TEMPORARY TABLE `TempOperAnnul`(
	  `NumOperation` INT(11),
	  `DateEff` DATETIME
	) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;	
	
	SET pChampsDefault = ""TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))) AS NomProd,
				O.MontantBrut,
				O.MontantTaxe,
				O.Honoraire,
				O.FDMontant,
				CD.NomMoyenFR,
				CD.NomMoyenEN"";
				
	SET pRequete = ""FROM Operation AS O
			JOIN TempOperAnnul AS TOA
			  ON TOA.NumOperation = O.NumOperation
			  AND TOA.DateEff = O.DateEff
			JOIN CieDetails AS CD
			  ON CD.PKCieDetail = O.FKCie
			JOIN Modules AS M
			  ON M.PkModule = O.FKModule
			JOIN LstCodeSousCodes AS LCSC
			  ON LCSC.PKCodeSousCode = O.FKCodeSousCode
			JOIN Employers AS E
			  ON E.PKEmployer = O.PkProducteur"";

	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
	END IF;
	
	SET @QT = CONCAT(""INSERT INTO TempOperAnnul
			(SELECT OO.NumOperation, MIN(OO.DateEff)
			FROM Operation AS O
			JOIN Operation AS OO
			  ON O.NumOperation = OO.PkOperation
			JOIN CieDetails AS CD
			  ON CD.`PKCieDetail` = O.`FKCie`
			"",pWhere,"" GROUP BY O.NumOperation, O.DateEff);"");
	
	PREPARE QT FROM @QT;
	EXECUTE QT;
	PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
	DEALLOCATE PREPARE QT;
	DEALLOCATE PREPARE stmt;
END"

        ' Registers the second procedure under SP_V_FirstYearOnly, the value the FirstYearCancel
        ' row inserted next stores in its Tables column.
        AddToDictio("SP_V_FirstYearOnly", pRoutine)

        ' Inserts the FirstYearCancel report. Its Tables column points at SP_V_FirstYearOnly, its
        ' Where is O.Code = 'X', and its GroupBy matches the grouping that procedure's queries
        ' use. The date filters map to O.DateOp and O.DatePeriode, and the producer, user, branch,
        ' module and insurer filters map to the listed O columns. The UpdateTable calls further
        ' down write the select list, field lists and footer again.
        G_DBConnection.addRapport("FirstYearCancel", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','FirstYearCancel','Annulation premiere annee','Annulation premiere annee','Annulation premiere annee','Annulation premiere annee','NomMoyenFR,CD.NomMoyenEN,MontantBrut,MontantTaxe,Honoraire,FDMontant,NomProd,NotesEN,NotesFR,CodeModule,RaisonDesc,FKClient','NomMoyenFR,CD.NomMoyenEN,MontantBrut,MontantTaxe,Honoraire,FDMontant,NomProd,NotesEN,NotesFR,CodeModule,RaisonDesc,FKClient','CD.NomMoyenFR,\r\nCD.NomMoyenEN,\r\nO.RaisonDesc,\r\nM.CodeModule,\r\nO.FKClient,\r\nSUM(O.MontantBrut) AS MontantBrut,\r\nSUM(O.MontantTaxe) AS MontantTaxe,\r\nSUM(O.Honoraire) AS Honoraire,\r\nSUM(O.FDMontant) AS FDMontant,\r\nTRIM(CONCAT(TRIM(IFNULL(E.Prenom,\'\')),\' \',TRIM(IFNULL(E.Nom,\'\')))) AS NomProd,\r\nLCSC.NotesEN,\r\nLCSC.NotesFR','SP_V_FirstYearOnly','O.Code = \'X\'','GROUP BY O.NumOperation, O.DateEff',NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,User,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule',NULL,NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2018-03-01 11:26:40');")

        ' Rows come from quote operations O with Code Q, P or N, grouped to one row per client and
        ' policy. OO left-joins a sale (Code N, SousCode not C) on the same policy. The OD join,
        ' combined with OD.PkOperation IS NULL, drops any policy that has a DUP or DEP operation
        ' with SousCode P. The same {0} text is placed both in the OO join condition and in the
        ' WHERE clause.
        UpdateRapportTable.UpdateTable("NewNQote", "Operation AS O 
JOIN Polices AS P 
  ON P.FKFicheClient = O.FKClient 
  AND P.PoliceNum = O.FkPolice 
LEFT JOIN Operation AS OO 
  ON OO.FKClient = O.FKClient 
  AND OO.FkPolice = O.FkPolice 
  AND OO.Code = 'N' 
  AND OO.SousCode <> 'C' 
  AND {0} 
LEFT JOIN Operation AS OD 
  ON OD.FKClient = O.FKClient 
  AND OD.FkPolice = O.FkPolice 
  AND OD.Code IN ('DUP','DEP') 
  AND OD.SousCode = 'P' 
LEFT JOIN Employers AS EPQ 
  ON EPQ.PKEmployer = O.PkProducteur 
LEFT JOIN Employers AS EPV 
  ON EPV.PKEmployer = OO.PkProducteur 
JOIN lstStatusPolice AS LSP 
  ON LSP.PKStatusPolice = P.FKStatusPolice 
JOIN Clients AS C
  ON C.PKClient = P.FKClient
JOIN Clients AS CA
  ON CA.PKClient = P.FKAssure
LEFT JOIN `Classes`AS CL ON CL.`PKClasse` = O.FKClasse 
LEFT JOIN CieDetails AS CiQ ON CiQ.PKCieDetail = O.FKCie 
LEFT JOIN CieDetails AS CiV ON CiV.PKCieDetail = OO.FKCie 
WHERE O.Code IN ('Q','P','N') 
   AND OD.PkOperation IS NULL 
   AND {0} 
GROUP BY O.FKClient, O.FkPolice 
ORDER BY O.FKClient, O.FkPolice", UpdateRapportCol.Tables)

        ' PrimeVendu divides by the distinct O row count because each quote row is repeated for a
        ' matching sale: two quote rows and one sale of 1200 give SUM 2400 over COUNT 2 = 1200.
        ' PrimePasVendu carries the policy's PrimeTotal only when no sale matched, and 0.00
        ' otherwise. Vendu and VenduNum both flag a sale, once as a comparison result and once as
        ' an explicit 1 or 0.
        UpdateRapportTable.UpdateTable("NewNQote", "O.PkOperation,
O.FKClient,
O.FkPolice,
O.DateOp,
O.DateEff,
O.DatePeriode,
LSP.NomCourtFR AS StatusFR,
LSP.NomCourtEN AS StatusEN,
CL.DescCourtFR AS ClasseFR,
CL.DescCourtEN AS ClasseEN,
IF(OO.PkOperation IS NULL, P.PrimeTotal, 0.00) AS PrimePasVendu,
ROUND(SUM(IFNULL(OO.MontantBrut,0)) / COUNT(DISTINCT O.PkOperation),2) AS PrimeVendu,
P.DateEffective,
OO.PkOperation IS NOT NULL AS Vendu,
IF(OO.PkOperation IS NOT NULL,1,0) AS VenduNum,
OO.DateOp AS DateVendu,
TRIM(CONCAT(TRIM(IFNULL(EPQ.Prenom,'')), ' ',TRIM(IFNULL(EPQ.Nom,'')))) AS NomProdQuote,
TRIM(CONCAT(TRIM(IFNULL(EPV.Prenom,'')), ' ',TRIM(IFNULL(EPV.Nom,'')))) AS NomProdVendeur,
TRIM(CONCAT(TRIM(IFNULL(CA.Prenom,'')), ' ',TRIM(IFNULL(CA.Nom,'')))) AS NomAssurer,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ',TRIM(IFNULL(C.Nom,'')))) AS NomClient,
CiQ.NomCourtFR AS NomCieQuote,
CiV.NomCourtFR AS NomCieVendeur", UpdateRapportCol.SelectColumns)

        ' Holds the same FROM and WHERE text as NewNQote for the annual variant, so any change
        ' here must be mirrored there.
        UpdateRapportTable.UpdateTable("NewNQoteAnnuel", "Operation AS O 
JOIN Polices AS P 
  ON P.FKFicheClient = O.FKClient 
  AND P.PoliceNum = O.FkPolice 
LEFT JOIN Operation AS OO 
  ON OO.FKClient = O.FKClient 
  AND OO.FkPolice = O.FkPolice 
  AND OO.Code = 'N' 
  AND OO.SousCode <> 'C' 
  AND {0} 
LEFT JOIN Operation AS OD 
  ON OD.FKClient = O.FKClient 
  AND OD.FkPolice = O.FkPolice 
  AND OD.Code IN ('DUP','DEP') 
  AND OD.SousCode = 'P' 
LEFT JOIN Employers AS EPQ 
  ON EPQ.PKEmployer = O.PkProducteur 
LEFT JOIN Employers AS EPV 
  ON EPV.PKEmployer = OO.PkProducteur 
JOIN lstStatusPolice AS LSP 
  ON LSP.PKStatusPolice = P.FKStatusPolice 
JOIN Clients AS C
  ON C.PKClient = P.FKClient
JOIN Clients AS CA
  ON CA.PKClient = P.FKAssure
LEFT JOIN `Classes`AS CL ON CL.`PKClasse` = O.FKClasse 
LEFT JOIN CieDetails AS CiQ ON CiQ.PKCieDetail = O.FKCie 
LEFT JOIN CieDetails AS CiV ON CiV.PKCieDetail = OO.FKCie 
WHERE O.Code IN ('Q','P','N') 
   AND OD.PkOperation IS NULL 
   AND {0} 
GROUP BY O.FKClient, O.FkPolice 
ORDER BY O.FKClient, O.FkPolice", UpdateRapportCol.Tables)

        ' Holds the same select list as NewNQote, so its PrimeVendu, PrimePasVendu and Vendu
        ' columns follow the same rules and must be kept identical.
        UpdateRapportTable.UpdateTable("NewNQoteAnnuel", "O.PkOperation,
O.FKClient,
O.FkPolice,
O.DateOp,
O.DateEff,
O.DatePeriode,
LSP.NomCourtFR AS StatusFR,
LSP.NomCourtEN AS StatusEN,
CL.DescCourtFR AS ClasseFR,
CL.DescCourtEN AS ClasseEN,
IF(OO.PkOperation IS NULL, P.PrimeTotal, 0.00) AS PrimePasVendu,
ROUND(SUM(IFNULL(OO.MontantBrut,0)) / COUNT(DISTINCT O.PkOperation),2) AS PrimeVendu,
P.DateEffective,
OO.PkOperation IS NOT NULL AS Vendu,
IF(OO.PkOperation IS NOT NULL,1,0) AS VenduNum,
OO.DateOp AS DateVendu,
TRIM(CONCAT(TRIM(IFNULL(EPQ.Prenom,'')), ' ',TRIM(IFNULL(EPQ.Nom,'')))) AS NomProdQuote,
TRIM(CONCAT(TRIM(IFNULL(EPV.Prenom,'')), ' ',TRIM(IFNULL(EPV.Nom,'')))) AS NomProdVendeur,
TRIM(CONCAT(TRIM(IFNULL(CA.Prenom,'')), ' ',TRIM(IFNULL(CA.Nom,'')))) AS NomAssurer,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ',TRIM(IFNULL(C.Nom,'')))) AS NomClient,
CiQ.NomCourtFR AS NomCieQuote,
CiV.NomCourtFR AS NomCieVendeur", UpdateRapportCol.SelectColumns)

        ' These twelve columns must stay in step with the twelve-position FooterSum below and with
        ' the procedure's alias set (CD, O, M, LCSC, E), since they are used as pChamps.
        UpdateRapportTable.UpdateTable("FirstYearCancel", "CD.NomMoyenFR,
CD.NomMoyenEN,
O.RaisonDesc,
M.CodeModule,
O.FKClient,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
SUM(O.Honoraire) AS Honoraire,
SUM(O.FDMontant) AS FDMontant,
TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))) AS NomProd,
LCSC.NotesEN,
LCSC.NotesFR", UpdateRapportCol.SelectColumns)

        ' Lists the fields the report can offer, by their output names, in the same order as the
        ' select list.
        UpdateRapportTable.UpdateTable("FirstYearCancel", "NomMoyenFR,CD.NomMoyenEN,MontantBrut,MontantTaxe,Honoraire,FDMontant,NomProd,NotesEN,NotesFR,CodeModule,RaisonDesc,FKClient", UpdateRapportCol.ChampsTotalDispo)

        ' Shows the same twelve fields by default, so every available field is visible initially.
        UpdateRapportTable.UpdateTable("FirstYearCancel", "NomMoyenFR,CD.NomMoyenEN,MontantBrut,MontantTaxe,Honoraire,FDMontant,NomProd,NotesEN,NotesFR,CodeModule,RaisonDesc,FKClient", UpdateRapportCol.ChampsVisibleDefault)

        ' The footer repeats the twelve select positions, blanking the text columns and summing
        ' the four amounts. The totals line up under their columns: MontantBrut stays in the sixth
        ' position in both lists.
        UpdateRapportTable.UpdateTable("FirstYearCancel", "'' AS NomMoyenFR,
'' AS NomMoyenEN,
'' AS RaisonDesc,
'' AS CodeModule,
'' AS FKClient,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
SUM(O.Honoraire) AS Honoraire,
SUM(O.FDMontant) AS FDMontant,
'' AS NomProd,
'' AS NotesEN,
'' AS NotesFR", UpdateRapportCol.FooterSum)


        ' The three Table columns start as TEXT here, and the alter below converts them. InError
        ' defaults to 1, so a logged request counts as failed until something writes another
        ' value.
        G_DBConnection.CreateTableWhitSql("AskedRapportLog", "CREATE TABLE `AskedRapportLog`(  
  `PKAskedRapportLog` INT(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT(11),
  `FKRapports` INT(11),
  `DateAsked` DATETIME,
  `Parametre` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  `TableMain` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  `TableTotal` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  `TableResume` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  `TableDepot` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  `NbFoisPDF` SMALLINT(3),
  `NbFoisToExcell` SMALLINT(3),
  `InError` TINYINT(1) DEFAULT 1,
  PRIMARY KEY (`PKAskedRapportLog`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' A single ALTER converts TableMain, TableTotal and TableResume to LONGBLOB and drops
        ' TableDepot. The call passes TableMain and LONGBLOB as the column and type it checks
        ' against.
        G_DBConnection.AlterColumnToTable("AskedRapportLog", "TableMain", "LONGBLOB", "ALTER TABLE `AskedRapportLog`   
  CHANGE `TableMain` `TableMain` LONGBLOB NULL,
  CHANGE `TableTotal` `TableTotal` LONGBLOB NULL,
  CHANGE `TableResume` `TableResume` LONGBLOB NULL,
  DROP COLUMN `TableDepot`;", False)

        ' Removes every AskedRapportLog row, including any written while the columns were still
        ' TEXT.
        G_DBConnection.ExecuteNonQueryDistant("TRUNCATE AskedRapportLog;")
    End Sub

End Module
