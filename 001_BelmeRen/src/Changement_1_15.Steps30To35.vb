Partial Public Module Changement_1_15

    ''' <summary>
    ''' Runs the 1.15.30 changes one after another on the shared connection, and the order matters.
    ''' RegleProportionnel is added to HabiEmplacements before the routine whose default column list
    ''' reads HE.RegleProportionnel is handed to AddToDictio. RQAPContribMax exists before
    ''' AddInfoImpot runs and before RQAPEmployeurMax is placed AFTER it. The second SommaireComptab
    ''' footer write comes after the first, so it is the one that remains.
    ''' </summary>
    Private Sub ChangementZenmelia_1_15_30()
        ' pName and pCol are reused by every report update in this method. Each pair is assigned
        ' just before the UpdateTable call that uses it, so a block that is moved must take its
        ' own assignments with it.
        Dim pName As String = "SommaireComptab"
        ' Gross plus tax counts as 0 for TypePol 'D' (unless Code is E, M, J or T) and for codes
        ' DUP, D and PRE. Honoraire is skipped when HonPayedByCie is true, and PRE adds no fees.
        ' For example, Brut 100, Taxe 9, Honoraire 20 paid by the company and FDMontant 5 give
        ' 114.
        Dim pCol As String = "'' AS Text,
SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2))) AS Total"
        ' The CAST sits inside SUM, so each row is rounded to two decimals before it is added. Two
        ' rows of 10.004 therefore total 20.00, not 20.01.
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.FooterSum)

        'NOUVEAU CHAMPS
        G_DBConnection.AddColumnToTable("HabiEmplacements", "RegleProportionnel", "ALTER TABLE `HabiEmplacements` ADD COLUMN `RegleProportionnel` SMALLINT(3) NULL AFTER `RisqueEnvironantRight`;", True, "DATABASE()") '1.15.30

        'NOUVEAU ROUTINE DE MISE A JOUR RAPPORT
        Dim pAddRoutine As mEvroren.Routine
        ' The routine is only described here. Its four fields are set, and then it is passed to
        ' AddToDictio under its name.
        pAddRoutine = New mEvroren.Routine
        pAddRoutine.ChangeTab = False
        ' Inside this VB literal each doubled quote becomes one double quote. So the procedure
        ' builds its SQL text in double-quoted strings, while the single quotes inside them stay
        ' as SQL literals such as '2837-BIPD'.
        pAddRoutine.RoutineType = e_RoutineType.StoredProc
        ' pWhere, pGroup and pOrder are pasted as raw text after the FROM block, in that order,
        ' which is not the parameter order. Callers therefore pass whole clauses with their
        ' keywords, or empty text. A pChamps that is blank after TRIM selects the built-in default
        ' column list.
        pAddRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The two temporary tables keep the highest DlSequence per client and policy, so only the
        ' latest CommProp, CommCouvertures and HabiEmplacements rows join. They are dropped first
        ' so a second call in the same session can recreate them. CommChantier falls back to
        ' sequence 0 when a policy has no CommProp row. The one-to-many joins repeat each
        ' operation. Multiplying by COUNT(DISTINCT PkOperation)/COUNT(*) scales the sums back: 2
        ' operations of 100 repeated over 3 coverage rows give 6 rows, SUM 600, and 600 × 2 / 6 =
        ' 200. The query runs through PREPARE on a user variable because its text is built at run
        ' time.
        pAddRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT; 
	DECLARE pChampsDefault TEXT; 
	
	DROP TEMPORARY TABLE IF EXISTS  CommPropMax;  
	CREATE TEMPORARY TABLE CommPropMax (`FKFicheClient` INT(11),  
	`NoPolice` INT(11),  
	`MaxSequence` INT(11),  
	INDEX (`FKFicheClient`, `NoPolice`));  
   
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
				CP.`LimParSin`,
				CP.`LimParYear`,
				CP.`Franchise`,
				CP.`NbRepresentant`,
				CAST(P.`DateEffective` AS DATE) AS `DateEffective`,
				CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,
				(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,
				CP.`Flex`,
				CP.`PrimeAnnuel`,
				P.PrimeAnnuel AS AnnuelPolice,
				SUM(O.`MontantBrut`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantBrut,
				SUM(O.`FDMontant` + O.Honoraire) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Frais`,
				SUM(O.`MontantTaxe`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantTaxe,
				SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Total`,
				SUM(O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantComiComp,
				SUM(O.`MontantBrut` - O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `PrimeNette`,
				IF(HE.NoEmplacement = 1,HE.Rue,NULL) AS RueEmp1,
				IF(HE.NoEmplacement = 1,HE.Ville,NULL) AS VilleEmp1,
				IF(HE.NoEmplacement = 1,HE.Province,NULL) AS ProvEmp1,
				IF(HE.NoEmplacement = 1,HE.CPostal, NULL) AS CPEmp1,
				IF(HE.NoEmplacement = 1,HE.DescrAffectation, NULL) AS DescAffectEmp1,
				IF(HE.NoEmplacement = 1,HE.DescrRevetement, NULL) AS DescRevEmp1,
				IF(HE.NoEmplacement = 1,HE.AnneeConst, NULL) AS AnnConstEmp1,
				IF(HE.NoEmplacement = 1,HE.NbEtage, NULL) AS NbEtageEmp1,
				IF(HE.NoEmplacement = 1,HE.MontantGlobal, NULL) AS MntGlobalEmp1,
				IF(HE.NoEmplacement = 1,HE.RegleProportionnel, NULL) AS ReglePropEmp1,
				IF(HE.NoEmplacement = 2,HE.Rue,NULL) AS RueEmp2,
				IF(HE.NoEmplacement = 2,HE.Ville,NULL) AS VilleEmp2,
				IF(HE.NoEmplacement = 2,HE.Province,NULL) AS ProvEmp2,
				IF(HE.NoEmplacement = 2,HE.CPostal, NULL) AS CPEmp2,
				IF(HE.NoEmplacement = 2,HE.DescrAffectation, NULL) AS DescAffectEmp2,
				IF(HE.NoEmplacement = 2,HE.DescrRevetement, NULL) AS DescRevEmp2,
				IF(HE.NoEmplacement = 2,HE.AnneeConst, NULL) AS AnnConstEmp2,
				IF(HE.NoEmplacement = 2,HE.NbEtage, NULL) AS NbEtageEmp2,
				IF(HE.NoEmplacement = 2,HE.MontantGlobal, NULL) AS MntGlobalEmp2,
				IF(HE.NoEmplacement = 2,HE.RegleProportionnel, NULL) AS ReglePropEmp2,
				IF(CCV.`Code` = '2837-BIPD',CCV.`LimitGarantie`,NULL) AS PropDmgLim,
				IF(CCV.`Code` = '2840-PersonalAdvertising',CCV.`LimitGarantie`,NULL) AS PersLiability,
				IF(CCV.`Code` = '2841-MedicalPayments',CCV.`LimitGarantie`,NULL) AS MedPaym,
				IF(CCV.`Code` = '2842-TenantsLegal',CCV.`LimitGarantie`,NULL) AS TTLLim,
				IF(CCV.`Code` = '2842-TenantsLegal',CCV.`Franchise`,NULL) TTLFranch,
				IF(CCV.`Code` = '2837-BIPD',CCV.`Franchise`,NULL) AS Deductible,
				5000000 AS LimABC,
				2000000 AS ProdOper,
				IF(CCV.`Code` = '2867-QPF6',CCV.`LimitGarantie`,NULL) AS FPQ6,
				IF(CCV.`Code` = '2837-BIPD',CCV.`Prime`,NULL) AS CGLPrime,
				IF(CCV.`Code` = '2688-ContEquipment',CCV.`Pourcent`,NULL) AS PourEquip,
				IF(CCV.`Code` = '2688-ContEquipment',CCV.`LimitGarantie`,NULL) AS LimEquip,
				IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescEN`,NULL)  AS DescEquipEN,
				IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescFR`,NULL) AS DescEquipFR,
				IF(CCV.`Code` = '2688-ContEquipment',CCV.`Franchise`,NULL) AS FranchEquip,
				IF(CCV.`Code` = '2688-ContEquipment',CCV.`Prime`,NULL) AS PrimeEquip,
				IF(CCV.`Code` = '2689-CET',CCV.`Pourcent`,NULL) AS PourTool,
				IF(CCV.`Code` = '2689-CET',CCV.`LimitGarantie`,NULL) AS LimTool,
				IF(CCV.`Code` = '2689-CET',CCV.`DescEN`,NULL) AS DescToolEN,
				IF(CCV.`Code` = '2689-CET',CCV.`DescFR`,NULL) AS DescToolFR,
				IF(CCV.`Code` = '2689-CET',CCV.`Franchise`,NULL) AS FranchTool,
				IF(CCV.`Code` = '2689-CET',CCV.`Prime`,NULL) AS PrimeTool,
				IF(CCV.`Code` = '2686-Contents',CCV.`Pourcent`,NULL) AS PourContent,
				IF(CCV.`Code` = '2686-Contents',CCV.`LimitGarantie`,NULL) AS LimContent,
				IF(CCV.`Code` = '2686-Contents',CCV.`DescEN`,NULL) AS DescContentEN,
				IF(CCV.`Code` = '2686-Contents',CCV.`DescFR`,NULL) AS DescContentFR,
				IF(CCV.`Code` = '2686-Contents',CCV.`Franchise`,NULL) AS FranchContent,
				IF(CCV.`Code` = '2686-Contents',CCV.`Prime`,NULL) AS PrimeContent,
				IF(CCV.`Code` = '2765-RentalIncome',CCV.`Pourcent`,NULL) AS PourRental,
				IF(CCV.`Code` = '2765-RentalIncome',CCV.`LimitGarantie`,NULL) AS LimRental,
				IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescEN`,NULL) AS DescRentalEN,
				IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescFR`,NULL) AS DescRentalFR,
				IF(CCV.`Code` = '2765-RentalIncome',CCV.`Franchise`,NULL) AS FranchRental,
				IF(CCV.`Code` = '2765-RentalIncome',CCV.`Prime`,NULL) AS PrimeRental"";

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
			JOIN `EmetteurGroupe` AS EG 
			  ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)"";
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
	END IF; 
   
	PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
END"
        ' The definition carries no procedure name of its own, so this key is the only place the
        ' routine is named.
        AddToDictio("SP_V_BordereauCombineComm", pAddRoutine)

        'CHANGEMENT DE TYPE COLONNE
        G_DBConnection.AlterColumnToTable("EtiquettePrint", "CodeGeneratedBy", "VARCHAR(10)", "ALTER TABLE `EtiquettePrint` CHANGE `CodeGeneratedBy` `CodeGeneratedBy` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False) '1.15.30

        'NOUVEAU CHAMPS
        G_DBConnection.AddColumnToTable("GLInfoImpot", "RQAPContribMax", "ALTER TABLE `GLInfoImpot` ADD COLUMN `RQAPContribMax` DECIMAL(12,2) NULL AFTER `RQAPMax`;", True, "DATABASE()") '1.15.30
        ' This records the 2018 payroll tax parameters, placed after the RQAPContribMax column is
        ' added.
        AddInfoImpot(2018, 51700, 672.1D, 74000, 405.52D, 567.58D, 55900, 2829.6D, 11809, 15012) '1.15.30

        ' The same footer sum is set again here with 'F' added to the exempt codes. When both
        ' calls apply in order, this one is the final definition.
        pName = "SommaireComptab"
        ' This text differs from the earlier one only by 'F' in the NOT IN list. A row with
        ' TypePol 'D' and Code 'F', Brut 100 and Taxe 9 now adds 109 instead of 0, plus its fees.
        pCol = "'' AS Text,
SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2))) AS Total"
        ' This writes the same report and column as the earlier call, so it replaces that text.
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.FooterSum)

        'NOUVEAU CHAMPS
        G_DBConnection.AddColumnToTable("GLInfoImpot", "RQAPEmployeurMax", "ALTER TABLE `GLInfoImpot` ADD COLUMN `RQAPEmployeurMax` DECIMAL(12,2) NULL AFTER `RQAPContribMax`;", True, "DATABASE()") '1.15.30

        ' NomClient at the end of this list uses alias C. That alias exists only in the Tables
        ' text written below, so this SelectColumns write and that Tables write belong together.
        pName = "PromoComm"
        ' Total is MontantFixe plus PourcentDePrime applied to both gross and commission. For
        ' example, 50 fixed and 10% of Brut 1000 and ComiComp 150 give 50 + 100 + 15 = 165.
        pCol = "O.`FKClient`,
O.`FkPolice`,
PP.`DescFR`,
PP.`DescEN`,
O.DatePeriode,
O.`MontantBrut`,
O.`MontantComiComp`,
PP.`MontantFixe`,
ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent,
ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2) AS ComPourcent,
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2)) AS Total,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient"
        ' This list holds twelve expressions. UNION pairs columns by position, so the second
        ' branch in Tables lists the same twelve, ending with NomClient.
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.SelectColumns)

        ' Polices and Clients are inner joins. An operation whose policy row, or whose insured
        ' client row, is missing gives no row in either branch.
        pName = "PromoComm"
        ' The second SELECT repeats the query for FKPromoteurPolice2, so an operation with two
        ' promoters yields a row for each. The same condition fills both {0}. UNION drops rows
        ' that are identical in every column. Column names come from the first SELECT, so the
        ' second must keep the same count and order as the SelectColumns list.
        pCol = "Operation AS O
JOIN `PromoteurPolice` AS PP
  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice1`
JOIN `LstCodeSousCodes` AS LCSC
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`
JOIN Polices AS P
  ON P.FKFicheClient = O.FKClient
  AND P.PoliceNum = O.FkPolice
JOIN Clients AS C
  ON C.PKClient = P.FKAssure
WHERE {0}
UNION
SELECT O.`FKClient`,
O.`FkPolice`,
PP.`DescFR`,
PP.`DescEN`,
O.DatePeriode,
O.`MontantBrut`,
O.`MontantComiComp`,
PP.`MontantFixe`, 
ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent,
ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2) AS PrimePourcent,
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2)) AS Total,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient
FROM Operation AS O
JOIN `PromoteurPolice` AS PP
  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice2`
JOIN `LstCodeSousCodes` AS LCSC
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`
JOIN Polices AS P
  ON P.FKFicheClient = O.FKClient
  AND P.PoliceNum = O.FkPolice
JOIN Clients AS C
  ON C.PKClient = P.FKAssure
WHERE {0}"
        ' After this write, SelectColumns and Tables for PromoComm agree on the aliases O, PP,
        ' LCSC, P and C.
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.Tables)

        ' PommoCommPol grows to fifteen expressions. PrimeAnnuel and the two values derived from
        ' it are inserted among the existing columns, and NomClient is added at the end.
        pName = "PommoCommPol"
        ' Each part is rounded before it is added, so each total equals the sum of the parts
        ' shown. With PourcentDePrime 5, PrimeAnnuel 1200, CommissionMontant 150 and MontantFixe
        ' 20, the results are PrAnnuelPourcent 60.00, CommPourcent 7.50 and TotalAnnuel 87.50.
        pCol = "P.`FKFicheClient`, 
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
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS TotalAnnuel,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient"
        ' This must be applied together with the Tables write below. The second branch there
        ' repeats these fifteen expressions in the same order and needs alias C for NomClient.
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.SelectColumns)

        ' Polices is the base table here, so only PromoteurPolice and Clients are joined. A policy
        ' whose FKAssure has no Clients row gives no row in either branch.
        pName = "PommoCommPol"
        ' This follows the same two-promoter UNION pattern as PromoComm, on policies instead of
        ' operations. Total uses PrimeTotal and TotalAnnuel uses PrimeAnnuel, each with the
        ' commission percentage added.
        pCol = "Polices AS P 
JOIN `PromoteurPolice` AS PP 
  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice1` 
JOIN Clients AS C
  ON C.PKClient = P.FKAssure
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
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS TotalAnnuel,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient
FROM Polices AS P 
JOIN `PromoteurPolice` AS PP 
  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice2` 
JOIN Clients AS C
  ON C.PKClient = P.FKAssure
WHERE {0} "
        ' Once this write and the SelectColumns write above are both applied, both UNION branches
        ' return fifteen columns with matching aliases.
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.Tables)

        pName = "PommoCommPol"
        ' The UI column is replaced with this whole comma-separated list, so any name not in it is
        ' no longer stored for this report.
        pCol = "Date,DateEch,DateEff,Assureur"
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.UI)

        pName = "PommoCommPol"
        ' The expression relies on alias P defined in the Tables text above.
        pCol = "P.DateEffective"
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.ChampDateEffName)

        pName = "PommoCommPol"
        ' Like ChampDateEffName above, this stores an expression that uses alias P, so it stays
        ' valid only while the Tables text keeps Polices AS P.
        pCol = "P.DateEcheance"
        UpdateRapportTable.UpdateTable(pName, pCol, UpdateRapportCol.ChampDateEchName)

        'NOUVEAU CHAMPS
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_TacheLog_ChangerPolice", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_TacheLog_ChangerPolice` TINYINT(1) DEFAULT 0 NULL AFTER `D_DroitChangeAssureurVie`;", True, "DATABASE()") '1.15.30
        ' With no AFTER clause, the column goes at the end of the table.
        G_DBConnection.AddColumnToTable("EmployesPreference", "TAFPath", "ALTER TABLE `EmployesPreference`  ADD COLUMN `TAFPath` VARCHAR(500) NULL;", True, "DATABASE()") '1.15.30

        ' Only NULL flags are touched, so running this again changes nothing. Each Y and N flag is
        ' filled on its own, so a location can end with both false.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE HabiEmplacements
SET LiquideInflamableN = FALSE
WHERE LiquideInflamableN IS NULL;

UPDATE HabiEmplacements
SET LiquideInflamableY = FALSE
WHERE LiquideInflamableY IS NULL;

UPDATE HabiEmplacements
SET SoudureN = FALSE
WHERE SoudureN IS NULL;

UPDATE HabiEmplacements
SET SoudureY = FALSE
WHERE SoudureY IS NULL;

UPDATE HabiEmplacements
SET ServerFoodN = FALSE
WHERE ServerFoodN IS NULL;

UPDATE HabiEmplacements
SET ServerFoodY = FALSE
WHERE ServerFoodY IS NULL;")

    End Sub

    ''' <summary>
    ''' SubUpdate is written last so the marker moves only after both steps return. It has no WHERE,
    ''' so every Licences row gets 40.
    ''' </summary>
    Private Sub Changement_1_15_35()
        ' Both steps run in this order. An exception from either one stops this method before the
        ' marker is written.
        ChangementZenmelia_1_15_35()
        ChangementIxmelix_1_15_35()

        ' The value is set directly, with no check of the current SubUpdate. Running this on a
        ' database whose marker is already past 40 sets it back to 40. This method writes 40,
        ' where the 1.15.18 step writes 20.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 40;")
    End Sub

End Module
