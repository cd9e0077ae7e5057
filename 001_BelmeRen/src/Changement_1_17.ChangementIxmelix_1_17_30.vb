Partial Module Changement_1_17

#Region "Nouveau Changement Ixmelix"

    ''' <summary>
    ''' This runs the schema and data changes of this step in sequence. The table creation and the
    ''' option seeding are guarded by existence or count checks, so they run their SQL only once.
    ''' The Financiers UPDATE filters on the old prefix, so running it again changes no row.
    ''' </summary>
    Private Sub ChangementIxmelix_1_17_30()
        'new 2019-08-14
        Dim NomTable As String = "payable_producteur_actuel"
        Dim Query As String = "O.PkOperation, 
O.FKClient AS FKFicheClient, 
O.FkPolice, 
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet, 
Group_CONCAT(Prod.Prenom, ' ', Prod.Nom SEPARATOR ', ') AS Prod_NomComplet, 
Ci.NomCourtFR AS Ci_NomCourtFR, 
O.NoIARD, 
O.FkPolice, 
O.NumOperation, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
LCSC.GroupeDescFR AS LCSC_GroupeDescFR, 
O.DateOp, 
O.DateEff, 
-1 * SUM(ROUND(O.MontantBrut * PP.PartPaye / 100.0,2)) AS MontantBrut, 
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp, 
O.TauxComiProd, 
PP.PartPaye, 
SUM(ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3)) AS TauxResultant, 
-1 * SUM(ROUND(O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0)/ 100.0,2)) AS Commission, 
-1 * SUM(ROUND(O.Hon2Montant * PP.PartPaye / 100.0,2)) AS HonSplit, 
-1 * ROUND(SUM(IFNULL(F.Montant, 0)) * PP.PartPaye / 100.0,2) AS FD, 
-1 * SUM(ROUND(IFNULL(O.Hon2Montant, 0) * PP.PartPaye / 100.0,2)) AS Hon, 
-1 * SUM(ROUND(O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0)/ 100.0,2) + ROUND(IFNULL(O.Hon2Montant, 0) * PP.PartPaye / 100.0,2)) AS Payable, 
-1 * SUM(ROUND(O.MontantBrut * 0.05 * PP.PartPaye / 100.0,2)) AS Commission5Pourcent 
/* 
O.FKClient AS FKFicheClient, 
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
-1 * (O.MontantBrut) AS MontantBrut, 
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp, 
O.TauxComiProd, 
SUM(PP.PartPaye) AS PartPaye, 
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant, 
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission, 
SUM(IFNULL(F.Montant, 0)) AS FD, 
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon, 
-1 * (CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable, 
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent 
*/"

        ' Replaces the select list of the payable_producteur_actuel report. The footer text below
        ' must keep the same column order.
        UpdateRapportTable.UpdateTable(NomTable, Query, UpdateRapportCol.SelectColumns)
        ' Query is reused for each report text, so each UpdateTable call must run before Query is
        ' reassigned. The select list above is already stored when this line runs. Setting
        ' NomTable again, even to the same value, keeps each text paired with its own report name.
        NomTable = "payable_producteur_actuel"
        ' Footer row for the same report. It lists the columns in the same order as the select
        ' list, with '' where no total is shown. Here MontantBrut, FD and Hon sum the unrounded
        ' shares. TauxResultant sums the rounded rates of every share, so it is a total of rates,
        ' not a rate.
        Query = "'' AS PkOperation, 
'' AS FKFicheClient, 
'' AS FkPolice, 
'' AS Cli_NomComplet, 
'' AS Prod_NomComplet, 
'' AS Ci_NomCourtFR, 
'' AS NoIARD, 
'' AS FkPolice, 
'' AS NumOperation, 
'' AS Cl_DescCourtFR, 
'' AS LCSC_GroupeDescFR, 
'' AS DateOp, 
'' AS DateEff, 
SUM(-1 * (O.MontantBrut * PP.PartPaye / 100.0)) AS MontantBrut, 
'' AS TauxComiComp, 
'' AS TauxComiProd, 
'' AS PartPaye, 
SUM(ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3)) AS TauxResultant, 
-1 * SUM(ROUND(O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0)/ 100.0,2)) AS Commission, 
-1 * SUM(ROUND(O.Hon2Montant * PP.PartPaye / 100.0,2)) AS HonSplit, 
-1 * SUM(IFNULL(F.Montant, 0) * PP.PartPaye / 100.0) AS FD, 
-1 * SUM(IFNULL(O.Hon2Montant, 0) * PP.PartPaye / 100.0) AS Hon, 
-1 * (SUM(ROUND(O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100) * (PP.PartPaye / 100) / 100,2) + IFNULL(O.Hon2Montant, 0) * PP.PartPaye / 100.0)) AS Payable, 
-1 * SUM(ROUND(O.MontantBrut * 0.05 * PP.PartPaye / 100.0,2)) AS Commission5Pourcent 
/* 
'' AS FKFicheClient, 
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
-1 * (SUM(O.MontantBrut)) AS MontantBrut, 
'' AS TauxComiComp, 
'' AS TauxComiProd, 
'' AS PartPaye, 
'' AS TauxResultant, 
SUM(IFNULL(F.Montant, 0)) AS FD, 
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission, 
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon, 
-1 * (SUM(CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)))) AS Payable, 
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent 
*/"
        ' Stores the footer row built above for the same report.
        UpdateRapportTable.UpdateTable(NomTable, Query, UpdateRapportCol.FooterSum)

        'new 2019-08-14
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Financiers SET ConfigSimplePin=REPLACE(ConfigSimplePin,'https://simplepin.com/api/;','https://simplepin.com/api/v2;') WHERE ConfigSimplePin LIKE 'https://simplepin.com/api/;%';")

        'new 2019-08-25
        If Not G_DBConnection.TableExist("FicheClientRefRajout2019", "DATABASE()") Then
            ' For each fiche whose Reference is now '', the inner query keeps only its latest
            ' matching log row, found by MAX(PKLog) after a cut-off time. The +13 skips
            ' 'Reference' plus the four characters CR, LF, tab and '-' that MySQL reads from
            ' \r\n\t-, so j1 is the text between that marker and the next '\r\n\t-'. A row is kept
            ' only when j1 is non-empty and a second segment, taken after the next marker, is
            ' empty. The UPDATE then writes j1 back into Reference. The table stays after the
            ' copy, and its existence stops both statements from running again, even if the UPDATE
            ' failed.
            G_DBConnection.ExecuteNonQueryDistant("CREATE TABLE FicheClientRefRajout2019 AS  
SELECT  
	FC.PKFicheClient, 
	L.PKLog, 
	FC.Reference, 
	SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13,INSTR(	SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')-1) AS j1 
--	instr(L.Description,'Reference\r\n\t-') as S, 
--	substr(L.Description,INSTR(L.Description,'Reference\r\n\t-')) as st, 
--	SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13) as un, 
--	SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13,INSTR(	SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')-1) AS j1, 
--	instr(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-') as st2, 
--	substr(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13), INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')+4) AS deux, 
--	INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13+INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')+4),'\r\n') AS st2, 
--	SUBSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13), INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')+4,INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13+INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')+4),'\r\n')) AS j2, 
--	 L.*  
FROM `LogUsers` AS L  
INNER JOIN 
( 
	SELECT  
	MAX(PKLog) AS PKLog,FKFiche 
	FROM `LogUsers` AS L  
		INNER JOIN FicheClient AS FC ON L.FKFiche=FC.PKFicheClient 
	WHERE  
		L.Description LIKE '%Reference\r\n\t-%' AND  
		L.TimeLog >='2019-01-01' AND 
		FC.Reference='' 
	GROUP BY L.FKFiche 
) AS LM USING (PKLog,FKFiche) 
INNER JOIN FicheClient AS FC ON L.FKFiche=FC.PKFicheClient 
WHERE  
	SUBSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13), INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')+4,INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13+INSTR(SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')+4),'\r\n')) = '' AND  
	SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13,INSTR(	SUBSTR(L.Description,INSTR(L.Description,'Reference\r\n\t-')+13),'\r\n\t-')-1)<>'' 
; 
UPDATE FicheClient AS FC INNER JOIN FicheClientRefRajout2019 AS RF ON FC.PKFicheClient = RF.PKFicheClient SET FC.Reference=RF.j1;")
        End If
        'new 2019-08-25
        G_DBConnection.addRapport("resultatDetail", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','resultatDetail','Résultat détail','Résultat détail','Détail des polices selon le groupement résultat','Détail des polices selon le groupement résultat','FKFicheClient,NomClient,CodeModule,NbContrat,MtPrimeAnn,MtCommer,MtPerso,MtAutre,NbCommer,NbPerso,NbAutre,GCommer,GPerso,GAutre,CDCommer,CDPerso,CDAutre,SPCommer,SPPerso,SPAutre,PourMtCommer,PourMtPerso,PourMtAutre,PourNbCommer,PourNbPerso,PourNbAutre',NULL,'FKFicheClient,NomClient,CodeModule,NbContrat,MtPrimeAnn,MtCommer,MtPerso,MtAutre,NbCommer,NbPerso,NbAutre,GCommer,GPerso,GAutre,CDCommer,CDPerso,CDAutre,SPCommer,SPPerso,SPAutre,PourMtCommer,PourMtPerso,PourMtAutre,PourNbCommer,PourNbPerso,PourNbAutre','(SELECT \r\n	Dta.*,\r\n	ROUND(MtCommer/MtPrimeAnn*100.0,2) AS PourMtCommer,\r\n	ROUND(MtPerso/MtPrimeAnn*100.0,2) AS PourMtPerso,\r\n	ROUND(MtAutre/MtPrimeAnn*100.0,2) AS PourMtAutre,\r\n	ROUND(NbCommer/NbContrat*100.0,2) AS PourNbCommer,\r\n	ROUND(NbPerso/NbContrat*100.0,2) AS PourNbPerso,\r\n	ROUND(NbAutre/NbContrat*100.0,2) AS PourNbAutre\r\nFROM \r\n(\r\nSELECT \r\n	P.`FKFicheClient`,\r\n	TRIM(CONCAT(C.`Prenom`,\' \',C.`Nom`)) AS NomClient,\r\n	M.CodeModule,\r\n	COUNT(P.`PKPolice`) AS NbContrat,\r\n	-- sum(P.`Montant`) as MtPrime,\r\n	SUM(P.`PrimeAnnuel`) AS MtPrimeAnn,\r\n	SUM(IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat`= 8,P.`PrimeAnnuel`,0)) AS MtCommer,\r\n	SUM(IF(G.`GroupeRapportResultat` = 9 OR G.`GroupeRapportResultat`= 10,P.`PrimeAnnuel`,0)) AS MtPerso,\r\n	SUM(IF(G.`GroupeRapportResultat` <> 7 AND G.`GroupeRapportResultat` <>8 AND G.`GroupeRapportResultat` <> 9 AND G.`GroupeRapportResultat` <>10,P.`PrimeAnnuel`,0)) AS MtAutre,\r\n	SUM(IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat`= 8,1,0)) AS NbCommer,\r\n	SUM(IF(G.`GroupeRapportResultat` = 9 OR G.`GroupeRapportResultat`= 10,1,0)) AS NbPerso,\r\n	SUM(IF(G.`GroupeRapportResultat` <> 7 AND G.`GroupeRapportResultat` <>8 AND G.`GroupeRapportResultat` <> 9 AND G.`GroupeRapportResultat` <>10,1,0)) AS NbAutre,\r\n\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat`= 8,G.`DescCourtFR`,NULL) SEPARATOR \', \') AS GCommer,\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` = 9 OR G.`GroupeRapportResultat`= 10,G.`DescCourtFR`,NULL) SEPARATOR \', \') AS GPerso,\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` <> 7 AND G.`GroupeRapportResultat` <>8 AND G.`GroupeRapportResultat` <> 9 AND G.`GroupeRapportResultat` <>10,G.`DescCourtFR`,NULL) SEPARATOR \', \') AS GAutre,\r\n\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat`= 8,CD.`NomMoyenFR`,NULL) SEPARATOR \', \') AS CDCommer,\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` = 9 OR G.`GroupeRapportResultat`= 10,CD.`NomMoyenFR`,NULL) SEPARATOR \', \') AS CDPerso,\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` <> 7 AND G.`GroupeRapportResultat` <>8 AND G.`GroupeRapportResultat` <> 9 AND G.`GroupeRapportResultat` <>10,CD.`NomMoyenFR`,NULL) SEPARATOR \', \') AS CDAutre,\r\n\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat`= 8,SP.`NomLongFR`,NULL) SEPARATOR \', \') AS SPCommer,\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` = 9 OR G.`GroupeRapportResultat`= 10,SP.`NomLongFR`,NULL) SEPARATOR \', \') AS SPPerso,\r\n	GROUP_CONCAT(DISTINCT IF(G.`GroupeRapportResultat` <> 7 AND G.`GroupeRapportResultat` <>8 AND G.`GroupeRapportResultat` <> 9 AND G.`GroupeRapportResultat` <>10,SP.`NomLongFR`,NULL) SEPARATOR \', \') AS SPAutre\r\n	\r\nFROM Polices AS P \r\n	LEFT JOIN Genres AS G ON P.`FKGenre`= G.`PKGenre`\r\n	LEFT JOIN CieDetails AS CD ON P.`FKCie`= CD.`PKCieDetail`\r\n	LEFT JOIN Clients AS C ON P.`FKClient` = C.`PKClient`\r\n	LEFT JOIN `lstStatusPolice` AS SP ON P.`FKStatusPolice` = SP.`PKStatusPolice`\r\n	LEFT JOIN Modules AS M ON P.FKModule = M.PKModule\r\nWHERE NOT P.`FKStatusPolice` IN (1,5,2) {0}\r\nGROUP BY P.`FKFicheClient`\r\n) AS Dta) AS Info','',NULL,NULL,'',NULL,NULL,NULL,NULL,'Date,DateEch,DateEff,Producteur,TypePol,Module,Succursale','ChampDateEffName','Evroren',NULL,'P.FKSuccursales','P.FKModule','P.DateEffective','P.DateEcheance',NULL,NULL,'P.FKEmployer',NULL,NULL,NULL,NULL,NULL,'P.FKCie','P.FKGenre',NULL,NULL,NULL,NULL,'1','WhereFormatAnd','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-08-23 13:43:34');")

        'new 2019-09-03
        G_DBConnection.AlterColumnToTable("EmployesPreference",
                                          "FicheClientAvecRemarqueClient",
                                          "TINYINT(2)",
                                       "ALTER TABLE `EmployesPreference` CHANGE `FicheClientAvecRemarqueClient` `FicheClientAvecRemarqueClient` TINYINT (2) DEFAULT 0 NULL;",
                                          False)
        ' The three display options are inserted only when no row of this group exists. The codes
        ' 0, 1 and 2 are the values stored in EmployesPreference.FicheClientAvecRemarqueClient,
        ' and its DEFAULT 0 matches the "Ne pas afficher" code. The three INSERTs go in one call.
        ' If only some of them succeed, the count is already at least 1, so a later run does not
        ' add the missing ones.
        If G_DBConnection.GetDataScalar("SELECT COUNT(Groupe) FROM `EvrorenPublic`.`CodeNonCSIO` WHERE Groupe = 'FicheClientAvecRemarqueClient';", 0) < 1 Then
            ' Each code carries both a French and an English description, so the option list can
            ' be shown in either language.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `EvrorenPublic`.`CodeNonCSIO` (`Groupe`,`Code`,`DescFR`,`DescEN`,UpdateDate) VALUES ('FicheClientAvecRemarqueClient','0','Ne pas afficher','Do not display','2019-09-12 10:00:00');INSERT INTO `EvrorenPublic`.`CodeNonCSIO` (`Groupe`,`Code`,`DescFR`,`DescEN`,UpdateDate) VALUES ('FicheClientAvecRemarqueClient','1','Afficher une ligne','Display one line','2019-09-12 10:00:00');INSERT INTO `EvrorenPublic`.`CodeNonCSIO` (`Groupe`,`Code`,`DescFR`,`DescEN`,UpdateDate) VALUES ('FicheClientAvecRemarqueClient','2','Afficher deux lignes','Display two lines','2019-09-12 10:00:00');")
        End If

        'new 2019-10-03
        G_DBConnection.AddColumnToTable("Employers", "EmailPersonalise", "ALTER TABLE `Employers` ADD COLUMN `EmailPersonalise` TINYINT (1) DEFAULT 0 NULL;UPDATE Employers SET EmailPersonalise = (SELECT AccesEmailCustomizer FROM Licences LIMIT 1);", False, "DATABASE()")

        'new 2019-10-15
        G_DBConnection.AddColumnToTable("Employers", "DuplicataEnProp", "ALTER TABLE `Employers` ADD COLUMN `DuplicataEnProp` TINYINT (1) DEFAULT 0 NULL AFTER `EmailPersonalise`, ADD COLUMN `DeplacerEnProp` TINYINT (1) DEFAULT 0 NULL AFTER `DuplicataEnProp`;", False, "DATABASE()")

        'new 2019-10-22
        NomTable = "AjustGroupe"
        ' Reference is split at the marker '\ Commentaire'. In the Visual Basic string it is
        ' written '\\', which the MySQL literal reduces to one backslash. Ref is the trimmed text
        ' before the marker, or the whole Reference when the marker is absent. Commentaire starts
        ' one character before the marker, has '\ Commentaire:' removed and is trimmed. For
        ' example, 'Frais X \ Commentaire: note' gives Ref 'Frais X' and Commentaire 'note'.
        ' Without a marker, the start is LENGTH+1, which gives ''. Ref is also the key matched
        ' against RefAjustement in the Tables text, so both copies of this expression must stay
        ' identical. NeeToBeBold is false on detail rows and true on the total rows added by the
        ' UNION.
        Query = "O.FKClient,  
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ', TRIM(IFNULL(C.Nom,'')))) AS NomClient, 
O.FKPolice, 
IFNULL(RA.`PKRefAjustement`,0) AS Ordre, 
TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) AS Ref,  
TRIM(REPLACE(TRIM(SUBSTRING(O.`Reference`,IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)+1))),'\\ Commentaire:','')) AS Commentaire, 
O.`MontantBrut`,  
O.`MontantTaxe`,  
O.Honoraire,  
O.`FDMontant`,  
O.`MontantBrut`+O.`MontantTaxe`+O.Honoraire+O.`FDMontant` as Total,  
(1=0) AS NeeToBeBold "
        ' Replaces the select list of AjustGroupe. The Tables text below must keep the same twelve
        ' columns in the same order.
        UpdateRapportTable.UpdateTable(NomTable, Query, UpdateRapportCol.SelectColumns)
        NomTable = "AjustGroupe"
        ' This text goes after FROM in the report's SELECT, so each UNION ALL branch must return
        ' the same twelve columns in the same order as the select list. Each branch repeats the
        ' same reference split, and each has its own ({0}) placeholder, so all four receive the
        ' same filter and the totals cover the same operations as the detail rows. Ordre positions
        ' the extra rows when sorted on it. For a group whose PKRefAjustement is 4, the details
        ' sit at 4, the group total at 4.5, a blank separator at 4.75, and the next group starts
        ' at 5. References with no RefAjustement match use 0, 0.5 and 0.75. The grand total uses
        ' 99999999 so it sorts after every group. It has no GROUP BY, so it yields one row even
        ' when nothing matches: the count is 0 and the sums are NULL. In the total rows, FKPolice
        ' carries COUNT(*). An operation whose reference matches more than one RefAjustement row,
        ' through DescFR or DescEN, appears once per match and counts in each total.
        Query = "Operation AS O  
LEFT JOIN `RefAjustement` AS RA  
 ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
 OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
JOIN FicheClient AS FC  
  ON FC.PKFicheClient = O.FKClient  
LEFT JOIN Clients AS C  
  ON C.PKClient = FC.FKClient  
WHERE O.`Code` = 'J'   
AND ({0})  
UNION ALL  
SELECT NULL AS FKClient,   
'' AS NomClient,  
COUNT(*) AS FKPolice,  
IFNULL(RA.`PKRefAjustement`,0) +0.5 AS Ordre,  
'Total: ' AS Ref,   
'' AS Commentaire,  
SUM(O.`MontantBrut`),   
SUM(O.`MontantTaxe`),   
SUM(O.Honoraire),   
SUM(O.`FDMontant`),   
SUM(O.`MontantBrut`)+SUM(O.`MontantTaxe`)+SUM(O.Honoraire)+SUM(O.`FDMontant`) AS Total,   
(1=1) AS NeeToBeBold  
FROM Operation AS O  
LEFT JOIN `RefAjustement` AS RA  
 ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
 OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
WHERE O.`Code` = 'J'   
AND ({0})  
GROUP BY Ordre  
UNION ALL  
SELECT NULL AS FKClient,   
'' AS NomClient,  
COUNT(*) AS FKPolice,  
99999999 AS Ordre,  
'G Total: ' AS Ref,   
'' AS Commentaire,  
SUM(O.`MontantBrut`),   
SUM(O.`MontantTaxe`),   
SUM(O.Honoraire),   
SUM(O.`FDMontant`),   
SUM(O.`MontantBrut`)+SUM(O.`MontantTaxe`)+SUM(O.Honoraire)+SUM(O.`FDMontant`) AS Total,   
(1=1) AS NeeToBeBold  
FROM Operation AS O  
LEFT JOIN `RefAjustement` AS RA  
 ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
 OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
WHERE O.`Code` = 'J'  
AND ({0})  
UNION ALL  
SELECT NULL AS FKClient,   
'' AS NomClient,  
NULL AS FKPolice,  
IFNULL(RA.`PKRefAjustement`,0) +0.75 AS Ordre,  
'' AS Ref,   
'' AS Commentaire,  
NULL,   
NULL,   
NULL,   
NULL,   
NULL,   
(1=0) AS NeeToBeBold  
FROM Operation AS O  
LEFT JOIN `RefAjustement` AS RA  
 ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
 OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))  
WHERE O.`Code` = 'J'   
AND ({0})  
GROUP BY Ordre"
        ' Stores the FROM text, with its UNION branches, for AjustGroupe. Its four {0}
        ' placeholders all receive the same filter.
        UpdateRapportTable.UpdateTable(NomTable, Query, UpdateRapportCol.Tables)

        'new 2019-11-30
        G_DBConnection.AddColumnToTable("EmployesPreference",
                                        "IntegTelephone",
                                        "ALTER TABLE `EmployesPreference` ADD COLUMN `IntegTelephone` TINYINT (2) DEFAULT 0 NULL AFTER `FCFullScreen`;",
                                        True,
                                        "DATABASE()")
        ' Each call passes the same name for both the index name and the column argument.
        G_DBConnection.AddIndexToTable("EmployerLog", "B2B2CPoste", "B2B2CPoste")
        ' FilesSansPapier gets one single-column index for each call, on Created here and on
        ' B2B2CUniqueId on the next line, rather than one index over both. Each index serves only
        ' lookups or sorts led by its own column.
        G_DBConnection.AddIndexToTable("FilesSansPapier", "Created", "Created")
        ' The index name repeats its column name, so the two FilesSansPapier indexes get different
        ' names.
        G_DBConnection.AddIndexToTable("FilesSansPapier", "B2B2CUniqueId", "B2B2CUniqueId")
        ' AFTER `B2B2CHideInsideCalls` makes this ALTER fail when that column is missing from
        ' Licences, so that column must be added first.
        G_DBConnection.AddColumnToTable("Licences", "TransferAppelSansCommentaire", "ALTER TABLE `Licences` ADD COLUMN `TransferAppelSansCommentaire` TINYINT (1) DEFAULT 0 NULL AFTER `B2B2CHideInsideCalls`;", False, "DATABASE()")

        ' NomTable is set again before each footer, so both language footers go to Taxe_encais,
        ' and Query is overwritten after each store. Each full row has ten cells, one for each
        ' type on the second line. Counting from 0, `4` and `5` are the two Execute cells right
        ' after the Expression cell; counting from 1, `4` would be the Expression itself. In a
        ' single-rate row those two cells use the same filter as cell 2, so a 9% Auto sum of 1000
        ' fills both cells and the expression shows 2000. The Total autre row leaves its label
        ' cells 1 and 6 empty.
        NomTable = "Taxe_encais"
        ' The footer text has three parts. The first line is the layout keyword. The second line
        ' gives one cell type per position. Each following line is a footer row of pipe-separated
        ' cells that match those types by position. Non-taxable rows fill only their first three
        ' cells. An Execute cell is "aggregate;filter": the aggregate is applied to the report
        ' rows that satisfy the filter after the semicolon. The Expression cell yields 0 when
        ' either `4` or `5` is 0, and their sum otherwise. For example, 1200 and 800 give 2000,
        ' while 1200 and 0 give 0. In the combined 5% + 9% rows, the two Execute cells that follow
        ' the expression are the 5% and 9% sums, or the 9% and 5% sums in the insurance row. The
        ' non-taxable rows filter only on Cl_DescCourtFR and do not filter on Tax = 'Cabinet'.
        Query = "Fixe 
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute|Texte|Execute  
Total Auto 9 %|(c)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'  
Total Auto 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'  
Total Auto 5% + 9%|(c+ )|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel +   réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'  
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'  
Total Ass. (habi et comm) 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'  
Total Assurance 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'  
Total Assurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel +   réel)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'  
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'  
Total autre||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|Autre réel|SUM(MontantReelReel) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'  
Total TAXE|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'|(b réel +d) réel |SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet' "

        ' Stores the French summary footer of Taxe_encais.
        UpdateRapportTable.UpdateTable(NomTable, Query, UpdateRapportCol.FooterResumeFR)

        ' NomTable is set again so the English text is stored for the same Taxe_encais report,
        ' under FooterResumeEN where the French text used FooterResumeFR. Only the first cell of
        ' each row is translated. The short tags such as (c) or (b+d), and the other Texte cells,
        ' stay as they are in the French footer. Every filter, aggregate and expression is
        ' identical, so both footers give the same numbers.
        NomTable = "Taxe_encais"
        ' This is the English footer. It must keep the same rows, cell count and cell types as the
        ' French footer above. Only the labels change: the filters still compare Cl_DescCourtFR
        ' with 'Auto', because they match stored data, not the display language.
        Query = "Fixe 
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute|Texte|Execute  
Total Car 9 %|(c)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'  
Total Car 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'  
Total Car 5% + 9%|(c+ )|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel +   réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'  
Total not taxable Car ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'  
Total Ins. (pers et comm) 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'  
Total Insurance 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'  
Total Insurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel +   réel)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'  
Total not taxable Insurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'  
Total Other||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|Autre réel|SUM(MontantReelReel) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'  
Total TAXE|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'|(b réel +d) réel |SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet' "

        ' Stores the English summary footer. It must stay row-for-row aligned with the French
        ' footer.
        UpdateRapportTable.UpdateTable(NomTable, Query, UpdateRapportCol.FooterResumeEN)


        'Optimisation Vue FicheClientDetail
        Dim tmpSP As Routine
        ' Routine is used without New, which works only because it is a structure; a class
        ' variable here would be Nothing.
        tmpSP.ChangeTab = False
        ' Registered as a stored procedure, which allows PREPARE and EXECUTE in the body.
        tmpSP.RoutineType = e_RoutineType.StoredProc
        ' The parameter list must match, by position, the four names the body uses: pWhere,
        ' pOrder, pChamps and pGroup. The body concatenates them in the order pChamps, pWhere,
        ' pGroup, pOrder, not in the declared order.
        tmpSP.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' In the Visual Basic string each doubled quote becomes one quote, so MySQL sees
        ' double-quoted literals, and the IF test compares against an empty string. The body adds
        ' no keywords, so callers pass whole clauses. For example, pChamps '', pWhere 'WHERE
        ' FC.PKFicheClient = 12', pGroup '' and pOrder '' return the default columns for fiche 12.
        ' A NULL argument makes CONCAT return NULL, which PREPARE cannot run. PREPARE takes a
        ' literal or a user variable, not a local one, which is why the text goes through
        ' @pRequete. The Con join adds one row per client whose FKRelIndividu is 3.
        ' CLI_CodeBancaire pads 42 to '00042'.
        tmpSP.RoutineDefinition = "BEGIN 
 DECLARE pRequete TEXT; 
 DECLARE pChampsDefault TEXT; 
  
 SET pChampsDefault =""`FC`.`PKFicheClient`                                                                    AS `FC_PKFicheClient`, 
       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`, 
       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`, 
       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`, 
       `FC`.`FKModule`                                                                                         AS `FC_FKModule`, 
       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`, 
       `FC`.`FKClient`                                                                                         AS `FC_FKClient`, 
       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`, 
       `FC`.`Reference`                                                                                        AS `FC_Reference`, 
       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`, 
       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`, 
       `FC`.`Interet`                                                                                          AS `FC_Interet`, 
       `FC`.`HonProf`                                                                                          AS `FC_HonProf`, 
       `FC`.`TPA`                                                                                              AS `FC_TPA`, 
       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`, 
	   TRIM(CONCAT(TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,''))))                                   AS Nom_Conj, 
	   TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Cli_Conj_NomComplet, 
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescFR,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescFR,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletFR, 
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescEN,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescEN,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletEN, 
	   CONCAT(`S`.`Code`,LPAD(FC.PKFicheClient,5,'0')) 														   AS CLI_CodeBancaireSuc, 
	   LPAD(FC.PKFicheClient,5,'0') 																		   AS CLI_CodeBancaire, 
       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescEN`, 
              (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`, 
       `C`.`PKClient`                                                                                          AS `Cli_PKClient`, 
       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`, 
       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`, 
       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`, 
       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`, 
       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`, 
       `C`.`Nom`                                                                                               AS `Cli_Nom`, 
       `C`.`Prenom`                                                                                            AS `Cli_Prenom`, 
       TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ', TRIM(IFNULL(C.Nom,''))))                                    AS `Cli_NomComplet`, 
       `C`.`TelCell`                                                                                           AS `Cli_TelCell`, 
       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`, 
       `C`.`Telephone`                                                                                         AS `Cli_Telephone`, 
       `C`.`Sexe`                                                                                              AS `Cli_Sexe`, 
       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`, 
       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`, 
       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`, 
       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`, 
       LOWER(CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinF`, 
       LOWER(CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinA`, 
       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`, 
       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`, 
       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`, 
       LOWER(`datedlk`(`C`.`DateNaissance`, 0))                                                                AS `Cli_DateNaissanceMinFR`, 
       LOWER(`datedlk`(`C`.`DateNaissance`, 1))                                                                AS `Cli_DateNaissanceMinEN`, 
       `C`.`Occupation`                                                                                        AS `Cli_Occupation`, 
       `C`.`Employeur`                                                                                         AS `Cli_Employeur`, 
       `C`.`Adresse`                                                                                           AS `Cli_Adresse`, 
       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                                      AS `Cli_Rue`, 
       `C`.`App`                                                                                               AS `Cli_App`, 
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`, 
       `C`.`Ville`                                                                                             AS `Cli_Ville`, 
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`, 
       `C`.`Province`                                                                                          AS `Cli_Province`, 
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`, 
	   TRIM(CONCAT(TRIM(IFNULL(`C`.`RueSec`,'')),' ',TRIM(IFNULL(`C`.`AppSec`,''))))                            AS `Cli_RueSec`, 
       IFNULL(`C`.`AppSec`,'')                                                                                 AS `Cli_AppSec`, 
       IFNULL(`C`.`RueSec`,'')                                                                                 AS `Cli_RueSansAppSec`, 
       IFNULL(`C`.`VilleSec`,'')                                                                               AS `Cli_VilleSec`, 
       IFNULL(`C`.`CodePostalSec`,'')                                                                          AS `Cli_CodePostalSec`, 
       IFNULL(`C`.`ProvinceSec`,'')                                                                            AS `Cli_ProvinceSec`, 
       TRIM(CONCAT(TRIM(IFNULL(`C`.`VilleSec`,'')),' ',TRIM(IFNULL(`C`.`ProvinceSec`,''))))                    AS `Cli_VilleProvSec`, 
	    `C`.`Pays`                                                                                              AS `Cli_Pays`, 
       `C`.`Courriel`                                                                                          AS `Cli_Courriel`, 
       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`, 
       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`, 
       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`, 
       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`, 
       `C`.`Contrat`                                                                                           AS `Cli_Contrat`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`, 
       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`, 
       `C`.`Annule`                                                                                            AS `Cli_Annule`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`, 
       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`, 
       `C`.`Consentement`                                                                                      AS `Cli_Consentement`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`, 
       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`, 
       `C`.`AttDe`                                                                                             AS `Cli_AttDe`, 
       `C`.`ProprioActio`                                                                                      AS `Cli_ProActio`, 
       `C`.`Remarque`                                                                                          AS `Cli_Remarque`, 
       `A`.`PKClient`                                                                                          AS `ASS_PKClient`, 
       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`, 
       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`, 
       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`, 
       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`, 
       `A`.`Nom`                                                                                               AS `ASS_Nom`,        
       `A`.`Prenom`                                                                                            AS `ASS_Prenom`, 
       `A`.`TelCell`                                                                                           AS `ASS_TelCell`, 
       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`, 
       `A`.`Telephone`                                                                                         AS `ASS_Telephone`, 
       `A`.`Sexe`                                                                                              AS `ASS_Sexe`, 
       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`, 
       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`, 
       `A`.`Occupation`                                                                                        AS `ASS_Occupation`, 
       `A`.`Employeur`                                                                                         AS `ASS_Employeur`, 
       `A`.`Adresse`                                                                                           AS `ASS_Adresse`, 
       `A`.`Rue`                                                                                               AS `ASS_Rue`, 
       `A`.`App`                                                                                               AS `ASS_App`, 
       `A`.`Ville`                                                                                             AS `ASS_Ville`, 
       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`, 
       `A`.`Province`                                                                                          AS `ASS_Province`, 
       `A`.`Pays`                                                                                              AS `ASS_Pays`, 
       `A`.`Courriel`                                                                                          AS `ASS_Courriel`, 
       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`, 
       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`, 
       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`, 
       `A`.`Contrat`                                                                                           AS `ASS_Contrat`, 
       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`, 
       `A`.`Annule`                                                                                            AS `ASS_Annule`, 
       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`, 
       `A`.`Consentement`                                                                                      AS `ASS_Consentement`, 
       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`, 
       `A`.`AttDe`                                                                                             AS `ASS_AttDe`, 
       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`, 
       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`, 
       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`, 
       `E`.`Prenom`                                                                                            AS `E_Prenom`, 
       `E`.`Nom`                                                                                               AS `E_Nom`, 
       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`, 
       `E`.`Image`                                                                                             AS `E_Image`, 
       `E`.`Langue`                                                                                            AS `E_Langue`, 
       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`, 
       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`, 
       `E`.`Email`                                                                                             AS `E_Email`, 
       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`, 
       `M`.`PkModule`                                                                                          AS `M_PkModule`, 
       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`, 
       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`, 
       `M`.`CodeModule`                                                                                        AS `M_CodeModule`, 
       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`, 
       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`, 
       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`, 
       `S`.`ID`                                                                                                AS `Suc_ID`, 
       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`, 
       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`, 
       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`, 
       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`, 
       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`, 
       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,   
       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,   
       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`, 
       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`, 
       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`, 
       `S`.`TelFax`                                                                                            AS `Suc_TelFax`, 
       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`, 
       `S`.`Courriel`                                                                                          AS `Suc_Courriel`, 
       `S`.`Website`                                                                                           AS `Suc_Website`, 
       `S`.`Code`                                                                                              AS `Suc_Code`, 
       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`, 
       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`, 
       `Cab`.`ID`                                                                                              AS `Cab_ID`, 
       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`, 
       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`, 
       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`, 
       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`, 
       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`, 
       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`, 
       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`, 
       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`, 
       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`, 
       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`, 
       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`, 
       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`, 
       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`, 
       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`, 
       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`, 
       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`, 
       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`, 
       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`, 
       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`, 
       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`, 
       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`, 
       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`, 
       `Cat`.`Code`                                                                                            AS `Cat_Code`, 
       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`, 
       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`, 
       `Cat`.`System`                                                                                          AS `Cat_System`, 
       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`, 
       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`, 
       `Cat`.`Active`                                                                                          AS `Cat_Active`, 
       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`, 
       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`, 
       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`, 
       `Profil`.`Code`                                                                                         AS `Profil_Code`, 
       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`, 
       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`, 
       `Profil`.`System`                                                                                       AS `Profil_System`, 
       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`, 
       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`, 
       `Profil`.`Active`                                                                                       AS `Profil_Active`, 
       `Langue`.`Code`                                                                                         AS `Langue_Code`, 
       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR, 
       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN, 
       (SELECT COUNT(0) AS `COUNT(*)` 
        FROM   `FilesSansPapier` `FSP` 
        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` ) 
                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` ) 
                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` ) 
                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`, 
       IF(( (SELECT COUNT(0) AS `COUNT(*)` 
             FROM   `FilesSansPapier` `FSP` 
             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` ) 
                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` ) 
                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` ) 
                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`, 
       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint` 
        FROM   `Clients` `Rel` 
        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` ) 
                 AND ( `Rel`.`FKRelIndividu` = 3 ) ) 
        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`, 
       (SELECT GROUP_CONCAT(DISTINCT TRIM(CONCAT(CliT.Prenom, ' ', CliT.Nom)) SEPARATOR ' & ') FROM Clients AS CliT WHERE CliT.Active AND CliT.FKFicheClient=FC_PKFicheClient GROUP BY CliT.FKFicheClient)  AS `Cli_ToutClient`""; 
         
        SET pRequete = ""FROM   `FicheClient` `FC` 
                        LEFT JOIN `Clients` `C` 
                          ON `FC`.`FKClient` = `C`.`PKClient` 
						LEFT JOIN `Clients` `A` 
						  ON `FC`.`FKAssure` = `A`.`PKClient` 
						LEFT JOIN `Clients` AS Con 
						  ON FC.PKFicheClient = Con.FKFicheClient 
						  AND Con.FKRelIndividu = 3 
						LEFT JOIN `Employers` `E` 
						  ON `E`.`PKEmployer` = `FC`.`FKEmploye` 
						LEFT JOIN `Modules` `M` 
						  ON `M`.`PkModule` = `FC`.`FKModule` 
						LEFT JOIN `Succursales` `S` 
						  ON `S`.`ID` = `FC`.`FKSucc` 
						LEFT JOIN `Cabinets` `Cab` 
						  ON `Cab`.`ID` = `FC`.`FKCabinet` 
						LEFT JOIN `LstProffession` `P_Cli` 
						  ON `P_Cli`.`PKProfession` = `C`.`Occupation` 
						LEFT JOIN `LstSalutation` `Sa_Cli` 
						  ON `Sa_Cli`.`Code` = `C`.`CodeSalut` 
						LEFT JOIN `LstSalutation` `Sa_Con` 
						  ON `Sa_Con`.`Code` = `Con`.`CodeSalut` 
						LEFT JOIN `LstStatut` `St_Cli` 
						  ON `St_Cli`.`Code` = `C`.`CodeStatut` 
						LEFT JOIN `Langues` `Langue` 
						  ON `FC`.`FKLangue` = `Langue`.`PKLangue` 
						LEFT JOIN `Employers` `Owner` 
						  ON `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`) 
						LEFT JOIN `Categories` `Cat` 
						  ON `Cat`.`PKCategorie` = `FC`.`FKCategorie` 
						LEFT JOIN `Profils` `Profil` 
						  ON `Profil`.`PKProfil` = `FC`.`FKProfil` 
						LEFT JOIN `Solicitation` Sol 
						  ON Sol.PKSolicitation = FC.`Solicitation`""; 
                    
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        END IF; 
           
  PREPARE stmt FROM @pRequete; 
  EXECUTE stmt; 
END"
        ' The stored procedure is registered under this name. The report and form code that calls
        ' SP_V_FicheClientDetail depends on this name and on the column aliases of the default
        ' list.
        AddToDictio("SP_V_FicheClientDetail", tmpSP)

    End Sub

#End Region

End Module
