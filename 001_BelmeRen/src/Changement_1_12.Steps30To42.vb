Partial Public Module Changement_1_12

    ''' <summary>
    ''' Two independent steps: the resultat report's footer is rewritten, then
    ''' EmployerFicheClientFavoris gains Commentaire. In the footer, MoyCom follows the same pattern
    ''' as MoyPrime, so Sum(Com) 150 over Sum(trns) 4 shows 37.50. The ALTER places Commentaire
    ''' after FKFicheClientID, so that column must already exist in the table or MySQL rejects the
    ''' statement.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_30()
        ' Entries without ';' are plain column names; the others give a name, then the footer
        ' expression. Example: Sum(Prime) 1000 over Sum(trns) 4 gives MoyPrime 250.00, and
        ' Sum(Com) 150 gives ComPour 15.00. A zero divisor yields NULL.
        UpdateRapportTable.UpdateTable("resultat", "trns,MoyPrime;Sum(Prime) / Sum(trns) * 1.00,Prime,MoyCom;Sum(Com) / Sum(trns) * 1.00,Com,ComPour;Sum(Com) / Sum(Prime) * 100.00,Hon", UpdateRapportCol.FooterSum)

        'Demande #830
        G_DBConnection.AddColumnToTable("EmployerFicheClientFavoris", "Commentaire", "ALTER TABLE `EmployerFicheClientFavoris` ADD COLUMN `Commentaire` VARCHAR(50) NULL AFTER `FKFicheClientID`;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Runs the Zenmelia changes of step 35 before the Ixmelix ones. The two parts touch different
    ''' tables and reports: payable_producteur and TachesAQui on one side, and EmployesPreference,
    ''' Payable_Ass, SuccursaleLogo and Operation on the other. Swapping them changes no result.
    ''' </summary>
    Private Sub Changement_1_12_35()
        ChangementZenmelia_1_12_35()
        ChangementIxmelix_1_12_35()
    End Sub

    ''' <summary>
    ''' Rewrites both the row select list and the footer of payable_producteur, then adds
    ''' TachesAQui.Visionne. In the rows, CommissionCabinet is MontantComiComp minus Commission.
    ''' Payable adds Commission, the summed F.Montant and the first of Hon1, Hon2 and Hon3 whose
    ''' type is 2, so Commission 45.00 with FD 10 and Hon1Type 2 at 20 gives 75.00. Recevable is 0
    ''' for TypePol 'D'; otherwise 1000 gross, 90 tax, 10 fees, Hon1 20, Hon2 5 and commission 45
    ''' give 1070. Payable and Recevable compare the rate with ABS(MontantComiComp), Commission with
    ''' MontantComiComp, and Recevable has no HisCIME branch.
    ''' </summary>
    Private Sub ChangementZenmelia_1_12_35()
        ' Commission rule: with Ci.HisCIME the stored MontantComiProd is used. Otherwise, if the
        ' company rate equals the stored company amount, that amount is used; if not, it is
        ' MontantBrut times the rate / 100. The result is then scaled by TauxComiProd and
        ' PartPaye. NewTauxComiComp replaces TauxComiComp when it is not NULL. Example: 1000 gross
        ' at 15 %, producer 60 %, part 50 % gives 150 × 0.6 × 0.5 = 45.00.
        UpdateRapportTable.UpdateTable("payable_producteur", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,
IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,
IFNULL(FCA.Montant, 0) AS FDCabinet,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IFNULL(O.Hon2Montant, 0) AS Hon,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable", UpdateRapportCol.SelectColumns)


        ' The footer blanks text columns with '' and sums the row formulas above. Any change to a
        ' formula in the select list has to be repeated here.
        UpdateRapportTable.UpdateTable("payable_producteur", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IFNULL(O.Hon2Montant, 0)) AS Hon,
SUM(MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,
SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,
SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,
SUM(ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable", UpdateRapportCol.FooterSum)


        ' Assignments for tasks due before today or archived are marked as viewed. Newer ones keep
        ' the default 0.
        G_DBConnection.AddColumnToTable("TachesAQui", "Visionne", "ALTER TABLE `TachesAQui` ADD COLUMN `Visionne` TINYINT(1) DEFAULT 0  NULL AFTER `UpdateDate`; UPDATE TachesAQui AS TAQ JOIN Taches AS T ON T.PkTache = TAQ.FkTache SET TAQ.Visionne = TRUE WHERE T.DatePour < DATE(NOW()) OR T.ArchiveTache <> 0;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Adds a preference flag, narrows the Payable_Ass filter, widens the SuccursaleLogo enum and
    ''' rewrites some Operation codes; each step stands alone. Under the new filter, an operation
    ''' passes when its code group has GroupFacture 1, its Code is not DIV and any of the eight
    ''' amounts is nonzero. An operation with only FDMontantTaxe 5 is kept, and one with all eight
    ''' at zero is dropped. A NULL amount makes its own test NULL rather than true, so it never
    ''' keeps a row by itself.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_35()
        ' FacturationAvecTache goes after ChiffreNegatifEntreParenthese, which must already be in
        ' EmployesPreference or MySQL rejects the ALTER. Existing rows receive the default b'0'.
        G_DBConnection.AddColumnToTable("EmployesPreference", "FacturationAvecTache", "ALTER TABLE `EmployesPreference` ADD COLUMN `FacturationAvecTache` BIT(1) DEFAULT b'0' NULL AFTER `ChiffreNegatifEntreParenthese`;", True, "DATABASE()")

        ' corrigé DEMANDE #846
        UpdateRapportTable.UpdateTable("Payable_Ass", "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND (VMTF.MtFDCie <> 0 or `O`.`MontantBrut` <> 0 OR `O`.`MontantTaxe` <> 0 OR O.Honoraire <> 0 OR `O`.`FDMontant` <> 0 OR O.FDMontantTaxe <> 0 OR O.MontantComiProd <> 0 OR O.MontantComiComp <> 0)", UpdateRapportCol.Where)
        ' The new list must still contain every value already stored. Under strict mode MySQL
        ' rejects the ALTER otherwise; without strict mode, those values are blanked.
        G_DBConnection.AlterColumnToTable("SuccursaleLogo", "LogoType", "ENUM('Facture','EtatDeCompte','Etiquette','CarteRose','FactFilligramme','Facture2','EtatDeCompteFilligramme')", "ALTER TABLE `SuccursaleLogo` CHANGE `LogoType` `LogoType` ENUM('Facture','EtatDeCompte','Etiquette','CarteRose','FactFilligramme','Facture2','EtatDeCompteFilligramme') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL;", False)

        ' Rows end with a non-NULL FKCodeSousCode, so a rerun matches nothing. Inner joins on
        ' FKCodeSousCode, like the Debalance report's, drop rows where it is NULL.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET `Code`='R',FKCodeSousCode=10 WHERE FKCodeSousCode IS NULL AND `Code`='N' AND `SousCode`='R';")
    End Sub

    ''' <summary>
    ''' Step 41 runs the Zenmelia part first, then the Ixmelix part. The Zenmelia part handles the
    ''' Debalance report and DroitUtilisateurs; the Ixmelix part handles the MoisAnnee report, its
    ''' procedure and Employers.
    ''' </summary>
    Private Sub Changement_1_12_41()
        ChangementZenmelia_1_12_41()
        ChangementIxmelix_1_12_41()

    End Sub

    ''' <summary>
    ''' Adds the Debalance report once, then the D_PutMeAsProd right. In the inserted row, Where
    ''' holds a bare condition, while GroupBy and Having carry their own keywords. SoldePrime and
    ''' SoldeTaxe count an operation only when TypePol is 'A' or its code group has GroupEncaisser
    ''' set; SoldeHon and SoldeFrais count every operation. Rows are grouped by client and policy,
    ''' and Annule is true only when FKStatusPolice is 2.
    ''' </summary>
    Private Sub ChangementZenmelia_1_12_41()
        ' The count check keeps a rerun from inserting a second Debalance report.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'Debalance'", 1) = 0 Then
            ' Lists policies whose four balances add up to zero without all being zero, such as
            ' SoldePrime 100 with SoldeTaxe -100. Codes ACP and PRE are left out.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','Debalance','Solde débalancé','Solde débalancé','Solde débalancé','Solde débalancé','FkClient,FkPolice,NoPolice,Annule,NomAssure,NomProducteur,SoldePrime,SoldeTaxe,SoldeHon,SoldeFrais','FkClient,FkPolice,NoPolice,Annule,NomAssure,NomProducteur,SoldePrime,SoldeTaxe,SoldeHon,SoldeFrais','O.FkClient, \r\nO.FkPolice, \r\nP.NoPolice, \r\nIF(P.FKStatusPolice = 2,TRUE,FALSE) AS Annule, \r\nTRIM(CONCAT(TRIM(IFNULL(C.Prenom,\'\')), \' \', TRIM(IFNULL(C.Nom,\'\')))) AS NomAssure, \r\nTRIM(CONCAT(TRIM(IFNULL(E.Prenom,\'\')), \' \', TRIM(IFNULL(E.Nom,\'\')))) AS NomProducteur, \r\nSUM(IF(TypePol = \'A\' OR LCSC.GroupEncaisser,`MontantBrut`,0)) AS SoldePrime, \r\nSUM(IF(TypePol = \'A\' OR LCSC.GroupEncaisser,`MontantTaxe`,0)) AS SoldeTaxe, \r\nSUM(O.`Honoraire`) AS SoldeHon, \r\nSUM(`FDMontant`) AS SoldeFrais','Operation AS O\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = P.FKEmployer\r\nJOIN Clients AS C\r\n  ON P.FKAssure = C.PKClient','O.`Code` NOT IN (\'ACP\',\'PRE\')','GROUP BY FkClient,FkPolice','HAVING SoldePrime+SoldeTaxe+SoldeHon+SoldeFrais = 0 AND (SoldePrime <> 0 OR SoldeTaxe <> 0 OR SoldeHon<>0 OR SoldeFrais<>0)',NULL,NULL,NULL,NULL,NULL,'','ChampDateOpName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','P.DateEcheance','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-06-16 15:42:31');")
        End If
        ' Runs whether or not the report was inserted. D_PutMeAsProd is placed after
        ' D_Envoyer_TAF, so that column must exist in DroitUtilisateurs for the ALTER to succeed.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_PutMeAsProd", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_PutMeAsProd` TINYINT(1) DEFAULT 0  NULL AFTER `D_Envoyer_TAF`;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Describes the stored procedure SP_V_RapportMoisAnnee and registers it. Then it points the
    ''' MoisAnnee report at it and adds the JappixUser and JappixPwd columns. The procedure is
    ''' registered before the report is made to name it.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_41()
        ' A new Routine is filled in the With block only to describe the procedure, then passed to
        ' AddToDictio with its name.
        Dim pRoutine As New Routine
        With pRoutine
            .ChangeTab = False
            ' In the body, tempMoisAnnee is copied to tempMoisAnnee2 because MySQL cannot open the
            ' same temporary table twice in one query. N is the current year and B, matched on
            ' B.AnneePour = N.Annee, is the year before. Each Pour column is ROUND(N / B * 100, 2)
            ' - 100, so 1200 of premiums in 2015 against 1000 in 2014 gives 20.00. The first year
            ' has no B row, and a zero B value divides to NULL; IFNULL turns both into 0.
            .RoutineType = e_RoutineType.StoredProc
            ' A blank or space-only pChamps selects the default list. Any other value replaces the
            ' whole list and must use the temporary table's column names as they stand, such as
            ' N.JanvierCommisison. A NULL pChamps takes the ELSE branch, where CONCAT yields NULL.
            ' Both joins are LEFT JOINs, so pWhere may test LCSC and FC columns, and operations
            ' without a match still count unless pWhere drops them. A NULL DatePeriode yields a
            ' row with a NULL Annee.
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
            ' Builds one row per calendar year of O.DatePeriode: a yearly total plus a premium and
            ' a commission sum for each month. pWhere is pasted right after the joins and before
            ' GROUP BY, so it must carry its own WHERE keyword; an empty pWhere covers every
            ' operation.
            .RoutineDefinition = "BEGIN

DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
DROP TABLE IF EXISTS tempMoisAnnee;
SET @pTempTable = CONCAT(""CREATE TEMPORARY TABLE tempMoisAnnee
			SELECT
			YEAR(O.DatePeriode) AS Annee,YEAR(O.DatePeriode)+1 AS AnneePour,
			SUM(O.MontantBrut) AS TotalPrime, SUM(O.MontantComiComp) AS TotalCommission,
			SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantBrut,0)) AS JanvierPrime, 
			SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantComiComp,0)) AS JanvierCommisison,
			SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantBrut,0)) AS FevrierPrime,
			SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantComiComp,0)) AS FevrierCommission,
			SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantBrut,0)) AS MarsPrime,
			SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantComiComp,0)) AS MarsCommission,
			SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantBrut,0)) AS AvrilPrime,
			SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantComiComp,0)) AS AvrilCommission,
			SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantBrut,0)) AS MaiPrime,
			SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantComiComp,0)) AS MaiCommission,
			SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantBrut,0)) AS JuinPrime,
			SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantComiComp,0)) AS JuinCommission,
			SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantBrut,0)) AS JuilletPrime,
			SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantComiComp,0)) AS JuilletCommission,
			SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantBrut,0)) AS AoutPrime,
			SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantComiComp,0)) AS AoutCommission,
			SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantBrut,0)) AS SeptembrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantComiComp,0)) AS SeptembreCommission,
			SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantBrut,0)) AS OctobrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantComiComp,0)) AS OctobreCommission,
			SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantBrut,0)) AS NovembrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantComiComp,0)) AS NovembreCommission,
			SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantBrut,0)) AS DecembrePrime,
			SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantComiComp,0)) AS DecembreCommission
			FROM
			Operation AS O 
			LEFT JOIN LstCodeSousCodes AS LCSC 
			  ON LCSC.PKCodeSousCode = O.FKCodeSousCode 
			LEFT JOIN FicheClient AS FC 
			  ON FC.PKFicheClient = O.FKClient
			"", pWhere ,"" 
			GROUP BY YEAR(O.DatePeriode);"");
	PREPARE stmt FROM @pTempTable;
	EXECUTE stmt;				
DROP TABLE IF EXISTS tempMoisAnnee2;
CREATE TEMPORARY TABLE tempMoisAnnee2 AS SELECT * FROM tempMoisAnnee;

SET pChampsDefault = ""N.Annee,
			N.TotalPrime, 
			N.TotalCommission,
			IFNULL(ROUND(N.TotalPrime/B.TotalPrime*100,2)-100,0) AS PourTotalPrime,
			IFNULL(ROUND(N.TotalCommission/B.TotalCommission*100,2)-100,0) AS PourTotalCommission,
			N.JanvierPrime, 
			N.JanvierCommisison,
			IFNULL(ROUND(N.JanvierPrime/B.JanvierPrime*100,2)-100,0) AS PourJanvierPrime,
			IFNULL(ROUND(N.JanvierCommisison/B.JanvierCommisison*100,2)-100,0) AS PourJanvierCommission,
			N.FevrierPrime,
			N.FevrierCommission,
			IFNULL(ROUND(N.FevrierPrime/B.FevrierPrime*100,2)-100,0) AS PourFevrierPrime,
			IFNULL(ROUND(N.FevrierCommission/B.FevrierCommission*100,2)-100,0) AS PourFevrierCommission,
			N.MarsPrime,
			N.MarsCommission,
			IFNULL(ROUND(N.MarsPrime/B.MarsPrime*100,2)-100,0) AS PourMarsPrime,
			IFNULL(ROUND(N.MarsCommission/B.MarsCommission*100,2)-100,0) AS PourMarsCommission,
			N.AvrilPrime,
			N.AvrilCommission,
			IFNULL(ROUND(N.AvrilPrime/B.AvrilPrime*100,2)-100,0) AS PourAvrilPrime,
			IFNULL(ROUND(N.AvrilCommission/B.AvrilCommission*100,2)-100,0) AS PourAvrilCommission,
			N.MaiPrime,
			N.MaiCommission,
			IFNULL(ROUND(N.MaiPrime/B.MaiPrime*100,2)-100,0) AS PourMaiPrime,
			IFNULL(ROUND(N.MaiCommission/B.MaiCommission*100,2)-100,0) AS PourMaiCommission,
			N.JuinPrime,
			N.JuinCommission,
			IFNULL(ROUND(N.JuinPrime/B.JuinPrime*100,2)-100,0) AS PourJuinPrime,
			IFNULL(ROUND(N.JuinCommission/B.JuinCommission*100,2)-100,0) AS PourJuinCommission,
			N.JuilletPrime,
			N.JuilletCommission,
			IFNULL(ROUND(N.JuilletPrime/B.JuilletPrime*100,2)-100,0) AS PourJuilletPrime,
			IFNULL(ROUND(N.JuilletCommission/B.JuilletCommission*100,2)-100,0) AS PourJuilletCommission,
			N.AoutPrime,
			N.AoutCommission,
			IFNULL(ROUND(N.AoutPrime/B.AoutPrime*100,2)-100,0) AS PourAoutPrime,
			IFNULL(ROUND(N.AoutCommission/B.AoutCommission*100,2)-100,0) AS PourAoutCommission,
			N.SeptembrePrime,
			N.SeptembreCommission,
			IFNULL(ROUND(N.SeptembrePrime/B.SeptembrePrime*100,2)-100,0) AS PourSeptembrePrime,
			IFNULL(ROUND(N.SeptembreCommission/B.SeptembreCommission*100,2)-100,0) AS PourSeptembreCommission,
			N.OctobrePrime,
			N.OctobreCommission,
			IFNULL(ROUND(N.OctobrePrime/B.OctobrePrime*100,2)-100,0) AS PourOctobrePrime,
			IFNULL(ROUND(N.OctobreCommission/B.OctobreCommission*100,2)-100,0) AS PourOctobreCommission,
			N.NovembrePrime,
			N.NovembreCommission,
			IFNULL(ROUND(N.NovembrePrime/B.NovembrePrime*100,2)-100,0) AS PourNovembrePrime,
			IFNULL(ROUND(N.NovembreCommission/B.NovembreCommission*100,2)-100,0) AS PourNovembreCommission,
			N.DecembrePrime,
			N.DecembreCommission,
			IFNULL(ROUND(N.DecembrePrime/B.DecembrePrime*100,2)-100,0) AS PourDecembrePrime,
			IFNULL(ROUND(N.DecembreCommission/B.DecembreCommission*100,2)-100,0) AS PourDecembreCommission "";

	SET pRequete = "" FROM tempMoisAnnee AS N
			LEFT JOIN tempMoisAnnee2 AS B ON N.Annee=B.AnneePour ORDER BY N.Annee"";

	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete);
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete);
	END IF;

	PREPARE stmt FROM @pRequete;

	EXECUTE stmt;	
END"
        End With

        ' The name given here is the same one the MoisAnnee report's Tables entry receives below,
        ' and the two must stay in step.
        AddToDictio("SP_V_RapportMoisAnnee", pRoutine)

        ' The MoisAnnee report's Tables entry now names the procedure, and its select list and
        ' group-by are emptied.
        UpdateRapportTable.UpdateTable("MoisAnnee", "", UpdateRapportCol.SelectColumns)
        UpdateRapportTable.UpdateTable("MoisAnnee", "SP_V_RapportMoisAnnee", UpdateRapportCol.Tables)
        ' Grouping by YEAR(O.DatePeriode) happens inside the procedure, so the report keeps no
        ' group-by of its own.
        UpdateRapportTable.UpdateTable("MoisAnnee", "", UpdateRapportCol.GroupBy)

        ' JappixPwd is added in the same statement and is not named as a column to check.
        G_DBConnection.AddColumnToTable("Employers", "JappixUser", "ALTER TABLE `Employers` ADD COLUMN `JappixUser` VARCHAR(50) NULL, ADD COLUMN `JappixPwd` VARCHAR(50) NULL;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Runs step 42: the Zenmelia part first, then the Ixmelix part.
    ''' </summary>
    Private Sub Changement_1_12_42()
        ChangementZenmelia_1_12_42()
        ChangementIxmelix_1_12_42()
    End Sub

    ''' <summary>
    ''' Holds no steps, so step 42 changes nothing on the Zenmelia side.
    ''' </summary>
    Private Sub ChangementZenmelia_1_12_42()
    End Sub
End Module
