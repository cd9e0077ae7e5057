' Applies one batch of database changes: a correction of missing operation references, widening of
' company-code columns, two stored-procedure definitions, the Operation report's column lists, a
' file-name cleanup and two new flag columns. Each step is a direct call on G_DBConnection,
' UpdateRapportTable or AddToDictio, run in a fixed sequence by one private method. The two
' procedures are built by filling a Routine variable, handing it to AddToDictio under a procedure
' name, then replacing it with a new Routine. Both procedures build a SELECT from a default or
' caller field list plus caller WHERE, GROUP and ORDER fragments, after filling session temporary
' tables that their joins need.
Partial Module Changement_1_18
    ''' <summary>
    ''' The local rtn is shared by both procedure definitions, so each one is fully set before its
    ''' AddToDictio call and replaced before the next is filled.
    ''' </summary>
    Private Sub ChangementIxmelix_1_18_40()
        ' Fills a missing operation reference from the downloaded text for downloads matching the
        ' sender pattern and reception cutoff. The substring starts 25 characters before the
        ' keyword and is 46 long: with the keyword at position 100 it covers positions 75 to 120,
        ' then TRIM strips outer spaces. The Reference IS NULL filter leaves references that are
        ' already filled unchanged on a rerun.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Downloads AS D  
	JOIN Operation AS O  
		ON O.FKDownload=D.PkDownload 
