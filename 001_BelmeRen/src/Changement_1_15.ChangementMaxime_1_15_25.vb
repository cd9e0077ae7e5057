Partial Public Module Changement_1_15

    ''' <summary>
    ''' Runs this version's schema and report changes in a fixed order. The HabiEmplacements columns
    ''' are added before SP_V_DetailsEmplacement is registered, because that procedure's default
    ''' field list selects them.
    ''' </summary>
    Private Sub ChangementMaxime_1_15_25()
        ' These three variables are reused for every UpdateTable call. The argument order is
        ' report ident, new value, then the Rapports column to overwrite. Further down, the
        ' variable names hold the opposite roles.
        Dim My_Enum_Arguments_Default As String
        ' Set just before each UpdateTable call to the Rapports column that call overwrites. Only
        ' SelectColumns and Tables are used here. The value left by one call means nothing to the
        ' next, so each call sets it again.
        Dim My_Enum_Arguments_Type As UpdateRapportCol
        ' Carries the new report text only for the EtatResultat and SommChronFour updates. For the
        ' two BorderoEmtCombineCom updates the value travels in My_Enum_Arguments_Default instead.
        ' After the SommChronFour call this variable still holds that long Tables text and is not
        ' read again.
        Dim My_Enum_Arguments_Version As String

        ' A fresh Routine is built for each stored procedure. A procedure's name is given only
        ' when it is passed to AddToDictio.
        Dim pRoutine As Routine
        ' Does two jobs in turn: it is the key given to AddToDictio for each procedure, and the
        ' report Ident for the BorderoEmtCombineCom updates. Because a report Ident overwrites it
        ' between the two registrations, it is set to SP_V_DetailsEmplacement again right before
        ' the second AddToDictio call.
        Dim NameStoredProc As String

        ' The first argument of UpdateTable is the Ident of the Rapports row being changed.
        My_Enum_Arguments_Default = "EtatResultat"
        ' This becomes the EtatResultat select list. Exactly one of AmountST and Amount is
        ' non-null per row, chosen by IncludeInSousTotal. Rows whose FKTypeCode is 1, 3 or 5 get
        ' NULL in both and NeeToBeBold = 1. For codes below 5000 the sum is negated, so code 4100
        ' with operations summing to -250 shows 250. IFNULL turns a code with no operations into 0
        ' rather than NULL.
        My_Enum_Arguments_Version = "GC.`Code`, " & vbNewLine & _
        "CONCAT(DeepPrequel,`NAME`) AS `NAME`," & vbNewLine & _
        "IF(NOT FKTypeCode IN (1,3,5),IF(IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS AmountST," & vbNewLine & _
        "IF(NOT FKTypeCode IN (1,3,5),IF(NOT IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS Amount," & vbNewLine & _
        "FKTypeCode, " & vbNewLine & _
        "SousTotalDe, " & vbNewLine & _
        "SousTotalA, " & vbNewLine & _
        "IncludeInSousTotal," & vbNewLine & _
        "(FKTypeCode IN (1,3,5)) AS NeeToBeBold"
        ' Overwrite only the SelectColumns column of the report; Tables and the other columns are
        ' left as they are.
        My_Enum_Arguments_Type = UpdateRapportCol.SelectColumns
        ' Only SelectColumns changes, so the report's existing Tables value must still define the
        ' aliases GC and GO and supply DeepPrequel, FKTypeCode, IncludeInSousTotal, SousTotalDe
        ' and SousTotalA. The sign flip uses the strict test Code < 5000: code 4999 with
        ' operations summing to 120 shows -120, while code 5000 with the same sum shows 120. Code
        ' 6200 with IncludeInSousTotal false and a sum of 400 gives Amount 400 and AmountST NULL.
        ' The same code with FKTypeCode 3 gives NULL in both, whatever its sum.
        UpdateRapportTable.UpdateTable(My_Enum_Arguments_Default, My_Enum_Arguments_Version, My_Enum_Arguments_Type)

        ' The SommChronFour report receives a whole new Tables value.
        My_Enum_Arguments_Default = "SommChronFour"
        ' A derived table of four UNION ALL branches, aliased GO so the outer report query reads
        ' its columns. Unpaid rows have FKGLInvoicePay NULL and method 5; paid rows have it set
        ' and method other than 5. Each unpaid branch is mirrored by a paid one on the same side
        ' (destination or source). Ageing buckets are measured back from {1}: Current is [{1}-1
        ' month, {1}), 30 is [-2, -1 month), 60 is [-3, -2 months), and 90 is everything older. An
        ' operation dated on or after {1} lands in no bucket but still adds to Amount. UNION ALL
        ' is required so identical rows from different branches are not merged and lost. {2} is
        ' pasted in as a condition, so it must be valid SQL (at least TRUE). {3} is compared to
        ' FKGLGestion.
        My_Enum_Arguments_Version = "(SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount, DatePeriode," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 90Pos," & vbNewLine & _
            "0 AS 90Neg," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0))  AS 60Pos," & vbNewLine & _
            "0 AS 60Neg," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount,0)) AS 30Pos," & vbNewLine & _
            "0 AS 30Neg," & vbNewLine & _
            "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount,0)) AS CurrentPos," & vbNewLine & _
            "0 AS CurrentNeg" & vbNewLine & _
            "FROM GLInvoice AS GI" & vbNewLine & _
            "JOIN GLTransaction AS GT" & vbNewLine & _
            "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbNewLine & _
            "JOIN GLOperation AS GO" & vbNewLine & _
            "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbNewLine & _
            "  AND FKCodeDestination = 0" & vbNewLine & _
            "  AND `FKGLInvoicePay` IS NULL" & vbNewLine & _
            "  AND FKGLPaiementMethod = 5" & vbNewLine & _
            "  AND HisContreEcriture" & vbNewLine & _
            "WHERE GO.FKPourEntityType = 'Fournisseur' AND GI.FKGLGestion = {3} AND {2}" & vbNewLine & _
            "UNION ALL" & vbNewLine & _
            "SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount * -1, DatePeriode," & vbNewLine & _
            "0 AS 90Pos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 90Neg," & vbNewLine & _
            "0 AS 60Pos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 60Neg," & vbNewLine & _
            "0 AS 30Pos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount,0)) AS 30Neg," & vbNewLine & _
            "0 AS CurrentPos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount,0)) AS CurrentNeg" & vbNewLine & _
            "FROM GLInvoice AS GI" & vbNewLine & _
            "JOIN GLTransaction AS GT" & vbNewLine & _
            "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbNewLine & _
            "JOIN GLOperation AS GO" & vbNewLine & _
            "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbNewLine & _
            "  AND FKCodeSource = 0" & vbNewLine & _
            "  AND `FKGLInvoicePay` IS NULL" & vbNewLine & _
            "  AND HisContreEcriture" & vbNewLine & _
            "  AND FKGLPaiementMethod = 5" & vbNewLine & _
            "WHERE GO.FKPourEntityType = 'Fournisseur' AND GI.FKGLGestion = {3} AND {2}" & vbNewLine & _
            "UNION ALL" & vbNewLine & _
            "SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount * -1, DatePeriode," & vbNewLine & _
            "0 AS 90Pos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 90Neg," & vbNewLine & _
            "0  AS 60Pos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 60Neg," & vbNewLine & _
            "0 AS 30Pos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount * -1,0)) AS 30Neg," & vbNewLine & _
            "0 AS CurrentPos," & vbNewLine & _
            "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount * -1,0)) AS CurrentNeg" & vbNewLine & _
            "FROM GLInvoice AS GI" & vbNewLine & _
            "JOIN GLTransaction AS GT" & vbNewLine & _
            "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbNewLine & _
            "JOIN GLOperation AS GO" & vbNewLine & _
            "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbNewLine & _
            "  AND FKCodeSource = 0" & vbNewLine & _
            "  AND `FKGLInvoicePay` IS NOT NULL" & vbNewLine & _
            "  AND FKGLPaiementMethod <> 5" & vbNewLine & _
            "  AND HisContreEcriture" & vbNewLine & _
            "WHERE GO.FKPourEntityType = 'Fournisseur' AND GI.FKGLGestion = {3} AND {2}" & vbNewLine & _
            "UNION ALL" & vbNewLine & _
            "SELECT PKGLOperation,FKPourEntity, PourEntityName, Amount, DatePeriode," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 90Pos," & vbNewLine & _
            "0 AS 90Neg," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 60Pos," & vbNewLine & _
            "0 AS 60Neg," & vbNewLine & _
            "(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount * -1,0)) AS 30Pos," & vbNewLine & _
            "0 AS 30Neg," & vbNewLine & _
            "(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount * -1,0)) AS CurrentPos," & vbNewLine & _
            "0 AS CurrentNeg" & vbNewLine & _
            "FROM GLInvoice AS GI" & vbNewLine & _
            "JOIN GLTransaction AS GT" & vbNewLine & _
            "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbNewLine & _
            "JOIN GLOperation AS GO" & vbNewLine & _
            "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbNewLine & _
            "  AND FKCodeDestination = 0" & vbNewLine & _
            "  AND `FKGLInvoicePay` IS NOT NULL" & vbNewLine & _
            "  AND FKGLPaiementMethod <> 5" & vbNewLine & _
            "  AND HisContreEcriture" & vbNewLine & _
            "WHERE GO.FKPourEntityType = 'Fournisseur' AND GI.FKGLGestion = {3} AND {2}) AS GO"
        ' Replace the Tables column only; the outer select list must keep naming the bucket
        ' columns exactly as aliased here.
        My_Enum_Arguments_Type = UpdateRapportCol.Tables
        ' UNION ALL pairs columns by position, so all four branches must keep the same ten columns
        ' in the same order. The result takes its column names from the first branch, which is why
        ' the unaliased Amount * -1 in the other branches still reaches the outer query as Amount.
        ' Example: an unpaid destination-side operation of 100 dated 45 days before {1} is older
        ' than one month but not older than two. The first branch gives it Amount 100, 30Pos 100
        ' and zero in every other bucket. Dated on {1} itself, it keeps Amount 100 with every
        ' bucket at 0.
        UpdateRapportTable.UpdateTable(My_Enum_Arguments_Default, My_Enum_Arguments_Version, My_Enum_Arguments_Type)

        ' Adds an index named FKFicheClient on NoteAttentions.FKFicheClient.
        G_DBConnection.AddIndexToTable("NoteAttentions", "FKFicheClient", "FKFicheClient")

        '****Ch Name SP_V_BordereauCombineComm Start****
        pRoutine = New Routine
        ' Settings for the combined commercial bordereau procedure.
        pRoutine.ChangeTab = False
        ' Every property of this Routine is filled in before the object is handed to AddToDictio
        ' below. The parameter list and body that follow are plain strings, so the VB compiler
        ' does not check the SQL in them. A mistyped column, alias or quote surfaces only when the
        ' server processes the text.
        pRoutine.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are pasted verbatim into the statement. pWhere, pGroup and pOrder
        ' must carry their own WHERE, GROUP BY and ORDER BY keywords, or be empty strings. A NULL
        ' in any of them makes CONCAT return NULL and the PREPARE fails.
        pRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Both temporary tables are dropped before being created, so a second call on the same
        ' connection does not fail on an existing table. Each keeps the highest DlSequence per
        ' client and policy, which the LEFT JOINs use to pick the latest CommProp, CommCouvertures
        ' and HabiEmplacements rows. The money columns undo join duplication: one operation with
        ' MontantBrut 200 matched by three coverage rows sums to 600, and 600 * 1 / 3 gives back
        ' 200. Prime strips the Flex percentage: Prime 1100 with Flex 10 gives 1000. The CSIO key
        ' is the part of CCV.Code before its first hyphen, so '2837-BIPD' gives '2837'.
        pRoutine.RoutineDefinition = "BEGIN" & vbNewLine & _
            "	DECLARE pRequete TEXT; " & vbNewLine & _
            "	DECLARE pChampsDefault TEXT; " & vbNewLine & _
            "	" & vbNewLine & _
            "	DROP TEMPORARY TABLE IF EXISTS  CommPropMax;  " & vbNewLine & _
            "	CREATE TEMPORARY TABLE CommPropMax (`FKFicheClient` INT(11),  " & vbNewLine & _
            "	`NoPolice` INT(11),  " & vbNewLine & _
            "	`MaxSequence` INT(11),  " & vbNewLine & _
            "	INDEX (`FKFicheClient`, `NoPolice`));  " & vbNewLine & _
            "   " & vbNewLine & _
            "	INSERT INTO CommPropMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   " & vbNewLine & _
            "                      FROM `CommProp`" & vbNewLine & _
            "                      GROUP BY `FKFicheClient`,`NoPolice`);" & vbNewLine & _
            "                      " & vbNewLine & _
            "	DROP TEMPORARY TABLE IF EXISTS  HabiEmplacementMax;  " & vbNewLine & _
            "	CREATE TEMPORARY TABLE HabiEmplacementMax (`FKFicheClient` INT(11),  " & vbNewLine & _
            "	`NoPolice` INT(11),  " & vbNewLine & _
            "	`MaxSequence` INT(11),  " & vbNewLine & _
            "	INDEX (`FKFicheClient`, `NoPolice`));  " & vbNewLine & _
            "   " & vbNewLine & _
            "	INSERT INTO HabiEmplacementMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   " & vbNewLine & _
            "                      FROM `HabiEmplacements`" & vbNewLine & _
            "                      GROUP BY `FKFicheClient`,`NoPolice`);" & vbNewLine & _
            "	" & vbNewLine & _
            "	SET pChampsDefault = ""C.`Rue`," & vbNewLine & _
            "				REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier," & vbNewLine & _
            "				TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier," & vbNewLine & _
            "				TRIM(IFNULL(CC.App,'')) AS AppChantier," & vbNewLine & _
            "				TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier," & vbNewLine & _
            "				TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier," & vbNewLine & _
            "				IFNULL(CA.`Display_EN`,'') AS AffectationEN," & vbNewLine & _
            "				IFNULL(CA.`Display_FR`,'') AS AffectationFR," & vbNewLine & _
            "				IFNULL(CT.`Display_EN`,'') AS TypeChantierEN," & vbNewLine & _
            "				IFNULL(CT.`Display_FR`,'') AS TypeChantierFR," & vbNewLine & _
            "				CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN," & vbNewLine & _
            "				CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR," & vbNewLine & _
            "				P.`NoPolice`, " & vbNewLine & _
            "				TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom," & vbNewLine & _
            "				C.`Ville`," & vbNewLine & _
            "				C.`Province`," & vbNewLine & _
            "				C.`CodePostal`," & vbNewLine & _
            "				CP.`LimParSin`," & vbNewLine & _
            "				CP.`LimParYear`," & vbNewLine & _
            "				CP.`Franchise`," & vbNewLine & _
            "				CP.`NbRepresentant`," & vbNewLine & _
            "				CAST(P.`DateEffective` AS DATE) AS `DateEffective`," & vbNewLine & _
            "				CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`," & vbNewLine & _
            "				(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime," & vbNewLine & _
            "				CP.`Flex`," & vbNewLine & _
            "				CP.`PrimeAnnuel`," & vbNewLine & _
            "				P.PrimeAnnuel AS AnnuelPolice," & vbNewLine & _
            "				SUM(O.`MontantBrut`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantBrut," & vbNewLine & _
            "				SUM(O.`FDMontant` + O.Honoraire) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Frais`," & vbNewLine & _
            "				SUM(O.`MontantTaxe`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantTaxe," & vbNewLine & _
            "				SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Total`," & vbNewLine & _
            "				SUM(O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantComiComp," & vbNewLine & _
            "				SUM(O.`MontantBrut` - O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `PrimeNette`," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.Rue,NULL) AS RueEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.Ville,NULL) AS VilleEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.Province,NULL) AS ProvEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.CPostal, NULL) AS CPEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.DescrAffectation, NULL) AS DescAffectEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.DescrRevetement, NULL) AS DescRevEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.AnneeConst, NULL) AS AnnConstEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.NbEtage, NULL) AS NbEtageEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 1,HE.MontantGlobal, NULL) AS MntGlobalEmp1," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.Rue,NULL) AS RueEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.Ville,NULL) AS VilleEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.Province,NULL) AS ProvEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.CPostal, NULL) AS CPEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.DescrAffectation, NULL) AS DescAffectEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.DescrRevetement, NULL) AS DescRevEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.AnneeConst, NULL) AS AnnConstEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.NbEtage, NULL) AS NbEtageEmp2," & vbNewLine & _
            "				IF(HE.NoEmplacement = 2,HE.MontantGlobal, NULL) AS MntGlobalEmp2," & vbNewLine & _
            "				IF(CCV.`Code` = '2837-BIPD',CCV.`LimitGarantie`,NULL) AS PropDmgLim," & vbNewLine & _
            "				IF(CCV.`Code` = '2840-PersonalAdvertising',CCV.`LimitGarantie`,NULL) AS PersLiability," & vbNewLine & _
            "				IF(CCV.`Code` = '2841-MedicalPayments',CCV.`LimitGarantie`,NULL) AS MedPaym," & vbNewLine & _
            "				IF(CCV.`Code` = '2842-TenantsLegal',CCV.`LimitGarantie`,NULL) AS TTLLim," & vbNewLine & _
            "				IF(CCV.`Code` = '2842-TenantsLegal',CCV.`Franchise`,NULL) TTLFranch," & vbNewLine & _
            "				IF(CCV.`Code` = '2837-BIPD',CCV.`Franchise`,NULL) AS Deductible," & vbNewLine & _
            "				5000000 AS LimABC," & vbNewLine & _
            "				2000000 AS ProdOper," & vbNewLine & _
            "				IF(CCV.`Code` = '2867-QPF6',CCV.`LimitGarantie`,NULL) AS FPQ6," & vbNewLine & _
            "				IF(CCV.`Code` = '2837-BIPD',CCV.`Prime`,NULL) AS CGLPrime," & vbNewLine & _
            "				IF(CCV.`Code` = '2688-ContEquipment',CCV.`Pourcent`,NULL) AS PourEquip," & vbNewLine & _
            "				IF(CCV.`Code` = '2688-ContEquipment',CCV.`LimitGarantie`,NULL) AS LimEquip," & vbNewLine & _
            "				IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescEN`,NULL)  AS DescEquipEN," & vbNewLine & _
            "				IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescFR`,NULL) AS DescEquipFR," & vbNewLine & _
            "				IF(CCV.`Code` = '2688-ContEquipment',CCV.`Franchise`,NULL) AS FranchEquip," & vbNewLine & _
            "				IF(CCV.`Code` = '2688-ContEquipment',CCV.`Prime`,NULL) AS PrimeEquip," & vbNewLine & _
            "				IF(CCV.`Code` = '2689-CET',CCV.`Pourcent`,NULL) AS PourTool," & vbNewLine & _
            "				IF(CCV.`Code` = '2689-CET',CCV.`LimitGarantie`,NULL) AS LimTool," & vbNewLine & _
            "				IF(CCV.`Code` = '2689-CET',CCV.`DescEN`,NULL) AS DescToolEN," & vbNewLine & _
            "				IF(CCV.`Code` = '2689-CET',CCV.`DescFR`,NULL) AS DescToolFR," & vbNewLine & _
            "				IF(CCV.`Code` = '2689-CET',CCV.`Franchise`,NULL) AS FranchTool," & vbNewLine & _
            "				IF(CCV.`Code` = '2689-CET',CCV.`Prime`,NULL) AS PrimeTool," & vbNewLine & _
            "				IF(CCV.`Code` = '2686-Contents',CCV.`Pourcent`,NULL) AS PourContent," & vbNewLine & _
            "				IF(CCV.`Code` = '2686-Contents',CCV.`LimitGarantie`,NULL) AS LimContent," & vbNewLine & _
            "				IF(CCV.`Code` = '2686-Contents',CCV.`DescEN`,NULL) AS DescContentEN," & vbNewLine & _
            "				IF(CCV.`Code` = '2686-Contents',CCV.`DescFR`,NULL) AS DescContentFR," & vbNewLine & _
            "				IF(CCV.`Code` = '2686-Contents',CCV.`Franchise`,NULL) AS FranchContent," & vbNewLine & _
            "				IF(CCV.`Code` = '2686-Contents',CCV.`Prime`,NULL) AS PrimeContent," & vbNewLine & _
            "				IF(CCV.`Code` = '2765-RentalIncome',CCV.`Pourcent`,NULL) AS PourRental," & vbNewLine & _
            "				IF(CCV.`Code` = '2765-RentalIncome',CCV.`LimitGarantie`,NULL) AS LimRental," & vbNewLine & _
            "				IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescEN`,NULL) AS DescRentalEN," & vbNewLine & _
            "				IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescFR`,NULL) AS DescRentalFR," & vbNewLine & _
            "				IF(CCV.`Code` = '2765-RentalIncome',CCV.`Franchise`,NULL) AS FranchRental," & vbNewLine & _
            "				IF(CCV.`Code` = '2765-RentalIncome',CCV.`Prime`,NULL) AS PrimeRental"";" & vbNewLine & _
            "" & vbNewLine & _
            "	SET pRequete = ""FROM Operation AS O" & vbNewLine & _
            "			JOIN CieDetails AS CD" & vbNewLine & _
            "			  ON CD.PKCieDetail = O.FKCie" & vbNewLine & _
            "			JOIN Emetteur AS E" & vbNewLine & _
            "			  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies" & vbNewLine & _
            "			JOIN LstCodeSousCodes AS LCSC" & vbNewLine & _
            "			  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & vbNewLine & _
            "			JOIN Polices AS P" & vbNewLine & _
            "			  ON P.`FKFicheClient` = O.`FKClient`" & vbNewLine & _
            "			  AND P.`PoliceNum` = O.`FkPolice`" & vbNewLine & _
            "			JOIN Clients AS C" & vbNewLine & _
            "			  ON C.`PKClient` = P.`FKAssure`" & vbNewLine & _
            "			LEFT JOIN CommPropMax AS CPM" & vbNewLine & _
            "			  ON CPM.FKFicheClient = P.`FKFicheClient`" & vbNewLine & _
            "			  AND CPM.NoPolice = P.`PoliceNum`" & vbNewLine & _
            "			LEFT JOIN HabiEmplacementMax AS HEM" & vbNewLine & _
            "			  ON HEM.FKFicheClient = P.`FKFicheClient`" & vbNewLine & _
            "			  AND HEM.NoPolice = P.`PoliceNum`" & vbNewLine & _
            "			LEFT JOIN CommProp AS CP" & vbNewLine & _
            "			  ON CP.`FKFicheClient` = P.`FKFicheClient`" & vbNewLine & _
            "			  AND CP.`NoPolice` = P.`PoliceNum`" & vbNewLine & _
            "			  AND CP.`DlSequence` = CPM.MaxSequence" & vbNewLine & _
            "			LEFT JOIN CommChantier AS CC" & vbNewLine & _
            "			  ON CC.`FKFicheClient` = P.`FKFicheClient`" & vbNewLine & _
            "			  AND CC.`NoPolice` = P.`PoliceNum`" & vbNewLine & _
            "			  AND CC.`DlSequence` = IFNULL(CPM.MaxSequence,0)" & vbNewLine & _
            "			LEFT JOIN HabiEmplacements AS HE" & vbNewLine & _
            "			  ON HE.FKFicheClient = P.FKFicheClient" & vbNewLine & _
            "			  AND HE.NoPolice = P.PoliceNum" & vbNewLine & _
            "			  AND HE.DlSequence = HEM.MaxSequence" & vbNewLine & _
            "			LEFT JOIN `CommChantierChoix` AS CA" & vbNewLine & _
            "			  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`" & vbNewLine & _
            "			LEFT JOIN `CommChantierChoix` AS CT" & vbNewLine & _
            "			  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`" & vbNewLine & _
            "			LEFT JOIN `CommChantierChoix` AS CM" & vbNewLine & _
            "			  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`" & vbNewLine & _
            "			LEFT JOIN Employers AS EP" & vbNewLine & _
            "			  ON EP.`PKEmployer` = P.`FKEmployer`" & vbNewLine & _
            "			LEFT JOIN Classes AS CL" & vbNewLine & _
            "			  ON CL.`PKClasse` = P.`FKClasse`" & vbNewLine & _
            "			LEFT JOIN CommCouvertures AS CCV" & vbNewLine & _
            "			  ON CCV.`FKFicheClient` = P.`FKFicheClient`" & vbNewLine & _
            "			  AND CCV.`NoPolice` = P.`PoliceNum`" & vbNewLine & _
            "			  AND CCV.`DlSequence` = CPM.MaxSequence" & vbNewLine & _
            "			LEFT JOIN EvrorenPublic.CodeCSIOXML AS CSIO" & vbNewLine & _
            "			  ON CSIO.PKCodeCSIOXML = SUBSTRING(CCV.`Code`,1,INSTR(CCV.`Code`,'-') -1)" & vbNewLine & _
            "			JOIN `EmetteurGroupe` AS EG " & vbNewLine & _
            "			  ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)"";" & vbNewLine & _
            "	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbNewLine & _
            "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbNewLine & _
            "	END IF; " & vbNewLine & _
            "   " & vbNewLine & _
            "	PREPARE stmt FROM @pRequete; " & vbNewLine & _
            "	EXECUTE stmt; " & vbNewLine & _
            "END"

        ' Registration name for the procedure built above.
        NameStoredProc = "SP_V_BordereauCombineComm"
        ' Hands over the finished bordereau procedure under its name. pRoutine is later pointed at
        ' a new Routine instead of being edited, so the second procedure's assignments do not
        ' change the object passed here. The Tables update for BorderoEmtCombineCom further down
        ' names this same procedure.
        AddToDictio(NameStoredProc, pRoutine)

        ' Here NameStoredProc holds the report Ident and the Default variable holds the value.
        NameStoredProc = "BorderoEmtCombineCom"
        ' An empty value clears the SelectColumns column of BorderoEmtCombineCom.
        My_Enum_Arguments_Default = ""
        ' Both the column and the value are assigned right before this call and again before the
        ' next one. The two BorderoEmtCombineCom updates therefore do not depend on what an
        ' earlier call left in these variables.
        My_Enum_Arguments_Type = UpdateRapportCol.SelectColumns
        ' The argument positions are the same as in the earlier calls, even though the variables
        ' have swapped roles. Passing the variables in the earlier order would instead target a
        ' report whose Ident is the empty string and write BorderoEmtCombineCom as its value.
        UpdateRapportTable.UpdateTable(NameStoredProc, My_Enum_Arguments_Default, My_Enum_Arguments_Type)

        ' Same Ident as the previous call, so both updates land on one Rapports row. After the two
        ' calls, that row's SelectColumns is empty and its Tables holds the procedure name.
        NameStoredProc = "BorderoEmtCombineCom"
        ' The report's Tables column becomes the name of the procedure registered above.
        My_Enum_Arguments_Default = "SP_V_BordereauCombineComm"
        ' The procedure name goes into Tables, not SelectColumns. Writing it into SelectColumns
        ' would overwrite the empty value stored by the previous call and leave Tables unchanged.
        My_Enum_Arguments_Type = UpdateRapportCol.Tables
        UpdateRapportTable.UpdateTable(NameStoredProc, My_Enum_Arguments_Default, My_Enum_Arguments_Type)
        '****CH Name SP_V_BordereauCombineComm END****

        G_DBConnection.addRapport("CommJournalier", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine & _
                        "values('0','CommJournalier','Commission journalier','Commission journalier','Commission journalier','Commission journalier',NULL,NULL,'OP.DateEff,\r\nOP.DatePeriode,\r\nOP.DateEcheance,\r\nO.MontantBrut AS Prime,\r\nLCSC.GroupeDescFR,\r\nLCSC.GroupeDescEN,\r\nOP.FKFicheClient,\r\nOP.FKPolice,\r\n(ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1) AS NbJours,\r\nOP.MontantJournalier,\r\nROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) AS Comish,\r\nIFNULL(E.TauxComHon,0) AS TauxComHon,\r\nROUND(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) * IFNULL(E.TauxComHon,0) / 100,2) AS MontantComHon,\r\nIF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) AS Frais,\r\nIFNULL(E.TauxFD,0) AS TauxFD,\r\nROUND(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) * IFNULL(E.TauxFD,0) / 100,2) AS MontantFrais,\r\nTRIM(CONCAT(TRIM(IFNULL(E.Prenom,\'\')),\' \',TRIM(IFNULL(E.Nom,\'\')))) AS Producteurs,\r\nO.TypePol,\r\nO.NoIARD,\r\nCD.NomLongFR,\r\nCD.NomLongEN','OperFactureMontantParJour AS OP\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = OP.FKEmployerProd\r\nJOIN Operation AS O\r\n  ON O.PkOperation = OP.FKOperation\r\nJOIN CieDetails AS CD\r\n  ON CD.PKCieDetail = O.FKCie\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode\r\nWHERE OP.DatePeriode < \'{1}\'\r\n  AND  OP.DateEcheance > \'{0}\'\r\n  {2}',NULL,NULL,NULL,NULL,'\'\' AS DateEff,\r\n\'\' AS DatePeriode,\r\n\'\' AS DateEcheance,\r\n\'\' AS Prime,\r\n\'\' AS GroupeDescFR,\r\n\'\' AS GroupeDescEN,\r\n\'\' AS FKFicheClient,\r\n\'\' AS FKPolice,\r\n\'\' AS NbJours,\r\n\'\' AS MontantJournalier,\r\nSUM(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2)) AS Comish,\r\n\'\' AS TauxComHon,\r\nSUM(ROUND(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) * IFNULL(E.TauxComHon,0) / 100,2)) AS MontantComHon,\r\nSUM(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0)) AS Frais,\r\n\'\' AS TauxFD,\r\nSUM(ROUND(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) * IFNULL(E.TauxFD,0) / 100,2)) AS MontantFrais,\r\n\'\' AS Producteurs,\r\n\'\' AS TypePol,\r\n\'\' AS NoIARD,\r\n\'\' AS NomLongFR,\r\n\'\' AS NomLongEN',NULL,NULL,NULL,'Date,DatePer,Producteur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule',NULL,NULL,NULL,'O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','FormatDate','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-11-23 09:57:55');")

        ' NbJours counts days inclusively inside the window [{0}, {1}). The end is the day before
        ' DateEcheance, or the day before {1} if the term runs past it. The start is {0} when
        ' DatePeriode is earlier than {0}; it is DateEff when DateEff precedes a DatePeriode
        ' inside the window; otherwise it is DatePeriode. A term covering a 30-day window gives 29
        ' + 1 = 30 days. With MontantJournalier 1.25, Comish = ROUND(30 * 1.25, 2) = 37.50. With
        ' TauxComHon 10, MontantComHon = ROUND(37.50 * 10 / 100, 2) = 3.75. Frais are not
        ' prorated: MontantFD counts in full only when DatePeriode falls inside the window, and is
        ' 0 otherwise.
        G_DBConnection.addRapport("CommJournalier", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine & _
                        "values('0','CommJournalier','Commission journalier','Commission journalier','Commission journalier','Commission journalier',NULL,NULL,'OP.DateEff,\r\nOP.DatePeriode,\r\nOP.DateEcheance,\r\nO.MontantBrut AS Prime,\r\nLCSC.GroupeDescFR,\r\nLCSC.GroupeDescEN,\r\nOP.FKFicheClient,\r\nOP.FKPolice,\r\n(ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1) AS NbJours,\r\nOP.MontantJournalier,\r\nROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) AS Comish,\r\nIFNULL(E.TauxComHon,0) AS TauxComHon,\r\nROUND(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) * IFNULL(E.TauxComHon,0) / 100,2) AS MontantComHon,\r\nIF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) AS Frais,\r\nIFNULL(E.TauxFD,0) AS TauxFD,\r\nROUND(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) * IFNULL(E.TauxFD,0) / 100,2) AS MontantFrais,\r\nTRIM(CONCAT(TRIM(IFNULL(E.Prenom,\'\')),\' \',TRIM(IFNULL(E.Nom,\'\')))) AS Producteurs,\r\nO.TypePol,\r\nO.NoIARD,\r\nCD.NomLongFR,\r\nCD.NomLongEN','OperFactureMontantParJour AS OP\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = OP.FKEmployerProd\r\nJOIN Operation AS O\r\n  ON O.PkOperation = OP.FKOperation\r\nJOIN CieDetails AS CD\r\n  ON CD.PKCieDetail = O.FKCie\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode\r\nWHERE OP.DatePeriode < \'{1}\'\r\n  AND  OP.DateEcheance > \'{0}\'\r\n  {2}',NULL,NULL,NULL,NULL,'\'\' AS DateEff,\r\n\'\' AS DatePeriode,\r\n\'\' AS DateEcheance,\r\n\'\' AS Prime,\r\n\'\' AS GroupeDescFR,\r\n\'\' AS GroupeDescEN,\r\n\'\' AS FKFicheClient,\r\n\'\' AS FKPolice,\r\n\'\' AS NbJours,\r\n\'\' AS MontantJournalier,\r\nSUM(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2)) AS Comish,\r\n\'\' AS TauxComHon,\r\nSUM(ROUND(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) * IFNULL(E.TauxComHon,0) / 100,2)) AS MontantComHon,\r\nSUM(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0)) AS Frais,\r\n\'\' AS TauxFD,\r\nSUM(ROUND(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) * IFNULL(E.TauxFD,0) / 100,2)) AS MontantFrais,\r\n\'\' AS Producteurs,\r\n\'\' AS TypePol,\r\n\'\' AS NoIARD,\r\n\'\' AS NomLongFR,\r\n\'\' AS NomLongEN',NULL,NULL,NULL,'Date,DatePer,Producteur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule',NULL,NULL,NULL,'O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','FormatDate','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-11-23 09:57:55');")
        ' Summary version of the same day-count formulas. It is grouped by producer and
        ' RapportsGroupe and ordered by CustomOrder, so an operation whose code has no
        ' GroupForResultat match drops out of the inner join. TauxComHon and TauxFD are read per
        ' producer, so within one group they carry that producer's single rate.
        G_DBConnection.addRapport("SomCommJournalier", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine & _
                        "values('0','SomCommJournalier','Sommaire commission journalier','Sommaire commission journalier','Sommaire commission journalier','Sommaire commission journalier',NULL,NULL,'RG.DescFR,\r\nRG.DescEN,\r\nE.PKEmployer,\r\nSUM(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2)) AS Comish,\r\nIFNULL(E.TauxComHon,0) AS TauxComHon,\r\nSUM(ROUND(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) * IFNULL(E.TauxComHon,0) / 100,2)) AS MontantComHon,\r\nSUM(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0)) AS Frais,\r\nIFNULL(E.TauxFD,0) AS TauxFD,\r\nSUM(ROUND(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) * IFNULL(E.TauxFD,0) / 100,2)) AS MontantFrais,\r\nTRIM(CONCAT(TRIM(IFNULL(E.Prenom,\'\')),\' \',TRIM(IFNULL(E.Nom,\'\')))) AS Producteurs','OperFactureMontantParJour AS OP\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = OP.FKEmployerProd\r\nJOIN Operation AS O\r\n  ON O.PkOperation = OP.FKOperation\r\nJOIN CieDetails AS CD\r\n  ON CD.PKCieDetail = O.FKCie\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode\r\nJOIN RapportsGroupe as RG\r\n  ON RG.PK = LCSC.GroupForResultat\r\nWHERE OP.DatePeriode < \'{1}\'\r\n  AND  OP.DateEcheance > \'{0}\'\r\n  {2}',NULL,'GROUP BY E.PKEmployer, RG.PK',NULL,'ORDER BY E.PKEmployer,RG.CustomOrder','\'\' AS DescFR,\r\n\'\' AS DescEN,\r\n\'\' AS PKEmployer,\r\nSUM(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2)) AS Comish,\r\n\'\' AS TauxComHon,\r\nSUM(ROUND(ROUND((ABS(DATEDIFF(IF(OP.DateEcheance >= \'{1}\', DATE_ADD(\'{1}\', INTERVAL -1 DAY), DATE_ADD(OP.DateEcheance, INTERVAL -1 DAY)),IF(OP.DateEff < OP.DatePeriode AND OP.DatePeriode >= \'{0}\', OP.DateEff, IF(OP.DatePeriode < \'{0}\', \'{0}\', OP.DatePeriode)))) + 1)* OP.MontantJournalier,2) * IFNULL(E.TauxComHon,0) / 100,2)) AS MontantComHon,\r\nSUM(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0)) AS Frais,\r\n\'\' AS TauxFD,\r\nSUM(ROUND(IF(OP.DatePeriode >= \'{0}\' AND OP.DatePeriode < \'{1}\',OP.MontantFD,0) * IFNULL(E.TauxFD,0) / 100,2)) AS MontantFrais,\r\n\'\' AS Producteurs',NULL,NULL,NULL,'Date,DatePer,Producteur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule',NULL,NULL,NULL,'O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','FormatDate','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-11-27 09:08:48');")

        ' AmountToPay is DECIMAL(12,2), so it holds at most 9,999,999,999.99. InsertDate is filled
        ' by the server when no value is supplied.
        G_DBConnection.CreateTableWhitSql("SinistreCom", "CREATE TABLE `SinistreCom`(  " & vbNewLine & _
        "  `PKSinistreCom` INT(11) NOT NULL AUTO_INCREMENT," & vbNewLine & _
        "  `FKFicheClient` INT(11)," & vbNewLine & _
        "  `FKPolice` INT(11)," & vbNewLine & _
        "  `DlSequence` INT(11)," & vbNewLine & _
        "  `InsertDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP," & vbNewLine & _
        "  `AccidentDate` DATETIME," & vbNewLine & _
        "  `Description` TEXT CHARSET utf8 COLLATE utf8_unicode_ci," & vbNewLine & _
        "  `AmountToPay` DECIMAL(12,2)," & vbNewLine & _
        "  PRIMARY KEY (`PKSinistreCom`)" & vbNewLine & _
        ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' Runs after the table creation because the column is placed AFTER AmountToPay. New and
        ' existing rows get Actif = 1.
        G_DBConnection.AddColumnToTable("SinistreCom", "Actif", "ALTER TABLE `SinistreCom` ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL AFTER `AmountToPay`;", True, "DATABASE()")

        ' The column name passed is UtilisationPour, the first of twelve columns added by this
        ' single ALTER. Each later column is placed AFTER the one added just before it, so they
        ' must stay in this order, and CreatedBy must already exist. Each question is stored as a
        ' Y and an N flag, both defaulting to 0, so "not answered" is kept apart from "no".
        G_DBConnection.AddColumnToTable("HabiEmplacements", "UtilisationPour", "ALTER TABLE `HabiEmplacements`   " & vbNewLine & _
            "  ADD COLUMN `UtilisationPour` SMALLINT(3) NULL AFTER `CreatedBy`," & vbNewLine & _
            "  ADD COLUMN `LiquideInflamableY` TINYINT(1) DEFAULT 0 NULL AFTER `UtilisationPour`," & vbNewLine & _
            "  ADD COLUMN `LiquideInflamableN` TINYINT(1) DEFAULT 0 NULL AFTER `LiquideInflamableY`," & vbNewLine & _
            "  ADD COLUMN `LiquideInflamableComment` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `LiquideInflamableN`," & vbNewLine & _
            "  ADD COLUMN `SoudureY` TINYINT(1) DEFAULT 0 NULL AFTER `LiquideInflamableComment`," & vbNewLine & _
            "  ADD COLUMN `SoudureN` TINYINT(1) DEFAULT 0 NULL AFTER `SoudureY`," & vbNewLine & _
            "  ADD COLUMN `ServerFoodY` TINYINT(1) DEFAULT 0 NULL AFTER `SoudureN`," & vbNewLine & _
            "  ADD COLUMN `ServerFoodN` TINYINT(1) DEFAULT 0 NULL AFTER `ServerFoodY`," & vbNewLine & _
            "  ADD COLUMN `RisqueEnvironantFront` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ServerFoodN`," & vbNewLine & _
            "  ADD COLUMN `RisqueEnvironantBack` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `RisqueEnvironantFront`," & vbNewLine & _
            "  ADD COLUMN `RisqueEnvironantLeft` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `RisqueEnvironantBack`," & vbNewLine & _
            "  ADD COLUMN `RisqueEnvironantRight` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `RisqueEnvironantLeft`;", True, "DATABASE()")

        ' Settings for the location details procedure. It takes the same four verbatim SQL
        ' fragments, with the same rule that none may be NULL.
        pRoutine = New Routine
        ' ChangeTab and RoutineType get the same values as for SP_V_BordereauCombineComm. Because
        ' this is a new object, neither the bordereau body nor its parameter string carries over,
        ' and both are assigned below.
        pRoutine.ChangeTab = False
        pRoutine.RoutineType = e_RoutineType.StoredProc
        ' The FROM part of this procedure defines only the aliases HE and HC. Any pChamps, pWhere,
        ' pGroup or pOrder text a caller passes must refer to columns through those two aliases,
        ' or the prepared statement fails on an unknown table. Default output names use the HE_
        ' and HC_ prefixes, so callers reading results by name depend on those exact aliases.
        pRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' When both flags of a pair are set, the text columns give priority to Y ('Oui'/'Yes');
        ' when neither is set they give ''. HE_NbEtage drops a zero fraction and otherwise keeps
        ' one decimal: 2.0 gives 2, 2.54 gives 2.5. HE_Faqs joins the HabiAvenants descriptions
        ' for the same client, policy, location and sequence with ' / ', and is NULL when there
        ' are none. HE_NbEmplacement counts the locations of the same policy and sequence, this
        ' one included, so it is at least 1. Only creditor number 1 is joined. When there is no
        ' creditor, HC_NomCreancier is NULL while the address columns are ''.
        ' HE_HE_EntrepotInflamComment is the alias callers receive.
        pRoutine.RoutineDefinition = "BEGIN " & vbNewLine & _
            "	DECLARE pRequete TEXT; " & vbNewLine & _
            "	DECLARE pChampsDefault TEXT; " & vbNewLine & _
            "	 " & vbNewLine & _
            "	SET pChampsDefault = ""`HE`.`PKHabiEmplacements` AS `HE_PKHabiEmplacements`, " & vbNewLine & _
            "  `HE`.`FKFicheClient` AS `HE_FKFicheClient`, " & vbNewLine & _
            "  `HE`.`NoClient` AS `HE_NoClient`, " & vbNewLine & _
            "  IF(HE.LiquideInflamableN,'X','') AS HE_EntrepotInflamNX," & vbNewLine & _
            "  IF(HE.LiquideInflamableY,'X','') AS HE_EntrepotInflamYX," & vbNewLine & _
            "  IF(HE.LiquideInflamableY,'Oui',IF(HE.LiquideInflamableN,'Non','')) AS HE_EntrepotInfTextFR," & vbNewLine & _
            "  IF(HE.LiquideInflamableY,'Yes',IF(HE.LiquideInflamableN,'No','')) AS HE_EntrepotInfTextEN," & vbNewLine & _
            "  HE.LiquideInflamableComment AS HE_HE_EntrepotInflamComment," & vbNewLine & _
            "  IF(HE.SoudureN,'X','') AS HE_SoudureNX," & vbNewLine & _
            "  IF(HE.SoudureY,'X','') AS HE_SoudureYX," & vbNewLine & _
            "  IF(HE.SoudureY,'Oui',IF(HE.SoudureN,'Non','')) AS HE_SoudureTextFR," & vbNewLine & _
            "  IF(HE.SoudureY,'Yes',IF(HE.SoudureN,'No','')) AS HE_SoudureTextEN," & vbNewLine & _
            "  IF(HE.ServerFoodN,'X','') AS HE_ServerFoodNX," & vbNewLine & _
            "  IF(HE.ServerFoodY,'X','') AS HE_ServerFoodYX," & vbNewLine & _
            "  IF(HE.ServerFoodY,'Oui',IF(HE.ServerFoodN,'Non','')) AS HE_ServerFoodTextFR," & vbNewLine & _
            "  IF(HE.ServerFoodY,'Yes',IF(HE.ServerFoodN,'No','')) AS HE_ServerFoodTextEN," & vbNewLine & _
            "  HE.UtilisationPour AS HE_PourUtilisation," & vbNewLine & _
            "  HE.RisqueEnvironantFront AS HE_RisqueEnvironantFront," & vbNewLine & _
            "  HE.RisqueEnvironantBack AS HE_RisqueEnvironantBack," & vbNewLine & _
            "  HE.RisqueEnvironantLeft AS HE_RisqueEnvironantLeft," & vbNewLine & _
            "  HE.RisqueEnvironantRight AS HE_RisqueEnvironantRight," & vbNewLine & _
            "  `HE`.`NoPolice` AS `HE_NoPolice`, " & vbNewLine & _
            "  `HE`.`NoEmplacement` AS `HE_NoEmplacement`, " & vbNewLine & _
            "  `HE`.`Rue` AS `HE_Rue`, " & vbNewLine & _
            "  `HE`.`Ville` AS `HE_Ville`, " & vbNewLine & _
            "  `HE`.`CPostal` AS `HE_CPostal`, " & vbNewLine & _
            "  `HE`.`Province` AS `HE_Province`, " & vbNewLine & _
            "  `HE`.`CodeMuni` AS `HE_CodeMuni`, " & vbNewLine & _
            "  `HE`.`Territoire` AS `HE_Territoire`, " & vbNewLine & _
            "  `HE`.`CodeFormule` AS `HE_CodeFormule`, " & vbNewLine & _
            "  `HE`.`DescrFormule` AS `HE_DescrFormule`, " & vbNewLine & _
            "  `HE`.`NoFormule` AS `HE_NoFormule`, " & vbNewLine & _
            "  `HE`.`CodeParc` AS `HE_CodeParc`, " & vbNewLine & _
            "  `HE`.`CodeRevetement` AS `HE_CodeRevetement`, " & vbNewLine & _
            "  `HE`.`DescrRevetement` AS `HE_DescrRevetement`, " & vbNewLine & _
            "  `HE`.`AnneeConst` AS `HE_AnneeConst`, " & vbNewLine & _
            "  `HE`.`AnneeOccDepuis` AS `HE_AnneeOccDepuis`, " & vbNewLine & _
            "  `HE`.`CodeBatiment` AS `HE_CodeBatiment`, " & vbNewLine & _
            "  `HE`.`DescrBatiment` AS `HE_DescrBatiment`, " & vbNewLine & _
            "  `HE`.`CodeAffectation` AS `HE_CodeAffectation`, " & vbNewLine & _
            "  `HE`.`DescrAffectation` AS `HE_DescrAffectation`, " & vbNewLine & _
            "  `HE`.`CodeBF` AS `HE_CodeBF`, " & vbNewLine & _
            "  `HE`.`DescrBF` AS `HE_DescrBF`, " & vbNewLine & _
            "  `HE`.`NbFamille` AS `HE_NbFamille`, " & vbNewLine & _
            "  `HE`.`CodePompier` AS `HE_CodePompier`, " & vbNewLine & _
            "  `HE`.`DescrPompier` AS `HE_DescrPompier`, " & vbNewLine & _
            "  `HE`.`CodeIncendie` AS `HE_CodeIncendie`, " & vbNewLine & _
            "  `HE`.`DescrIncendie` AS `HE_DescrIncendie`, " & vbNewLine & _
            "  `HE`.`CodeVoleur` AS `HE_CodeVoleur`, " & vbNewLine & _
            "  `HE`.`DescrVoleur` AS `HE_DescrVoleur`, " & vbNewLine & _
            "  `HE`.`CodeExtincteur` AS `HE_CodeExtincteur`, " & vbNewLine & _
            "  `HE`.`DescrExtincteur` AS `HE_DescrExtincteur`, " & vbNewLine & _
            "  `HE`.`CodeDetecteur` AS `HE_CodeDetecteur`, " & vbNewLine & _
            "  `HE`.`DescrDetecteur` AS `HE_DescrDetecteur`, " & vbNewLine & _
            "  `HE`.`Extincteur` AS `HE_Extincteur`, " & vbNewLine & _
            "  `HE`.`NbDetecteur` AS `HE_NbDetecteur`, " & vbNewLine & _
            "  `HE`.`AutreSecurite` AS `HE_AutreSecurite`, " & vbNewLine & _
            "  if(round(`HE`.`NbEtage`,0)=`HE`.`NbEtage`,ROUND(`HE`.`NbEtage`,0),round(`HE`.`NbEtage`,1)) AS `HE_NbEtage`, " & vbNewLine & _
            "  `HE`.`RenovElectricite` AS `HE_RenovElectricite`, " & vbNewLine & _
            "  `HE`.`RenovPlomberie` AS `HE_RenovPlomberie`, " & vbNewLine & _
            "  `HE`.`RenovChauffage` AS `HE_RenovChauffage`, " & vbNewLine & _
            "  `HE`.`RenovToiture` AS `HE_RenovToiture`, " & vbNewLine & _
            "  `HE`.`CodeChauffPrinc` AS `HE_CodeChauffPrinc`, " & vbNewLine & _
            "  `HE`.`DescrChauffPrinc` AS `HE_DescrChauffPrinc`, " & vbNewLine & _
            "  `HE`.`CodeEnergiePrinc` AS `HE_CodeEnergiePrinc`, " & vbNewLine & _
            "  `HE`.`DescrEnergiePrinc` AS `HE_DescrEnergiePrinc`, " & vbNewLine & _
            "  `HE`.`ChauffPrincInstPro` AS `HE_ChauffPrincInstPro`, " & vbNewLine & _
            "  `HE`.`CodeChauffSec` AS `HE_CodeChauffSec`, " & vbNewLine & _
            "  `HE`.`DescrChauffSec` AS `HE_DescrChauffSec`, " & vbNewLine & _
            "  `HE`.`CodeEnergieSec` AS `HE_CodeEnergieSec`, " & vbNewLine & _
            "  `HE`.`DescrEnergieSec` AS `HE_DescrEnergieSec`, " & vbNewLine & _
            "  `HE`.`ChauffSecInstPro` AS `HE_ChauffSecInstPro`, " & vbNewLine & _
            "  `HE`.`CombInstPro` AS `HE_CombInstPro`, " & vbNewLine & _
            "  `HE`.`CombQuestJoint` AS `HE_CombQuestJoint`, " & vbNewLine & _
            "  `HE`.`CombApprUCL` AS `HE_CombApprUCL`, " & vbNewLine & _
            "  `HE`.`ReservoirTypeCode` AS `HE_ReservoirTypeCode`, " & vbNewLine & _
            "  `HE`.`ReservoirType` AS `HE_ReservoirType`, " & vbNewLine & _
            "  `HE`.`ReservoirAns` AS `HE_ReservoirAns`, " & vbNewLine & _
            "  `HE`.`ChauffRemarque` AS `HE_ChauffRemarque`, " & vbNewLine & _
            "  `HE`.`CodeSecurite` AS `HE_CodeSecurite`, " & vbNewLine & _
            "  `HE`.`DescrSecurite` AS `HE_DescrSecurite`, " & vbNewLine & _
            "  `HE`.`CodeAmperage` AS `HE_CodeAmperage`, " & vbNewLine & _
            "  `HE`.`DescrAmperage` AS `HE_DescrAmperage`, " & vbNewLine & _
            "  `HE`.`NbBatiment` AS `HE_NbBatiment`, " & vbNewLine & _
            "  `HE`.`Source` AS `HE_Source`, " & vbNewLine & _
            "  `HE`.`Regime` AS `HE_Regime`, " & vbNewLine & _
            "  `HE`.`Franchise` AS `HE_Franchise`, " & vbNewLine & _
            "  `HE`.`MontantGlobal` AS `HE_MontantGlobal`, " & vbNewLine & _
            "  `HE`.`Batiment` AS `HE_Batiment`, " & vbNewLine & _
            "  `HE`.`ValNeufBatiment` AS `HE_ValNeufBatiment`, " & vbNewLine & _
            "  `HE`.`Dependance` AS `HE_Dependance`, " & vbNewLine & _
            "  `HE`.`Contenu` AS `HE_Contenu`, " & vbNewLine & _
            "  `HE`.`ValNeufContenu` AS `HE_ValNeufContenu`, " & vbNewLine & _
            "  `HE`.`FraisSubsistance` AS `HE_FraisSubsistance`, " & vbNewLine & _
            "  `HE`.`RespCivile` AS `HE_RespCivile`, " & vbNewLine & _
            "  `HE`.`FraisMedicaux` AS `HE_FraisMedicaux`, " & vbNewLine & _
            "  `HE`.`DommagesMateriel` AS `HE_DommagesMateriel`, " & vbNewLine & _
            "  `HE`.`Prime` AS `HE_Prime`, " & vbNewLine & _
            "  `HE`.`Surface` AS `HE_Surface`, " & vbNewLine & _
            "  `HE`.`UniteSurface` AS `HE_UniteSurface`, " & vbNewLine & _
            "  `HE`.`CategorieMaison` AS `HE_CategorieMaison`, " & vbNewLine & _
            "  `HE`.`CoutBase` AS `HE_CoutBase`, " & vbNewLine & _
            "  `HE`.`Amenagement` AS `HE_Amenagement`, " & vbNewLine & _
            "  `HE`.`Ajustement` AS `HE_Ajustement`, " & vbNewLine & _
            "  `HE`.`TotalEvaluation` AS `HE_TotalEvaluation`, " & vbNewLine & _
            "  `HE`.`CoutRemplacement` AS `HE_CoutRemplacement`, " & vbNewLine & _
            "  `HE`.`CkEnleveDebris` AS `HE_CkEnleveDebris`, " & vbNewLine & _
            "  `HE`.`EnleveDebris` AS `HE_EnleveDebris`, " & vbNewLine & _
            "  `HE`.`DateEvaluation` AS `HE_DateEvaluation`, " & vbNewLine & _
            "  `HE`.`EvaluerPar` AS `HE_EvaluerPar`, " & vbNewLine & _
            "  `HE`.`BoeckhInclus` AS `HE_BoeckhInclus`, " & vbNewLine & _
            "  `HE`.`CommentEval` AS `HE_CommentEval`, " & vbNewLine & _
            "  `HE`.`EvalJointe` AS `HE_EvalJointe`, " & vbNewLine & _
            "  `HE`.`ProfondeurPiscine` AS `HE_ProfondeurPiscine`, " & vbNewLine & _
            "  `HE`.`LoueTiers` AS `HE_LoueTiers`, " & vbNewLine & _
            "  `HE`.`NbPieceLoue` AS `HE_NbPieceLoue`, " & vbNewLine & _
            "  `HE`.`NbFamilleResp` AS `HE_NbFamilleResp`, " & vbNewLine & _
            "  `HE`.`NbEnfantGarderie` AS `HE_NbEnfantGarderie`, " & vbNewLine & _
            "  `HE`.`NbAnimaux` AS `HE_NbAnimaux`, " & vbNewLine & _
            "  `HE`.`ResBienSup` AS `HE_ResBienSup`, " & vbNewLine & _
            "  `HE`.`Embarcation` AS `HE_Embarcation`, " & vbNewLine & _
            "  `HE`.`NbLogement` AS `HE_NbLogement`, " & vbNewLine & _
            "  `HE`.`UsageComOccas` AS `HE_UsageComOccas`, " & vbNewLine & _
            "  `HE`.`CommerceDansLieu` AS `HE_CommerceDansLieu`, " & vbNewLine & _
            "  `HE`.`ActiviteProf` AS `HE_ActiviteProf`, " & vbNewLine & _
            "  `HE`.`AssureAdd` AS `HE_AssureAdd`, " & vbNewLine & _
            "  `HE`.`BatConstruction` AS `HE_BatConstruction`, " & vbNewLine & _
            "  `HE`.`AutreRespCivile` AS `HE_AutreRespCivile`, " & vbNewLine & _
            "  `HE`.`NbDomestique` AS `HE_NbDomestique`, " & vbNewLine & _
            "  `HE`.`NbDomestInt` AS `HE_NbDomestInt`, " & vbNewLine & _
            "  `HE`.`NbDomestExt` AS `HE_NbDomestExt`, " & vbNewLine & _
            "  `HE`.`NbChauffeur` AS `HE_NbChauffeur`, " & vbNewLine & _
            "  `HE`.`NbDomestOccas` AS `HE_NbDomestOccas`, " & vbNewLine & _
            "  `HE`.`RemTarification` AS `HE_RemTarification`, " & vbNewLine & _
            "  `HE`.`RemRespCivile` AS `HE_RemRespCivile`, " & vbNewLine & _
            "  `HE`.`RemFlottante` AS `HE_RemFlottante`, " & vbNewLine & _
            "  `HE`.`RemBateau` AS `HE_RemBateau`, " & vbNewLine & _
            "  `HE`.`RemSinistre` AS `HE_RemSinistre`, " & vbNewLine & _
            "  `HE`.`NbLogis` AS `HE_NbLogis`, " & vbNewLine & _
            "  `HE`.`Avenant` AS `HE_Avenant`, " & vbNewLine & _
            "  `HE`.`CodeOccPar` AS `HE_CodeOccPar`, " & vbNewLine & _
            "  `HE`.`OccPar` AS `HE_OccPar`, " & vbNewLine & _
            "  `HE`.`CodeFumeur` AS `HE_CodeFumeur`, " & vbNewLine & _
            "  `HE`.`Fumeur` AS `HE_Fumeur`, " & vbNewLine & _
            "  `HE`.`CCredit` AS `HE_CCredit`, " & vbNewLine & _
            "  `HE`.`PrimeRistourne` AS `HE_PrimeRistourne`, " & vbNewLine & _
            "  `HE`.`PrimePage` AS `HE_PrimePage`, " & vbNewLine & _
            "  `HE`.`PrimeTotale` AS `HE_PrimeTotale`, " & vbNewLine & _
            "  `HE`.`Objet` AS `HE_Objet`, " & vbNewLine & _
            "  `HE`.`DateEffPolice` AS `HE_DateEffPolice`, " & vbNewLine & _
            "  `HE`.`DlDate` AS `HE_DlDate`, " & vbNewLine & _
            "  `HE`.`DlSequence` AS `HE_DlSequence`, " & vbNewLine & _
            "  `HE`.`actif` AS `HE_actif`, " & vbNewLine & _
            "  `HE`.`DlRmk` AS `HE_DlRmk`, " & vbNewLine & _
            "  `HE`.`DateInspection` AS `HE_DateInspection`, " & vbNewLine & _
            "  `HE`.`ExtincteurAuto` AS `HE_ExtincteurAuto`, " & vbNewLine & _
            "  (SELECT  " & vbNewLine & _
            "    GROUP_CONCAT(`HB`.`Description` SEPARATOR ' / ') AS `GROUP_CONCAT(``HB``.``DESCRIPTION`` SEPARATOR ' / ')`  " & vbNewLine & _
            "  FROM " & vbNewLine & _
            "    `HabiAvenants` `HB`  " & vbNewLine & _
            "  WHERE ((`HB`.`FKFicheClient` = `HE`.`FKFicheClient`)  " & vbNewLine & _
            "      AND (`HB`.`NoPolice` = `HE`.`NoPolice`)  " & vbNewLine & _
            "      AND (`HB`.`NoEmplacement` = `HE`.`NoEmplacement`)  " & vbNewLine & _
            "      AND (`HE`.`DlSequence` = `HB`.`DlSequence`))  " & vbNewLine & _
            "  GROUP BY `HB`.`FKFicheClient`) AS `HE_Faqs`, " & vbNewLine & _
            "  (SELECT  " & vbNewLine & _
            "    COUNT(*)  " & vbNewLine & _
            "  FROM " & vbNewLine & _
            "    `HabiEmplacements` AS `H`  " & vbNewLine & _
            "  WHERE `H`.`FKFicheClient` = `HE`.`FKFicheClient`  " & vbNewLine & _
            "      AND `H`.`NoPolice` = `HE`.`NoPolice`  " & vbNewLine & _
            "      AND `HE`.`DlSequence` = `H`.`DlSequence`)  AS HE_NbEmplacement," & vbNewLine & _
            "  HC.CrNom AS HC_NomCreancier, " & vbNewLine & _
            "  IFNULL(HC.CrRue,'') AS HC_RueCreancier, " & vbNewLine & _
            "  IFNULL(HC.CrVille,'') AS HC_VilleProvCreancier, " & vbNewLine & _
            "  IFNULL(HC.CrCPostal,'') AS HC_CodePostalCreancier ""; " & vbNewLine & _
            "	 " & vbNewLine & _
            "	SET pRequete = ""FROM `HabiEmplacements` `HE` " & vbNewLine & _
            "			LEFT JOIN HabiCreanciers AS HC " & vbNewLine & _
            "			  ON HC.FKFicheClient = HE.FKFicheClient " & vbNewLine & _
            "			  AND HC.NoPolice = HE.NoPolice " & vbNewLine & _
            "			  AND HC.DLSequence = HE.DLSequence " & vbNewLine & _
            "			  AND HC.NoCreancier = 1 " & vbNewLine & _
            "			  AND HC.NoEmplacement = HE.NoEmplacement ""; " & vbNewLine & _
            "	 " & vbNewLine & _
            "	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbNewLine & _
            "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbNewLine & _
            "          END IF; " & vbNewLine & _
            "           " & vbNewLine & _
            "          PREPARE stmt FROM @pRequete; " & vbNewLine & _
            "	  EXECUTE stmt; " & vbNewLine & _
            "END"
        ' Registration name for the location details procedure.
        NameStoredProc = "SP_V_DetailsEmplacement"
        ' Registers the location details procedure under this name. Unlike the bordereau
        ' procedure, it builds no latest-sequence table. Its result therefore has one row for
        ' every HabiEmplacements row at any DlSequence, joined only to creditor rows numbered 1 of
        ' the same location and sequence. A caller after a single sequence must limit DlSequence
        ' through pWhere.
        AddToDictio(NameStoredProc, pRoutine)
    End Sub

End Module
