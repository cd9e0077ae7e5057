''' <summary>
''' Applies one batch of database changes through the shared G_DBConnection object and the
''' UpdateRapportTable helper. The steps are: reset out-of-range dates in CodeCSIO, insert five
''' report definitions into the Rapports table, build and register a late-payment stored procedure,
''' then rewrite chosen fields of existing report definitions. Everything runs in one private
''' routine, and its steps execute in order. The later UpdateTable calls on the four
''' promoter-commission reports reshape the definitions inserted just before them: they move the
''' filters from the Where field into the Tables text and switch the default date to the operation
''' date.
''' </summary>
Module Changement_1_17
    ''' <summary>
    ''' Runs each change as a separate statement or helper call, with no transaction or error
    ''' handling here. Order matters for the four promoter-commission reports. addRapport supplies
    ''' their first definition, and the UpdateTable calls further down then empty Where, change the
    ''' date fields, and replace SelectColumns and Tables. If those updates were moved above the
    ''' inserts, they would act before the reports exist.
    ''' </summary>
    Private Sub ChangementIxmelix_1_17_40()
        ' Sets UpdateDate in the public CodeCSIO table to NULL wherever it is earlier than the
        ' cutoff in the WHERE clause, so readers of that column see either NULL or a date from the
        ' cutoff on. Rows whose UpdateDate is already NULL are not touched, because the comparison
        ' yields NULL for them.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE EvrorenPublic.CodeCSIO SET UpdateDate=NULL WHERE UpdateDate<'1900-01-01 00:00:00';")
        ' Adds the DepotAutre report as one full Rapports row, built on SP_V_OperationDetail and
        ' grouped by NumOperation. Rows must have code E without subcode ACP, or code ACP without
        ' subcode T, and at least one nonzero amount. When NSF is set the SousCode must not be Y;
        ' otherwise Renverse must be 0. Amounts are summed with NULL read as 0, then negated: brut
        ' -100, fees -5 and tax -15 give MontantTotal 120. The two footer-resume queries give one
        ' total line per SousCode flagged AfficherDansDepotJournalier.
        G_DBConnection.addRapport("DepotAutre", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','DepotAutre','Dépôt autre','Other Deposit','Dépôt autre','Other deposit','FKClient,Nom,DateEff,LCSC_DescCourteFR,LCSC_DescCourteEN,MontantTotal','FKClient,Nom,DateEff,LCSC_DescCourteFR,LCSC_DescCourteEN,FKCodeSousCode,MontantTotal',' GROUP_CONCAT(DISTINCT O.FKClient  SEPARATOR \' | \') AS FKClient,\r\n GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Prenom,\' \',Cli.Nom)) SEPARATOR \' | \') AS Nom,\r\n GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Nom,\' \',Cli.Prenom)) SEPARATOR \' | \') AS NomInvert,\r\n O.DateEff,\r\n LCSC.DescCourteFR as LCSC_DescCourteFR,\r\n LCSC.DescCourteEN as LCSC_DescCourteEN,\r\n O.FKCodeSousCode,\r\n Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut,\r\n SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, \r\n O.Reference','SP_V_OperationDetail','((LCSC.`Code` = \'E\' AND LCSC.SousCode <> \'ACP\') OR (LCSC.`Code` = \'ACP\' AND LCSC.SousCode <> \'T\')) AND (O.MontantBrut <> 0 OR O.FDMontant <> 0 OR O.Honoraire <> 0 OR O.MontantTaxe <> 0) AND IF(O.NSF <> 0,O.SousCode <> \'Y\', O.Renverse = 0)','Group By O.`NumOperation`',NULL,'LIMIT 18446744073709551615',' \'\' AS FKClient,\r\n \'\' AS Nom,\r\n \'\' AS NomInvert,\r\n \'\' AS DateEff,\r\n \'\' as LCSC_DescCourteFR,\r\n \'\' AS LCSC_DescCourteEN,\r\n \'\' AS FKCodeSousCode,\r\n Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut,\r\n SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, \'\' AS Reference','Groupe\r\nTexte|Execute\r\nSELECT CAST(CONCAT(\""Total (\"",DescCourteFR,\""):\"",DescMoyenFR) AS CHAR) AS \""C0\"", \""Sum(MontantTotal)\"" AS \""C2\"", CAST(CONCAT(\""FKCodeSousCode IN (\"",GROUP_CONCAT(PKCodeSousCode),\"")\"")AS CHAR) AS \""C3\"" FROM LstCodeSousCodes WHERE `AfficherDansDepotJournalier` <> 0 GROUP BY SousCode','Groupe\r\nTexte|Execute\r\nSELECT CAST(CONCAT(\""Total (\"",DescCourteEN,\""):\"",DescMoyenEN) AS CHAR) AS \""C0\"", \""Sum(MontantTotal)\"" AS \""C2\"", CAST(CONCAT(\""FKCodeSousCode IN (\"",GROUP_CONCAT(PKCodeSousCode),\"")\"")AS CHAR) AS \""C3\"" FROM LstCodeSousCodes WHERE `AfficherDansDepotJournalier` <> 0 GROUP BY SousCode',NULL,'Date,DatePer,Producteur,Sous-Agent,User,TypeAction,Assureur,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode',' AND ((`Code` = \'E\' AND SousCode <> \'ACP\') OR (`Code` = \'ACP\' AND SousCode <> \'T\')) ','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2014-12-03 11:12:09');")

        ' The procedure first rebuilds SoldeZero. It truncates the table, then stores, for each
        ' client and policy in Operation, the latest DatePeriode at which the running balance was
        ' zero or below. A row's running balance sums every operation of the same client and
        ' policy dated on or before it, so operations sharing a DatePeriode count together.
        ' Policies with PoliceNum above 0 that got no row then receive the fixed early date in the
        ' second INSERT, which keeps all their operations in range of the next step.
        Dim routine_SP_V_LatePayment As Routine = New Routine
        routine_SP_V_LatePayment.ChangeTab = False
        ' Each operation adds MontantBrut plus MontantTaxe, plus Honoraire unless HonPayedByCie is
        ' true, plus FDMontant, cast to DECIMAL(12,2). A NULL Honoraire or FDMontant counts as 0.
        ' The brut-plus-tax part is 0 for codes DUP, D and PRE, and for TypePol D unless the code
        ' is E, M, J, T or F. Code PRE also drops the fee and FD parts, so a PRE operation adds
        ' nothing. Example: brut 100, tax 15, a fee of 10 paid by the company and FD 5 give 120.
        routine_SP_V_LatePayment.RoutineType = e_RoutineType.StoredProc
        ' pDays is the only input: the minimum number of days since the start of an unpaid stretch
        ' for a policy to be listed. It is declared INT and appended directly after the text
        ' HAVING Diff >=, so the built query ends in a plain number; with pDays 30 it ends in
        ' HAVING Diff >= 30.
        routine_SP_V_LatePayment.RoutineVariables = "(pDays INT(11))"
        ' After the rebuild, the procedure assembles a query as text. pChampsDefault holds the
        ' output columns and pRequete the FROM clause, and both are concatenated with pDays into
        ' the user variable @pRequete, because PREPARE accepts a literal or a user variable but
        ' not a local one. The inner query keeps only operations dated after the SoldeZero date
        ' whose running balance is above 0, and takes their earliest DatePeriode as LatestNonPay.
        ' Diff is the number of days from then to now. Example: +100 in period 1, -100 in period 2
        ' and +50 in period 3 give LatestNonPay at period 3.
        routine_SP_V_LatePayment.RoutineDefinition = "BEGIN " & vbCrLf &
        "DECLARE pRequete TEXT; " & vbCrLf &
        "DECLARE pChampsDefault TEXT; " & vbCrLf &
        " " & vbCrLf &
        "TRUNCATE SoldeZero; " & vbCrLf &
        " " & vbCrLf &
        " INSERT INTO SoldeZero " & vbCrLf &
        " (SELECT FKClient, FkPolice, MAX(DatePeriode) AS LastZeroOrUnder " & vbCrLf &
        " FROM " & vbCrLf &
        " ( " & vbCrLf &
        " SELECT FKClient, FkPolice, DatePeriode, Total " & vbCrLf &
        " FROM (  " & vbCrLf &
        "	SELECT FKClient, FkPolice, DatePeriode, (SELECT SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2))) " & vbCrLf &
        "						 FROM Operation AS O " & vbCrLf &
        "						 WHERE O.DatePeriode <= O1.DatePeriode " & vbCrLf &
        "						   AND O.FKClient = O1.FKClient " & vbCrLf &
        "						   AND O.FkPolice = O1.FkPolice) AS Total " & vbCrLf &
        "	FROM Operation AS O1) AS op " & vbCrLf &
        " WHERE Total <= 0) AS M " & vbCrLf &
        " GROUP BY FKClient, FkPolice); " & vbCrLf &
        " " & vbCrLf &
        " INSERT INTO SoldeZero " & vbCrLf &
        " (SELECT P.FKFicheClient, P.PoliceNum, '1900-01-01' " & vbCrLf &
        " FROM Polices AS P " & vbCrLf &
        " LEFT JOIN SoldeZero AS TNR " & vbCrLf &
        "   ON TNR.`FKClient` = P.FKFicheClient " & vbCrLf &
        "   AND TNR.`FkPolice` = P.PoliceNum " & vbCrLf &
        " WHERE TNR.`FKClient` IS NULL " & vbCrLf &
        "   AND P.PoliceNum > 0); " & vbCrLf &
        " " & vbCrLf &
        " SET pChampsDefault = ""A.FKClient,  " & vbCrLf &
        "	A.FkPolice,  " & vbCrLf &
        "	DATEDIFF(NOW(), DATE(LatestNonPay)) AS Diff,  " & vbCrLf &
        "	LatestNonPay, " & vbCrLf &
        "	TRIM(CONCAT(TRIM(IFNULL(Assu.Prenom,'')),' ', TRIM(IFNULL(Assu.Nom,'')))) AS NomAssu, " & vbCrLf &
        "	TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ', TRIM(IFNULL(C.Nom,'')))) AS NomClient, " & vbCrLf &
        "	P.Solde, " & vbCrLf &
        "	Suc.`Code` AS SucCode, " & vbCrLf &
        "	TRIM(CONCAT(Prod.`Prenom`,' ',Prod.`Nom`)) AS NomProd, " & vbCrLf &
        "	P.`NoContractFinancement`, " & vbCrLf &
        "	Fin.`NomLongFR` AS FinNomFR, " & vbCrLf &
        "	Fin.`NomLongEN` AS FinNomEN""; " & vbCrLf &
        " " & vbCrLf &
        " SET pRequete = ""FROM( " & vbCrLf &
        "	SELECT FKClient, FkPolice, MIN(DatePeriode) AS LatestNonPay " & vbCrLf &
        "	FROM " & vbCrLf &
        "	( " & vbCrLf &
        "	SELECT FKClient, FkPolice, DatePeriode, Total " & vbCrLf &
        "	FROM (  " & vbCrLf &
        "		SELECT O1.FKClient, O1.FkPolice, O1.DatePeriode, (SELECT SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2))) " & vbCrLf &
        "							 FROM Operation AS O " & vbCrLf &
        "							 WHERE O.DatePeriode <= O1.DatePeriode " & vbCrLf &
        "							   AND O.FKClient = O1.FKClient " & vbCrLf &
        "							   AND O.FkPolice = O1.FkPolice) AS Total " & vbCrLf &
        "		FROM Operation AS O1 " & vbCrLf &
        "		JOIN SoldeZero AS SZ " & vbCrLf &
        "		  ON SZ.FKClient = O1.FKClient " & vbCrLf &
        "		  AND SZ.FkPolice = O1.FkPolice " & vbCrLf &
        "		  AND O1.DatePeriode > SZ.`LastDate`) AS op " & vbCrLf &
        "	WHERE Total > 0) AS M " & vbCrLf &
        "	GROUP BY FKClient, FkPolice " & vbCrLf &
        "	ORDER BY FKClient, FkPolice) AS A " & vbCrLf &
        "	JOIN Polices AS P " & vbCrLf &
        "	  ON P.FKFicheClient = A.FKClient " & vbCrLf &
        "	  AND P.PoliceNum = A.FkPolice " & vbCrLf &
        "	JOIN Clients AS Assu " & vbCrLf &
        "	  ON Assu.PKClient = P.FKAssure " & vbCrLf &
        "	JOIN Clients AS C " & vbCrLf &
        "	  ON C.PKClient = P.FKClient " & vbCrLf &
        "	LEFT JOIN Employers AS Prod  " & vbCrLf &
        "	  ON P.`FKEmployer` = Prod.`PKEmployer` " & vbCrLf &
        "	LEFT JOIN `Financiers` AS Fin  " & vbCrLf &
        "	  ON Fin.`PKFinancier` = P.`FKFinancier` " & vbCrLf &
        "	LEFT JOIN `Succursales` AS Suc  " & vbCrLf &
        "	  ON Suc.`ID`=P.`FKSuccursales` " & vbCrLf &
        "	HAVING Diff >= ""; " & vbCrLf &
        " " & vbCrLf &
        " SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,pDays); " & vbCrLf &
        "  " & vbCrLf &
        " PREPARE stmt FROM @pRequete; " & vbCrLf &
        " EXECUTE stmt; " & vbCrLf &
        "END"
        ' Registers the definition under the key SP_V_LatePayment; the body never names the
        ' procedure, so this key is the only place the name appears. In the generated query,
        ' Polices and both Clients joins are inner joins, so a policy whose FKAssure or FKClient
        ' matches no client is left out of the result. Producer, financier and branch are left
        ' joins, so their name columns may come back NULL.
        AddToDictio("SP_V_LatePayment", routine_SP_V_LatePayment)

        ' Adds PromoCommUn: one row per operation whose PromoteurPolice row, reached through the
        ' operation's FKPromoteurPolice1, has FKType 1. Rows are limited to code Q, a SousCode
        ' starting with N and a truthy LCSC.GroupFacture. Total is the fixed amount plus two
        ' percentages rounded to cents. Example: MontantFixe 10, PourcentDePrime 5 on MontantBrut
        ' 200 and PourcentDeComm 20 on MontantComiComp 30 give 10 + 10.00 + 6.00 = 26.00.
        ' FooterSum selects from ({0}) as Tlb, sums each amount and puts COUNT(*) in the FKClient
        ' column.
        G_DBConnection.addRapport("PromoCommUn", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','PromoCommUn','Commission promoteur 1','Commission promoteur 1','Commission promoteur 1','Commission promoteur 1','FKClient,FkPolice,DescFR,DescEN,MontantBrut,MontantComiComp,MontantFixe,PrimePourcent,PrimePourcent,Total','FKClient,FkPolice,DescFR,DescEN,MontantBrut,MontantComiComp,MontantFixe,PrimePourcent,PrimePourcent,Total','O.`FKClient`,\r\nO.`FkPolice`,\r\nPP.`DescFR`,\r\nPP.`DescEN`,\r\nO.DatePeriode,\r\nO.`MontantBrut`,\r\nO.`MontantComiComp`,\r\nPP.`MontantFixe`,\r\nROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent,\r\nROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2) AS ComPourcent,\r\n(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2)) AS Total,\r\nTRIM(CONCAT(TRIM(IFNULL(C.Prenom,\'\')),\' \',CONCAT(TRIM(IFNULL(C.Nom,\'\'))))) AS NomClient','Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice1`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}\r\n','LCSC.`GroupFacture` AND PP.`FKType`=1 AND O.Code=\'Q\' AND LEFT(O.`SousCode`,1) = \'N\' ',NULL,NULL,NULL,'SELECT \r\n	COUNT(*) AS FKClient,  \r\n	\'\' AS FkPolice,  \r\n	\'\' AS DescFR,  \r\n	\'\' AS DescEN,  \r\n	\'\' AS DatePeriode,  \r\n	SUM(Tlb.MontantBrut) AS MontantBrut,  \r\n	SUM(Tlb.MontantComiComp) AS MontantComiComp,  \r\n	SUM(Tlb.MontantFixe) AS MontantFixe,  \r\n	SUM(Tlb.PrimePourcent) AS PrimePourcent,  \r\n	SUM(Tlb.ComPourcent) AS ComPourcent,  \r\n	SUM(Tlb.Total) AS Total,\r\n	\'\' AS NomClient\r\nFROM  \r\n({0}) as Tlb ',NULL,NULL,NULL,'Date,DateEch,DateEff,DateOp,Assureur,Promoteur','ChampDateEffName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','P.DateEcheance','P.DateCreation','O.DatePeriode','O.PkProducteur','O.PKUser','PP.PKPromoteurPolice',NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-10-28 16:03:00');")
        ' PromoCommDeux matches PromoCommUn field for field, except that PromoteurPolice is joined
        ' through FKPromoteurPolice2 and the filter asks for FKType 2. The same operation can
        ' therefore appear in both reports through its two promoter links.
        G_DBConnection.addRapport("PromoCommDeux", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','PromoCommDeux','Commission promoteur 2','Commission promoteur 2','Commission promoteur 2','Commission promoteur 2','FKClient,FkPolice,DescFR,DescEN,MontantBrut,MontantComiComp,MontantFixe,PrimePourcent,PrimePourcent,Total','FKClient,FkPolice,DescFR,DescEN,MontantBrut,MontantComiComp,MontantFixe,PrimePourcent,PrimePourcent,Total','O.`FKClient`,\r\nO.`FkPolice`,\r\nPP.`DescFR`,\r\nPP.`DescEN`,\r\nO.DatePeriode,\r\nO.`MontantBrut`,\r\nO.`MontantComiComp`,\r\nPP.`MontantFixe`,\r\nROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent,\r\nROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2) AS ComPourcent,\r\n(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2)) AS Total,\r\nTRIM(CONCAT(TRIM(IFNULL(C.Prenom,\'\')),\' \',CONCAT(TRIM(IFNULL(C.Nom,\'\'))))) AS NomClient','Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice2`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}','LCSC.`GroupFacture` AND PP.`FKType`=2 AND O.Code=\'Q\' AND LEFT(O.`SousCode`,1) = \'N\' ',NULL,NULL,NULL,'SELECT \r\n	COUNT(*) AS FKClient,  \r\n	\'\' AS FkPolice,  \r\n	\'\' AS DescFR,  \r\n	\'\' AS DescEN,  \r\n	\'\' AS DatePeriode,  \r\n	SUM(Tlb.MontantBrut) AS MontantBrut,  \r\n	SUM(Tlb.MontantComiComp) AS MontantComiComp,  \r\n	SUM(Tlb.MontantFixe) AS MontantFixe,  \r\n	SUM(Tlb.PrimePourcent) AS PrimePourcent,  \r\n	SUM(Tlb.ComPourcent) AS ComPourcent,  \r\n	SUM(Tlb.Total) AS Total,\r\n	\'\' AS NomClient\r\nFROM  \r\n({0}) as Tlb ',NULL,NULL,NULL,'Date,DateEch,DateEff,DateOp,Assureur,Promoteur','ChampDateEffName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','P.DateEcheance','P.DateCreation','O.DatePeriode','O.PkProducteur','O.PKUser','PP.PKPromoteurPolice',NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-10-29 08:28:20');")
        ' SomPromoCommUn summarises the type-1 promoter links. Its Tables text ends with GROUP BY
        ' PP.PKPromoteurPolice, so each row is one PromoteurPolice, with NbOper as its operation
        ' count. MontantFixe shows the per-operation fixed amount, while TotalFixe adds it once
        ' per operation: 3 operations at 10 give TotalFixe 30. Each percentage is rounded per
        ' operation before summing, and IFNULL makes a missing fixed amount or rate count as 0.
        ' The footer leaves NbOper and MontantFixe blank and sums the other columns over ({0}) as
        ' Tlb.
        G_DBConnection.addRapport("SomPromoCommUn", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','SomPromoCommUn','Sommaire commissions promoteur 1','Summary commissions promoter 1','Sommaire commissions promoteur 1','Summary commissions promoter 1','DescFR,DescEN,MontantBrut,MontantComiComp,NbOper,MontantFixe,TotalFixe,PrimePourcent,PrimePourcent,Total','DescFR,DescEN,MontantBrut,MontantComiComp,NbOper,MontantFixe,TotalFixe,PrimePourcent,PrimePourcent,Total','PP.`DescFR`,\r\nPP.`DescEN`,\r\nSUM(O.`MontantBrut`) AS MontantBrut,\r\nSUM(O.`MontantComiComp`) AS MontantComiComp,\r\nCOUNT(*) AS NbOper,\r\nIFNULL(PP.`MontantFixe`,0) AS MontantFixe,\r\nSUM(IFNULL(PP.`MontantFixe`,0)) AS TotalFixe, \r\nSUM(IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0)) AS PrimePourcent,\r\nSUM(IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS ComPourcent,\r\nSUM(IFNULL(PP.`MontantFixe`,0) + IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0) + IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS Total','Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice1`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}\r\nGROUP BY PP.`PKPromoteurPolice`','LCSC.`GroupFacture` AND PP.`FKType`=1 AND O.Code=\'Q\' AND LEFT(O.`SousCode`,1) = \'N\' ',NULL,NULL,NULL,'SELECT	\r\n	\'\' AS DescFR,  \r\n	\'\' AS DescEN,  \r\n	SUM(Tlb.MontantBrut) AS MontantBrut,  \r\n	SUM(Tlb.MontantComiComp) AS MontantComiComp,  \r\n	\'\' AS NbOper,\r\n	\'\'AS MontantFixe,\r\n	SUM(Tlb.MontantFixe) AS TotalFixe,\r\n	SUM(Tlb.PrimePourcent) AS PrimePourcent,\r\n	SUM(Tlb.ComPourcent) AS ComPourcent,\r\n	SUM(Tlb.Total) AS Total\r\nFROM\r\n({0}) as Tlb ',NULL,NULL,NULL,'Date,DateEch,DateEff,DateOp,Assureur,Promoteur','ChampDateEffName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','P.DateEcheance','P.DateCreation','O.DatePeriode','O.PkProducteur','O.PKUser','PP.PKPromoteurPolice',NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-10-29 08:28:44');")
        ' SomPromoCommDeux is the same summary for the FKPromoteurPolice2 links with FKType 2.
        G_DBConnection.addRapport("SomPromoCommDeux", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','SomPromoCommDeux','Sommaire commissions promoteur 2','Summary commissions promoter 2','Sommaire commissions promoteur 2','Summary commissions promoter 2','DescFR,DescEN,MontantBrut,MontantComiComp,NbOper,MontantFixe,TotalFixe,PrimePourcent,PrimePourcent,Total','DescFR,DescEN,MontantBrut,MontantComiComp,NbOper,MontantFixe,TotalFixe,PrimePourcent,PrimePourcent,Total','PP.`DescFR`,\r\nPP.`DescEN`,\r\nSUM(O.`MontantBrut`) AS MontantBrut,\r\nSUM(O.`MontantComiComp`) AS MontantComiComp,\r\nCOUNT(*) AS NbOper,\r\nIFNULL(PP.`MontantFixe`,0) AS MontantFixe,\r\nSUM(IFNULL(PP.`MontantFixe`,0)) AS TotalFixe, \r\nSUM(IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0)) AS PrimePourcent,\r\nSUM(IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS ComPourcent,\r\nSUM(IFNULL(PP.`MontantFixe`,0) + IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0) + IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS Total','Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice2`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}\r\nGROUP BY PP.`PKPromoteurPolice`','LCSC.`GroupFacture` AND PP.`FKType`=2 AND O.Code=\'Q\' AND LEFT(O.`SousCode`,1) = \'N\' ',NULL,NULL,NULL,'SELECT	\r\n	\'\' AS DescFR,  \r\n	\'\' AS DescEN,  \r\n	SUM(Tlb.MontantBrut) AS MontantBrut,  \r\n	SUM(Tlb.MontantComiComp) AS MontantComiComp,  \r\n	\'\' AS NbOper,\r\n	\'\'AS MontantFixe,\r\n	SUM(Tlb.MontantFixe) AS TotalFixe,\r\n	SUM(Tlb.PrimePourcent) AS PrimePourcent,\r\n	SUM(Tlb.ComPourcent) AS ComPourcent,\r\n	SUM(Tlb.Total) AS Total\r\nFROM\r\n({0}) as Tlb ',NULL,NULL,NULL,'Date,DateEch,DateEff,DateOp,Assureur,Promoteur','ChampDateEffName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','P.DateEcheance','P.DateCreation','O.DatePeriode','O.PkProducteur','O.PKUser','PP.PKPromoteurPolice',NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-10-29 08:29:01');")

        ' Replaces the BordereauPolice join list. CPM finds the highest DLSequence per
        ' FKFicheClient and NoPolice in CommProp. Both CommProp and CommChantier are then joined
        ' at that sequence, so a policy brings in only rows at its latest CommProp sequence, and a
        ' chantier row must share that number. CommChantierChoix is joined three times, as CA, CT
        ' and CM, for the affectation, project-type and material labels. The company, Emetteur,
        ' code, policy and insured-client joins are inner joins; the rest are left joins, so their
        ' columns may be NULL.
        UpdateRapportTable.UpdateTable("BordereauPolice", "Operation AS O  " & vbCrLf &
                            "JOIN CieDetails AS CD  " & vbCrLf &
                            "  ON CD.PKCieDetail = O.FKCie  " & vbCrLf &
                            "JOIN Emetteur AS E  " & vbCrLf &
                            "  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies  " & vbCrLf &
                            "JOIN LstCodeSousCodes AS LCSC  " & vbCrLf &
                            "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`  " & vbCrLf &
                            "JOIN Polices AS P  " & vbCrLf &
                            "  ON P.`FKFicheClient` = O.`FKClient`  " & vbCrLf &
                            "  AND P.`PoliceNum` = O.`FkPolice`  " & vbCrLf &
                            "JOIN Clients AS C  " & vbCrLf &
                            "  ON C.`PKClient` = P.`FKAssure`  " & vbCrLf &
                            "LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM  " & vbCrLf &
                            "  ON CPM.FKFicheClient = P.`FKFicheClient`  " & vbCrLf &
                            "  AND CPM.NoPolice = P.`PoliceNum`  " & vbCrLf &
                            "LEFT JOIN CommProp AS CP  " & vbCrLf &
                            "  ON CP.`FKFicheClient` = P.`FKFicheClient`  " & vbCrLf &
                            "  AND CP.`NoPolice` = P.`PoliceNum`  " & vbCrLf &
                            "  AND CP.`DlSequence` = CPM.MaxSequence " & vbCrLf &
                            "LEFT JOIN CommRepresentant AS CRP " & vbCrLf &
                            "  ON CRP.PKCommRepresentant = CP.FKRepresentant " & vbCrLf &
                            "LEfT JOIN CommChantier AS CC  " & vbCrLf &
                            "  ON CC.`FKFicheClient` = P.`FKFicheClient`  " & vbCrLf &
                            "  AND CC.`NoPolice` = P.`PoliceNum`  " & vbCrLf &
                            "  AND CC.`DlSequence` = CPM.MaxSequence  " & vbCrLf &
                            "LEFT JOIN `CommChantierChoix` AS CA  " & vbCrLf &
                            "  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`  " & vbCrLf &
                            "LEFT JOIN `CommChantierChoix` AS CT  " & vbCrLf &
                            "  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`  " & vbCrLf &
                            "LEFT JOIN `CommChantierChoix` AS CM  " & vbCrLf &
                            "  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`  " & vbCrLf &
                            "LEFT JOIN Employers AS EP  " & vbCrLf &
                            "  ON EP.`PKEmployer` = P.`FKEmployer`  " & vbCrLf &
                            "LEFT JOIN Classes AS CL  " & vbCrLf &
                            "  ON CL.`PKClasse` = P.`FKClasse`  " & vbCrLf &
                            "LEFT JOIN `Financiers` AS FI   " & vbCrLf &
                            "  ON FI.`PKFinancier` = P.`FKFinancier` " & vbCrLf &
                            "LEFT JOIN Succursales AS S " & vbCrLf &
                            "  ON S.ID = O.FKSuccursale " & vbCrLf &
                            "LEFT JOIN FicheClient AS FC " & vbCrLf &
                            "  ON FC.PKFicheClient = O.FKClient " & vbCrLf &
                            "LEFT JOIN Langues AS L " & vbCrLf &
                            "  ON L.PKLangue = FC.FKLangue " & vbCrLf &
                            "LEFT JOIN Genres as G " & vbCrLf &
                            "  ON G.PKGenre = O.FKGenre " & vbCrLf &
                            "LEFT JOIN lstStatusPolice AS lSP " & vbCrLf &
                            "  ON lSP.PKStatusPolice=P.FKStatusPolice",
                             UpdateRapportCol.Tables)
        ' Replaces the BordereauPolice output columns to match the joins above. TypePol is A when
        ' FKMode is 1 and D otherwise, NULL included. Prime removes the Flex percentage from
        ' CP.Prime and rounds to a whole number: 1100 with Flex 10 gives 1100 / 1.10 = 1000. The
        ' material texts show only the label when CM.Fixed is true; otherwise they add a colon and
        ' CC.MaterielText. PrimeNette sums MontantBrut minus MontantComiComp. InfoTelephone joins
        ' the home, work and cell numbers with two spaces between them.
        UpdateRapportTable.UpdateTable("BordereauPolice", "CD.`NomMoyenFR`,   " & vbCrLf &
                            "CD.`NomMoyenEN`,   " & vbCrLf &
                            "IF(P.`FKMode` = 1,'A','D') AS TypePol,   " & vbCrLf &
                            "CL.`DescCourtFR`,   " & vbCrLf &
                            "CL.`DescCourtEN`,   " & vbCrLf &
                            "TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd,   " & vbCrLf &
                            "P.`FKFicheClient`,   " & vbCrLf &
                            "P.`Solde`,   " & vbCrLf &
                            "P.`PoliceNum`,   " & vbCrLf &
                            "L.`NomFR` AS LangueFR,   " & vbCrLf &
                            "L.`NomEN` AS LangueEN,   " & vbCrLf &
                            "REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,   " & vbCrLf &
                            "TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,   " & vbCrLf &
                            "TRIM(IFNULL(CC.App,'')) AS AppChantier,   " & vbCrLf &
                            "TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,   " & vbCrLf &
                            "TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,   " & vbCrLf &
                            "IFNULL(CA.`Display_EN`,'') AS AffectationEN,   " & vbCrLf &
                            "IFNULL(CA.`Display_FR`,'') AS AffectationFR,   " & vbCrLf &
                            "IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,   " & vbCrLf &
                            "IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,   " & vbCrLf &
                            "CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,   " & vbCrLf &
                            "CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,   " & vbCrLf &
                            "P.`NoPolice`,    " & vbCrLf &
                            "TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,   " & vbCrLf &
                            "C.`Rue`,   " & vbCrLf &
                            "C.`Ville`,   " & vbCrLf &
                            "C.`Province`,   " & vbCrLf &
                            "C.`CodePostal`,   " & vbCrLf &
                            "CONCAT(TRIM(CONCAT(TRIM(IFNULL(C.Telephone,'')), '  ', TRIM(IFNULL(C.`TelTrav`,'')))), '  ',TRIM(IFNULL(C.TelCell,''))) AS InfoTelephone, " & vbCrLf &
                            "CP.`LimParSin`,   " & vbCrLf &
                            "CP.`LimParYear`,   " & vbCrLf &
                            "CP.`Franchise`,   " & vbCrLf &
                            "CP.`FranchiseOriginal`,   " & vbCrLf &
                            "CP.`NbRepresentant`, " & vbCrLf &
                            "CP.Recette, " & vbCrLf &
                            "CRP.DescFR AS RepresantantFR, " & vbCrLf &
                            "CRP.DescEN AS RepresantantEN, " & vbCrLf &
                            "CAST(P.`DateEffective` AS DATE) AS `DateEffective`,   " & vbCrLf &
                            "CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,   " & vbCrLf &
                            "(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,   " & vbCrLf &
                            "CP.`Flex`,   " & vbCrLf &
                            "CP.`PrimeAnnuel`,   " & vbCrLf &
                            "P.PrimeAnnuel AS AnnuelPolice,  " & vbCrLf &
                            "SUM(O.`MontantBrut`) AS MontantBrut,   " & vbCrLf &
                            "SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,   " & vbCrLf &
                            "SUM(O.`MontantTaxe`) AS MontantTaxe,   " & vbCrLf &
                            "SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,   " & vbCrLf &
                            "SUM(O.`MontantComiComp`) AS MontantComiComp,   " & vbCrLf &
                            "SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,   " & vbCrLf &
                            "IFNULL(FI.ShortCode,'') AS Financement,   " & vbCrLf &
                            "CP.`CDPSF`,   " & vbCrLf &
                            "CP.NoteInfoSup,   " & vbCrLf &
                            "GetEmailsFormated(C.Courriel) AS Internet,   " & vbCrLf &
                            "S.NomLongFR AS NomSucc,  " & vbCrLf &
                            "G.DescCourtFR AS GenreFR,  " & vbCrLf &
                            "G.DescCourtEN AS GenreEN,  " & vbCrLf &
                            "P.NoContractFinancement, " & vbCrLf &
                            "lSP.NomLongFR as StatutPolFR, " & vbCrLf &
                            "lSP.NomLongEN as StatutPolEN ",
                                                        UpdateRapportCol.SelectColumns)

        ' Empties the Where field of PromoCommUn. Its conditions (GroupFacture, FKType, code Q,
        ' SousCode starting with N) are written after WHERE {0} by the Tables rewrite below, so
        ' after both updates the conditions appear only in the Tables text.
        UpdateRapportTable.UpdateTable("PromoCommUn", "",
                                       UpdateRapportCol.Where)
        ' Same emptying for PromoCommDeux; its FKType 2 conditions reappear in its Tables text
        ' below.
        UpdateRapportTable.UpdateTable("PromoCommDeux", "",
                                       UpdateRapportCol.Where)
        ' Same emptying for SomPromoCommUn. In its rewritten Tables text the conditions sit
        ' between WHERE {0} and GROUP BY PP.PKPromoteurPolice.
        UpdateRapportTable.UpdateTable("SomPromoCommUn", "",
                                       UpdateRapportCol.Where)
        ' Same emptying for SomPromoCommDeux, whose conditions likewise move ahead of its GROUP BY
        ' in Tables.
        UpdateRapportTable.UpdateTable("SomPromoCommDeux", "",
                                       UpdateRapportCol.Where)

        ' Points the DateDefault of PromoCommUn at ChampDateOpName instead of the ChampDateEffName
        ' it was inserted with. DateDefault holds the name of another field of the same report,
        ' and the calls below fill ChampDateOpName with O.DateOp. The two changes together make
        ' the default date refer to the operation date.
        UpdateRapportTable.UpdateTable("PromoCommUn", "ChampDateOpName",
                                       UpdateRapportCol.DateDefault)
        ' Same DateDefault switch for PromoCommDeux; it depends on the ChampDateOpName update
        ' further down.
        UpdateRapportTable.UpdateTable("PromoCommDeux", "ChampDateOpName",
                                       UpdateRapportCol.DateDefault)
        ' Same DateDefault switch for SomPromoCommUn.
        UpdateRapportTable.UpdateTable("SomPromoCommUn", "ChampDateOpName",
                                       UpdateRapportCol.DateDefault)
        ' Same DateDefault switch for SomPromoCommDeux.
        UpdateRapportTable.UpdateTable("SomPromoCommDeux", "ChampDateOpName",
                                       UpdateRapportCol.DateDefault)

        ' Sets ChampDateOpName for PromoCommUn to O.DateOp in place of the P.DateCreation it was
        ' inserted with. The value must name a column reachable through the report's Tables text,
        ' and O is the Operation alias in both the inserted and the rewritten join text.
        UpdateRapportTable.UpdateTable("PromoCommUn", "O.DateOp",
                                       UpdateRapportCol.ChampDateOpName)
        ' Same ChampDateOpName value for PromoCommDeux.
        UpdateRapportTable.UpdateTable("PromoCommDeux", "O.DateOp",
                                       UpdateRapportCol.ChampDateOpName)
        ' Same ChampDateOpName value for SomPromoCommUn, whose grouped query can still filter on
        ' O.DateOp before grouping.
        UpdateRapportTable.UpdateTable("SomPromoCommUn", "O.DateOp",
                                       UpdateRapportCol.ChampDateOpName)
        ' Same ChampDateOpName value for SomPromoCommDeux.
        UpdateRapportTable.UpdateTable("SomPromoCommDeux", "O.DateOp",
                                       UpdateRapportCol.ChampDateOpName)
        ' Replaces the SelectColumns of PromoCommUn so that a NULL in MontantFixe, PourcentDePrime
        ' or PourcentDeComm counts as 0. Example: MontantFixe NULL, PourcentDePrime 5 on
        ' MontantBrut 200 and PourcentDeComm NULL on MontantComiComp 30 give MontantFixe 0,
        ' PrimePourcent 10.00, ComPourcent 0.00 and Total 10.00. The aliases stay the same, so
        ' ChampsVisibleDefault, ChampsTotalDispo and the footer still match them.
        UpdateRapportTable.UpdateTable("PromoCommUn", "O.`FKClient`, " & vbCrLf &
                            "O.`FkPolice`, " & vbCrLf &
                            "PP.`DescFR`, " & vbCrLf &
                            "PP.`DescEN`, " & vbCrLf &
                            "O.DatePeriode, " & vbCrLf &
                            "O.`MontantBrut`, " & vbCrLf &
                            "O.`MontantComiComp`, " & vbCrLf &
                            "IFNULL(PP.`MontantFixe`,0) AS MontantFixe, " & vbCrLf &
                            "ROUND(IFNULL(PP.`PourcentDePrime`,0) * O.`MontantBrut` / 100,2) AS PrimePourcent, " & vbCrLf &
                            "ROUND(IFNULL(PP.`PourcentDeComm`,0) * O.`MontantComiComp` / 100,2) AS ComPourcent, " & vbCrLf &
                            "(IFNULL(PP.`MontantFixe`,0) + ROUND(IFNULL(PP.`PourcentDePrime`,0) * O.`MontantBrut` / 100,2) + ROUND(IFNULL(PP.`PourcentDeComm`,0) * O.`MontantComiComp` / 100,2)) AS Total, " & vbCrLf &
                            "TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient",
                                       UpdateRapportCol.SelectColumns)
        ' Same NULL-as-0 select list for PromoCommDeux. The two summary reports get no such call
        ' here, because their inserted expressions already wrap each term in IFNULL.
        UpdateRapportTable.UpdateTable("PromoCommDeux", "O.`FKClient`, " & vbCrLf &
                            "O.`FkPolice`, " & vbCrLf &
                            "PP.`DescFR`, " & vbCrLf &
                            "PP.`DescEN`, " & vbCrLf &
                            "O.DatePeriode, " & vbCrLf &
                            "O.`MontantBrut`, " & vbCrLf &
                            "O.`MontantComiComp`, " & vbCrLf &
                            "IFNULL(PP.`MontantFixe`,0) AS MontantFixe, " & vbCrLf &
                            "ROUND(IFNULL(PP.`PourcentDePrime`,0) * O.`MontantBrut` / 100,2) AS PrimePourcent, " & vbCrLf &
                            "ROUND(IFNULL(PP.`PourcentDeComm`,0) * O.`MontantComiComp` / 100,2) AS ComPourcent, " & vbCrLf &
                            "(IFNULL(PP.`MontantFixe`,0) + ROUND(IFNULL(PP.`PourcentDePrime`,0) * O.`MontantBrut` / 100,2) + ROUND(IFNULL(PP.`PourcentDeComm`,0) * O.`MontantComiComp` / 100,2)) AS Total, " & vbCrLf &
                            "TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient",
                                       UpdateRapportCol.SelectColumns)

        ' Replaces the PromoCommUn joins so PromoteurPolice is reached through the policy's
        ' P.FKPromoteurPolice1 rather than a link stored on the operation. Every qualifying
        ' operation of a policy then counts under the promoter set on that policy. The filter
        ' follows WHERE {0}, joined by AND, so the text put in place of {0} must be a complete
        ' condition on its own.
        UpdateRapportTable.UpdateTable("PromoCommUn", "Operation AS O " & vbCrLf &
                                       "JOIN `LstCodeSousCodes` AS LCSC " & vbCrLf &
                                       "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & vbCrLf &
                                       "JOIN Polices AS P " & vbCrLf &
                                       "  ON P.FKFicheClient = O.FKClient " & vbCrLf &
                                       "  AND P.PoliceNum = O.FkPolice " & vbCrLf &
                                       "JOIN `PromoteurPolice` AS PP " & vbCrLf &
                                       "  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice1` " & vbCrLf &
                                       "JOIN Clients AS C " & vbCrLf &
                                       "  ON C.PKClient = P.FKAssure " & vbCrLf &
                             "WHERE {0} " & vbCrLf &
                             "  AND LCSC.`GroupFacture` AND PP.`FKType`=1 AND O.Code='Q' AND LEFT(O.`SousCode`,1) = 'N' ",
                             UpdateRapportCol.Tables)
        ' Same policy-based join for PromoCommDeux through P.FKPromoteurPolice2 with FKType 2.
        ' Here WHERE {0} is followed directly by two spaces and AND, on the same line.
        UpdateRapportTable.UpdateTable("PromoCommDeux", "Operation AS O " & vbCrLf &
                                       "JOIN `LstCodeSousCodes` AS LCSC " & vbCrLf &
                                       "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & vbCrLf &
                                       "JOIN Polices AS P " & vbCrLf &
                                       "  ON P.FKFicheClient = O.FKClient " & vbCrLf &
                                       "  AND P.PoliceNum = O.FkPolice " & vbCrLf &
                                       "JOIN `PromoteurPolice` AS PP " & vbCrLf &
                                       "  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice2` " & vbCrLf &
                                       "JOIN Clients AS C " & vbCrLf &
                                       "  ON C.PKClient = P.FKAssure " & vbCrLf &
                                       "WHERE {0}" &
                                       "  AND LCSC.`GroupFacture` AND PP.`FKType`=2 AND O.Code='Q' AND LEFT(O.`SousCode`,1) = 'N' ",
                                       UpdateRapportCol.Tables)
        ' SomPromoCommUn gets the same policy-based join. The filter is followed, on a new line,
        ' by GROUP BY PP.PKPromoteurPolice, so grouping applies after the conditions and each
        ' summary row stays one type-1 PromoteurPolice.
        UpdateRapportTable.UpdateTable("SomPromoCommUn", "Operation AS O " & vbCrLf &
                                       "JOIN `LstCodeSousCodes` AS LCSC " & vbCrLf &
                                       "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & vbCrLf &
                                       "JOIN Polices AS P " & vbCrLf &
                                       "  ON P.FKFicheClient = O.FKClient " & vbCrLf &
                                       "  AND P.PoliceNum = O.FkPolice " & vbCrLf &
                                       "JOIN `PromoteurPolice` AS PP " & vbCrLf &
                                       "  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice1` " & vbCrLf &
                                       "JOIN Clients AS C " & vbCrLf &
                                       "  ON C.PKClient = P.FKAssure " & vbCrLf &
                                       "WHERE {0} " &
                                       " AND LCSC.`GroupFacture` AND PP.`FKType`=1 AND O.Code='Q' AND LEFT(O.`SousCode`,1) = 'N'  " & vbCrLf & "GROUP BY PP.`PKPromoteurPolice`",
                                       UpdateRapportCol.Tables)
        ' Same rewrite for SomPromoCommDeux through P.FKPromoteurPolice2 with FKType 2, keeping
        ' the GROUP BY after the conditions.
        UpdateRapportTable.UpdateTable("SomPromoCommDeux", "Operation AS O " & vbCrLf &
                                       "JOIN `LstCodeSousCodes` AS LCSC " & vbCrLf &
                                       "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & vbCrLf &
                                       "JOIN Polices AS P " & vbCrLf &
                                       "  ON P.FKFicheClient = O.FKClient " & vbCrLf &
                                       "  AND P.PoliceNum = O.FkPolice " & vbCrLf &
                                       "JOIN `PromoteurPolice` AS PP " & vbCrLf &
                                       "  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice2` " & vbCrLf &
                                       "JOIN Clients AS C " & vbCrLf &
                                       "  ON C.PKClient = P.FKAssure " & vbCrLf &
                                       "WHERE {0} " &
                                       " AND LCSC.`GroupFacture` AND PP.`FKType`=2 AND O.Code='Q' AND LEFT(O.`SousCode`,1) = 'N'  " & vbCrLf & "GROUP BY PP.`PKPromoteurPolice`",
                                       UpdateRapportCol.Tables)

        ' Gives every B2B2C row that lacks a UniqueID one built from its TYPE, an underscore and
        ' its PKB2B2C: TYPE A with PKB2B2C 42 becomes A_42. Blank or all-space values match
        ' through TRIM. NULL needs the separate ISNULL test, because TRIM of NULL compares as
        ' NULL. Rows that already have an identifier keep it, so running the statement again
        ' changes nothing.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE B2B2C SET UniqueID = CONCAT(TYPE,'_',PKB2B2C) WHERE TRIM(UniqueID) = '' OR ISNULL(UniqueID);")

        '20/11/18 - Ajout de colonne CommissionCabinet, HonoraireCabinet et FDCabinet au rapport payable producteur
        UpdateRapportTable.UpdateTable("payable_producteur", "'' AS FKFicheClient,  " & vbCrLf &
                            "'' AS Cli_NomComplet,  " & vbCrLf &
                            "'' AS Cli_NomCompletInvert,  " & vbCrLf &
                            "'' AS Prod_NomComplet,  " & vbCrLf &
                            "'' AS Ci_NomCourtFR,  " & vbCrLf &
                            "'' AS Ci_NomCourtEN,  " & vbCrLf &
                            "'' AS NoIARD,  " & vbCrLf &
                            "'' AS FkPolice,  " & vbCrLf &
                            "'' AS NumOperation,  " & vbCrLf &
                            "'' AS Cl_DescCourtFR,  " & vbCrLf &
                            "'' AS Cl_DescCourtEN,  " & vbCrLf &
                            "'' AS LCSC_GroupeDescFR,  " & vbCrLf &
                            "'' AS LCSC_GroupeDescEN,  " & vbCrLf &
                            "'' AS DateOp,  " & vbCrLf &
                            "'' AS DateEff,  " & vbCrLf &
                            "SUM(O.MontantBrut) AS MontantBrut,  " & vbCrLf &
                            "SUM(O.MontantTaxe) AS MontantTaxe,  " & vbCrLf &
                            "'' AS TauxComiComp,  " & vbCrLf &
                            "'' AS TauxComiProd,  " & vbCrLf &
                            "'' AS PartPaye,  " & vbCrLf &
                            "'' AS TauxResultant,  " & vbCrLf &
                            "SUM(ROUND(  " & vbCrLf &
                            "IF(Ci.HisCIME, O.MontantComiProd,  " & vbCrLf &
                            "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,  " & vbCrLf &
                            "SUM(IFNULL(F.Montant, 0)) AS FD,  " & vbCrLf &
                            "SUM(round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2)) AS Hon,  " & vbCrLf &
                            "SUM(MontantComiComp - ROUND(  " & vbCrLf &
                            "IF(Ci.HisCIME, O.MontantComiProd,  " & vbCrLf &
                            "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,  " & vbCrLf &
                            "SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,  " & vbCrLf &
                            "SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,  " & vbCrLf &
                            "SUM(ROUND(  " & vbCrLf &
                            "IF(Ci.HisCIME, O.MontantComiProd,  " & vbCrLf &
                            "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,  " & vbCrLf &
                            "SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -   " & vbCrLf &
                            "ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable,  " & vbCrLf &
                            "SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent,  " & vbCrLf &
                            "SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2)) AS CommN5pour,  " & vbCrLf &
                            "null AS PourN5pour,  " & vbCrLf &
                            "SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2)) AS CommR2pour,  " & vbCrLf &
                            "null AS PourR2pour",
                                                                   UpdateRapportCol.FooterSum)

        ' The rate is NewTauxComiComp when set, else TauxComiComp. The commission base is
        ' MontantComiProd when Ci.HisCIME is true, else MontantComiComp when it equals the rate,
        ' else MontantBrut × rate / 100. Commission is base × TauxComiProd/100 × PartPaye/100,
        ' rounded to cents, and CommissionCabinet is MontantComiComp minus that. Example: rate 15
        ' on MontantBrut 1000, TauxComiProd 60 and PartPaye 50 give Commission 45.00 and
        ' CommissionCabinet 105.00. CommN5pour takes 5% when DateEff precedes DateFinTauxNouvelle;
        ' otherwise, including a NULL end date, CommR2pour takes 2%.
        UpdateRapportTable.UpdateTable("payable_producteur", "O.FKClient AS FKFicheClient,   " & vbCrLf &
                            "TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,   " & vbCrLf &
                            "TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,   " & vbCrLf &
                            "CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,   " & vbCrLf &
                            "Ci.NomCourtFR AS Ci_NomCourtFR,   " & vbCrLf &
                            "Ci.NomCourtEN AS Ci_NomCourtEN,   " & vbCrLf &
                            "O.NoIARD,   " & vbCrLf &
                            "O.FkPolice,   " & vbCrLf &
                            "O.NumOperation,   " & vbCrLf &
                            "Cl.DescCourtFR AS Cl_DescCourtFR,   " & vbCrLf &
                            "Cl.DescCourtEN AS Cl_DescCourtEN,   " & vbCrLf &
                            "LCSC.GroupeDescFR AS LCSC_GroupeDescFR,   " & vbCrLf &
                            "LCSC.GroupeDescEN AS LCSC_GroupeDescEN,   " & vbCrLf &
                            "O.DateOp,   " & vbCrLf &
                            "O.DateEff,   " & vbCrLf &
                            "O.MontantBrut,   " & vbCrLf &
                            "SUM(O.MontantTaxe) AS MontantTaxe,   " & vbCrLf &
                            "IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,   " & vbCrLf &
                            "O.TauxComiProd,   " & vbCrLf &
                            "PP.PartPaye,   " & vbCrLf &
                            "ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,   " & vbCrLf &
                            "MontantComiComp - ROUND(   " & vbCrLf &
                            "IF(Ci.HisCIME, O.MontantComiProd,   " & vbCrLf &
                            "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,   " & vbCrLf &
                            "IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,   " & vbCrLf &
                            "IFNULL(FCA.Montant, 0) AS FDCabinet,   " & vbCrLf &
                            "ROUND(   " & vbCrLf &
                            "IF(Ci.HisCIME, O.MontantComiProd,   " & vbCrLf &
                            "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,   " & vbCrLf &
                            "SUM(IFNULL(F.Montant, 0)) AS FD,   " & vbCrLf &
                            "round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2) AS Hon,   " & vbCrLf &
                            "ROUND(   " & vbCrLf &
                            "IF(Ci.HisCIME, O.MontantComiProd,   " & vbCrLf &
                            "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,   " & vbCrLf &
                            "IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -    " & vbCrLf &
                            "ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable,   " & vbCrLf &
                            "ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent,   " & vbCrLf &
                            "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2) AS CommN5pour,   " & vbCrLf &
                            "IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0) AS PourN5pour,  " & vbCrLf &
                            "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2) AS CommR2pour,   " & vbCrLf &
                            "IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2) AS PourR2pour",
                                                                   UpdateRapportCol.SelectColumns)
    End Sub
End Module