SET O.Reference=TRIM(SUBSTR(Contenue,INSTR(Contenue,'Covid')-25,46)) 
WHERE AddrOrigin LIKE '%418UNIQUEUNIQUE%' AND   
	`DateReception` >='2020-04-01' AND   
	Contenue LIKE '%Covid%' 
	AND O.Reference IS NULL;")

        G_DBConnection.AlterColumnToTable("HabiProp", "CieCode", "VARCHAR(10)", "ALTER TABLE `HabiProp` CHANGE `CieCode` `CieCode` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)
        ' The column comment is restated because MySQL's CHANGE rewrites the whole column
        ' definition and would otherwise drop it.
        G_DBConnection.AlterColumnToTable("AutoProp", "CieCode", "VARCHAR(10)", "ALTER TABLE `AutoProp` CHANGE `CieCode` `CieCode` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'Code Assureur';", False)
        ' Cie keeps its '.' default after widening; SP_V_SinistresRapport below matches this
        ' column against CieDetails.Code.
        G_DBConnection.AlterColumnToTable("Sinistres", "Cie", "VARCHAR(10)", "ALTER TABLE `Sinistres` CHANGE `Cie` `Cie` VARCHAR (10) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT '.' NULL;", False)

        ' A Routine carries a procedure's kind, parameter list and body text, all set before
        ' AddToDictio receives it.
        Dim rtn As Routine
        rtn.ChangeTab = False
        rtn.RoutineType = e_RoutineType.StoredProc
        ' Callers pass whole clauses with their keywords, because the body only joins the
        ' fragments with spaces; a blank pChamps selects the default field list. Unused clauses
        ' must be empty strings, not NULL, since CONCAT returns NULL if any argument is NULL.
        ' pWhere and pGroup also feed the totals query, which joins only O, CD, LCSC, P and EG, so
        ' they may use only those aliases.
        rtn.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The body first rebuilds two temporary tables holding the highest DlSequence per client
        ' and policy, so CommProp, CommChantier, CommCouvertures and HabiEmplacements are read
        ' only at their latest sequence. InfoMontantEmetteur is then filled by QT, which sums
        ' operation amounts under the same pWhere and pGroup; it runs before stmt because the main
        ' query inner-joins it. Prime removes the flex percentage: PrimeAvantFlex 1100 with Flex
        ' 10 gives ROUND(1100/1.1) = 1000.
        rtn.RoutineDefinition = "BEGIN 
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
				GROUP_CONCAT(IF(CCV.`Code` IN (SELECT CodesXML FROM `CommCouvOrdre` WHERE Categ LIKE 'Responsabilité%'), CCV.Description, NULL)) AS DescOp, 
				CP.`LimParSin`, 
				CP.`LimParYear`, 
				CP.`Franchise`, 
				CP.`NbRepresentant`, 
				CAST(P.`DateEffective` AS DATE) AS `DateEffective`, 
				CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, 
				(ROUND(CP.`PrimeAvantFlex`/((100 + CP.Flex)/100),0)) AS Prime, 
				CP.`Flex`, 
				CP.`PrimeAnnuel`, 
				CP.RSCouvertureDesc, 
				CP.RSRevenu, 
				CP.RSLimit, 
				CP.RSPrime, 
				CRSAct.DescFR AS RSActiviterFR, 
				CRSAct.DescEN AS RSActiviterEN, 
				CRSAct.DescEN AS RSActiviterStr, 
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
			LEFT JOIN EvrorenPublic.CodeNonCSIO as CRSAct 
			  ON CRSAct.Groupe='CommRSActiviter' AND CP.RSActiviter=CRSAct.Code 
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
        ' The procedure stored under this name outputs location columns only for NoEmplacement 1
        ' and 2, plus one column per listed coverage code. GROUP_CONCAT(DISTINCT ...) keeps each
        ' value once, because the location and coverage joins multiply rows. Summed Brut 1000,
        ' Taxe 90, Honoraire 25 and FDMontant 15 give Total 1130 and Frais 40, and with ComiComp
        ' 150, PrimeNette is 850.
        AddToDictio("SP_V_BordereauCombineComm", rtn)
        ' Replaces every colon in stored file names with a space, so 'a:b.pdf' becomes 'a b.pdf';
        ' the LIKE filter limits the update to names containing one.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `FilesSansPapier` AS F SET FileName=REPLACE(FileName,':',' ') WHERE F.`FileName` LIKE '%:%';")

        ' FD and Interets split the same amount: when Code is 'DIV' and NSF is 0, FDMontant 10
        ' plus FDMontantTaxe 1 gives Interets 11 and FD 0; otherwise the 11 goes to FD.
        ' MontantTotal adds gross, tax, fees, FD and FD tax, reading NULLs as 0. MontantPayable is
        ' gross minus company commission.
        UpdateRapportTable.UpdateTable("Operation", "O.FKClient, 
TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Nom, 
TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS NomInvert, 
Ci.NomCourtFR as Ci_NomCourtFR, 
Ci.NomCourtEN as Ci_NomCourtEN, 
O.NoIARD, 
O.FkPolice, 
O.NumOperation, 
Cl.DescCourtFR as Cl_DescCourtFR, 
Cl.DescCourtEN as Cl_DescCourtEN, 
O.RaisonDesc, 
O.DateOp, 
O.DateEff, 
O.Code, 
P.FKStatusPolice, 
O.MontantBrut AS MontantBrut, 
O.MontantBrut AS MontantReel, 
IFNULL(O.Honoraire,0) AS Hon, 
if( NOT (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS FD, 
if( (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS Interets, 
`O`.`MontantComiComp` AS `O_MontantComiComp`, 
`O`.`TauxComiComp` AS `O_TauxComiComp`, 
`O`.`TauxComiProd` AS `O_TauxComiProd`, 
`O`.`MontantComiProd` AS `O_MontantComiProd`, 
`O`.`NonTaxable` AS `O_NonTaxable`, 
`O`.`MontantTaxe` AS `O_MontantTaxe`, 
`O`.`MontantTaxe` AS TaxeReel, 
`O`.`TauxTaxe` AS `O_TauxTaxe`, 
CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS `E_NomComplet`, 
CONCAT(`Prod`.`Prenom`, ' ', `Prod`.`Nom`) AS `Prod_NomComplet`, 
`LCSC`.`DescFR` AS `LCSC_DescFR`, 
`LCSC`.`DescEN` AS `LCSC_DescEN`, 
(IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0)) AS MontantTotal, 
(IFNULL(O.MontantBrut,0) - IFNULL(`O`.`MontantComiComp`,0)) AS MontantPayable, 
O.Reference, 
M.CodeModule as M_CodeModule", UpdateRapportCol.SelectColumns)
        ' Footer list with the same aliases in the same order as the list above: text columns
        ' become '', amounts are summed and the three rates are averaged. AVG skips NULL rates, so
        ' rows without a rate do not lower the average.
        UpdateRapportTable.UpdateTable("Operation", "'' AS FKClient, 
'' AS Nom,  
'' AS NomInvert, 
'' AS Ci_NomCourtFR, 
'' AS Ci_NomCourtEN, 
'' AS NoIARD, 
'' AS FkPolice, 
'' as NumOperation, 
'' AS Cl_DescCourtFR, 
'' AS Cl_DescCourtEN, 
'' AS RaisonDesc, 
'' AS DateOp, 
'' AS DateEff, 
'' AS Code,  
'' AS FKStatusPolice, 
SUM(O.MontantBrut) AS MontantBrut, 
SUM(O.MontantBrut) AS MontantReel, 
SUM(IFNULL(O.Honoraire,0)) AS Hon, 
SUM(IF( NOT (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS FD, 
SUM(IF( (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS Interets, 
SUM(`O`.`MontantComiComp`) AS `O_MontantComiComp`, 
AVG(`O`.`TauxComiComp`)           AS `O_TauxComiComp`, 
AVG(`O`.`TauxComiProd`)           AS `O_TauxComiProd`, 
SUM(`O`.`MontantComiProd`) AS `O_MontantComiProd`, 
SUM(`O`.`NonTaxable`)            AS `O_NonTaxable`, 
SUM(`O`.`MontantTaxe`) AS `O_MontantTaxe`, 
SUM(`O`.`MontantTaxe`) AS TaxeReel, 
AVG(`O`.`TauxTaxe`)             AS `O_TauxTaxe`, 
'' AS `E_NomComplet`, 
'' AS `Prod_NomComplet`, 
'' AS `LCSC_DescFR`, 
'' AS `LCSC_DescEN`, 
SUM((IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0))) AS MontantTotal, 
SUM(IFNULL(O.MontantBrut,0) - IFNULL(`O`.`MontantComiComp`,0)) AS MontantPayable, 
'' AS Reference, 
'' AS M_CodeModule", UpdateRapportCol.FooterSum)

        ' The statement text also sets TacheFinancier to 1 on every existing DownloadConfig row,
        ' while rows inserted later take the default 0.
        G_DBConnection.AddColumnToTable("DownloadConfig", "TacheFinancier", "ALTER TABLE `DownloadConfig` ADD COLUMN `TacheFinancier` INT(4) DEFAULT 0 NULL COMMENT 'Ajout de tache sur les polices financer' AFTER `TacheFacture`;UPDATE DownloadConfig SET TacheFinancier =1;", True, "DATABASE()")

        ' A fresh Routine keeps the second procedure from inheriting fields set for the first, and
        ' reassigning the variable leaves the value already given to AddToDictio as it was.
        rtn = New Routine
        rtn.ChangeTab = False
        rtn.RoutineType = e_RoutineType.StoredProc
        ' Same four parameters in the same order as the bordereau procedure; here pWhere is
        ' rewritten before use instead of being passed through.
        rtn.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' For each client, policy and effective date, SinistresGrouper keeps one sequence: the
        ' lowest if it is negative, otherwise the highest, so -2, 3, 5 gives -2 and 1, 4 gives 4.
        ' The inner join on that sequence keeps only matching Sinistres rows, and SGNoDossier
        ' lists the group's distinct non-blank CieRef values. CREATE IF NOT EXISTS plus TRUNCATE
        ' start each call empty. TotalDebourse reads a NULL Recouvre as 0: 5000 - 1200 = 3800.
        rtn.RoutineDefinition = "BEGIN  
DECLARE pRequete TEXT;   
DECLARE pChampsDefault TEXT;   
  
CREATE TEMPORARY TABLE IF NOT EXISTS `SinistresGrouper`(    
  `SGFKFicheCLient` INT(11) NOT NULL,  
  `SGNoPolice` INT(11),  
  SGNoSeq INT(11), 
  SGSDateEff DATE, 
  SGNoDossier VARCHAR(100), 
  PRIMARY KEY (`SGFKFicheCLient`, `SGNoPolice`, SGNoSeq, SGSDateEff),  
  INDEX (`SGFKFicheCLient`,SGNoPolice)  
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;  
  
TRUNCATE SinistresGrouper;  
  
INSERT INTO SinistresGrouper ( 
	SELECT  
		FKFicheCLient, 
		NoPolice, 
		IF(MIN(DLSequence)<0,MIN(DLSequence),MAX(DLSequence)) NoSeq, 
		SDateEff, 
		GROUP_CONCAT(DISTINCT IF(TRIM(CieRef)="""",NULL,CieRef)) NoDossier 
	FROM Sinistres AS S 
	GROUP BY FKFicheCLient,NoPolice,SDateEff);  
  
SET pChampsDefault =""PKSinistre,  
			Sinistres.FKFicheClient AS NoClient,   
			IF(Sinistres.ParAgence <> 0, 'Oui', 'Non') AS ParAgenceFR,   
			IF(Sinistres.ParAgence <> 0, 'Yes', 'No') AS ParAgenceEN,   
			IF(Sinistres.Ferme <> 0, 'Oui', 'Non') AS FermeFR,   
			IF(Sinistres.Ferme <> 0, 'Yes', 'No') AS FermeEN,   
			CNC.DescFR AS FermerCommentFR,  
			CNC.DescEN AS FermerCommentEN,  
			Assure,  
			Sinistres.NoPolice,  
			Classes.Classe,  
			Sinistres.CieName,  
			SDateEff,  
			Details,  
			`Circonstances`,   
			Reserve,  
			Recouvre,  
			Sinistres.Montant,  
			Polices.NoPolice AS P_NoPolice,  
			Sinistres.CieRef,  
			Sinistres.Montant - IFNULL(Sinistres.Recouvre,0.00) AS TotalDebourse, 
			SGNoDossier"";  
			  
SET pRequete = ""FROM Sinistres   
		LEFT JOIN Succursales   
		  ON Sinistres.FKSuccursales = Succursales.ID   
		LEFT JOIN Polices   
		  ON Polices.PoliceNum = Sinistres.NoPolice AND Polices.FKFicheClient = Sinistres.FKFicheClient   
		LEFT JOIN Classes   
		  ON Polices.FKClasse = Classes.PKClasse   
		LEFT JOIN CieDetails AS CD   
		  ON CD.Code = Sinistres.Cie   
		  AND CD.FKSuccursale = Sinistres.FKSuccursales   
		  AND CD.FKMode = Polices.FKMode  
		JOIN SinistresGrouper AS SO  
		  ON SO.SGFKFicheCLient = Sinistres.`FKFicheClient` AND 
		  SO.SGNoPolice = Sinistres.`NoPolice` AND 
		  SO.SGNoSeq = Sinistres.`DLSequence` AND 
		  SO.SGSDateEff = Sinistres.`SDateEff`  
		LEFT JOIN (SELECT `Code`,DescFR,DescEN FROM EvrorenPublic.`CodeNonCSIO` WHERE Groupe='SinFermerComment') AS CNC  
		  ON Sinistres.FermerComment = CNC.Code"";  
  
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",REPLACE(REPLACE(REPLACE(pWhere,'(SO.FKSinistreMax = Sinistres.PKSinistre OR SO.FKSinistreOriginal IS NULL) AND',''),'Sinistres.DlSequence in (-1,-2) AND',''),'Sinistres.Actif','IFNULL(Sinistres.Actif,TRUE)'),"" "",pGroup,"" "",pOrder);   
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",REPLACE(REPLACE(REPLACE(pWhere,'(SO.FKSinistreMax = Sinistres.PKSinistre OR SO.FKSinistreOriginal IS NULL) AND',''),'Sinistres.DlSequence in (-1,-2) AND',''),'Sinistres.Actif','IFNULL(Sinistres.Actif,TRUE)'),"" "",pGroup,"" "",pOrder);   
	END IF; 	  
  
	PREPARE stmt FROM @pRequete;   
	EXECUTE stmt;   
	DROP TEMPORARY TABLE IF EXISTS SinistresGrouper; 
END"
        ' The procedure stored here deletes two exact pWhere fragments, the first naming columns
        ' SinistresGrouper does not have. It also wraps Sinistres.Actif in IFNULL(...,TRUE), so a
        ' NULL counts as active. For example, 'WHERE Sinistres.DlSequence in (-1,-2) AND
        ' Sinistres.Actif' becomes 'WHERE  IFNULL(Sinistres.Actif,TRUE)'. REPLACE matches
        ' literally and case-sensitively, so other spacing or casing is left untouched.
        AddToDictio("SP_V_SinistresRapport", rtn)

        ' With no follow-up UPDATE, existing Cabinets rows take the column default 0.
        G_DBConnection.AddColumnToTable("Cabinets", "ReleverNoFacture", "ALTER TABLE `Cabinets` ADD COLUMN `ReleverNoFacture` TINYINT(1) DEFAULT 0 NULL COMMENT 'Mettre la reference dcomme NoFacture si pas NoFacture' AFTER `TaskSeperateAppendStart`;", True, "DATABASE()")
    End Sub

End Module
