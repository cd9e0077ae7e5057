' Applies one batch of schema and data changes to the database, step by step and in a fixed order.
' The batch registers a stored procedure that builds its SELECT from caller-supplied clauses. It
' adds and alters columns through G_DBConnection. It inserts lookup and report rows into Rapports
' when a count query finds them absent. It rewrites parts of the BordereauPolice report through
' UpdateRapportTable. Several steps lean on earlier ones, because column positions and report
' filters name columns added before them.
Partial Public Module Changement_1_12
    ''' <summary>
    ''' Runs every change in source order, with no branching between steps except the per-row count
    ''' checks. Order matters: RafraichirTache must exist before BigDescriptionSansPapier is placed
    ''' after it, and B2B2CErrorTrf must exist before the report that filters on it is used.
    ''' </summary>
    Private Sub ChangementZenmelia_1_12_95()
        Dim rout As mEvroren.Routine

        ' Every field of the routine is filled in before it is handed to AddToDictio.
        rout.ChangeTab = False
        rout.RoutineType = e_RoutineType.StoredProc
        ' The four TEXT parameters are spliced into the query verbatim, in the order SELECT,
        ' fields, FROM/JOIN, pWhere, pGroup, pOrder. Callers therefore supply their own keywords,
        ' for example 'WHERE CR.NoPolice = ...' or 'ORDER BY NomAssure1'. CONCAT yields NULL when
        ' any piece is NULL, so callers pass empty strings for unused clauses rather than NULL.
        rout.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The procedure uses the default column list when pChamps trims to empty; otherwise the
        ' caller's list replaces it entirely. Default columns turn NULLs into empty strings. A
        ' missing DateDebut or DateFin becomes '1753-01-01', and present dates are formatted
        ' day-month-year. A vehicle year of 0 shows as blank. RueApp joins Rue and App and then
        ' trims, so Rue '12 Main' with App NULL gives '12 Main'. The emergency phone columns are
        ' empty when CD.SinSansFraisTel is NULL; otherwise they carry a French or English label
        ' prefix. Logo is always an empty string. Because both joins are inner joins, any
        ' CarteRose row without a matching branch or company detail row is left out. The finished
        ' text runs through PREPARE and EXECUTE, so its result set goes straight to the caller.
        rout.RoutineDefinition = "BEGIN 
DECLARE pRequete TEXT; 
DECLARE pChampsDefault TEXT; 
 
SET pChampsDefault = "" 
				IFNULL(CR.`SuccursaleDisplay`,'') AS SuccursaleDisplay, 
				IFNULL(CR.`NomAssure1`,'') AS NomAssure1, 
				IFNULL(CR.`NomAssure2`,'') AS NomAssure2, 
				IFNULL(CR.`Rue`,'') AS Rue, 
				IFNULL(CR.`App`,'') AS App, 
				IFNULL(CR.`Ville`,'') AS Ville, 
				IFNULL(CR.`Province`,'') AS Province, 
				IFNULL(CR.`CodePostal`,'') AS CodePostal, 
				IFNULL(TRIM(CONCAT(IFNULL(CR.`Rue`,''),' ',IFNULL(CR.`App`,''))),'') AS RueApp, 
				IFNULL(TRIM(CONCAT(IFNULL(CR.`Ville`,''),', ', IFNULL(CR.`Province`,''),' ', IFNULL(CR.`CodePostal`,''))),'') AS VilProvCP, 
				IFNULL(CR.`FKPolice`,'') AS FKPolice, 
				IFNULL(CR.`NoPolice`,'') AS NoPolice, 
				IFNULL(DATE_FORMAT(CR.`DateDebut`,'%d-%m-%Y'),'1753-01-01') AS DateDebut, 
				IFNULL(DATE_FORMAT(CR.`DateFin`,'%d-%m-%Y'),'1753-01-01') AS DateFin, 
				IFNULL(CR.`FKAssureur`,'') AS FKAssureur, 
				IFNULL(IF(CR.`AutoAnnee1` = 0,'', CR.AutoAnnee1),'') AS AutoAnnee1, 
				IFNULL(CR.`AutoMarque1`,'') AS AutoMarque1, 
				IFNULL(CR.`AutoSerie1`,'') AS AutoSerie1, 
				IFNULL(CR.`AutoVhCode1`,'') AS AutoVhCode1, 
				IFNULL(IF(CR.`AutoAnnee2` = 0,'', CR.AutoAnnee2),'') AS AutoAnnee2, 
				IFNULL(CR.`AutoMarque2`,'') AS AutoMarque2, 
				IFNULL(CR.`AutoSerie2`,'') AS AutoSerie2, 
				IFNULL(CR.`AutoVhCode2`,'') AS AutoVhCode2, 
				IFNULL(IF(CR.`AutoAnnee3` = 0,'', CR.AutoAnnee3),'') AS AutoAnnee3, 
				IFNULL(CR.`AutoMarque3`,'') AS AutoMarque3, 
				IFNULL(CR.`AutoSerie3`,'') AS AutoSerie3, 
				IFNULL(CR.`AutoVhCode3`,'') AS AutoVhCode3, 
				IFNULL(IF(CR.`AutoAnnee4` = 0,'', CR.AutoAnnee4),'') AS AutoAnnee4, 
				IFNULL(CR.`AutoMarque4`,'') AS AutoMarque4, 
				IFNULL(CR.`AutoSerie4`,'') AS AutoSerie4, 
				IFNULL(CR.`AutoVhCode4`,'') AS AutoVhCode4, 
				IFNULL(CR.`FKCieDetail`,'') AS FKCieDetail, 
				IFNULL(CR.`NomCie`,'') AS NomCie, 
				IFNULL(CR.`AddresseCie`,'') AS AddresseCie, 
				IFNULL(S.TelBurreau,'') AS TelBurreau, 
				IFNULL(S.TelFax,'') AS TelFax, 
				IFNULL(S.TelSansFrais,'') AS TelSansFrais, 
				TRIM(S.NomLongFR) AS NomSucc_FR, 
				TRIM(S.NomLongEN) AS NomSucc_EN, 
				TRIM(CONCAT(TRIM(IFNULL(Adresse1,'')),' ',TRIM(IFNULL(Adresse2,'')))) AS AdressSuc, 
				TRIM(IFNULL(MsgEnTeteFR,'')) SuccEnTete_FR, 
				TRIM(IFNULL(MsgEnTeteEN,'')) SuccEnTete_EN, 
				'' AS Logo, 
				IFNULL(CR.`Flotte`,'') AS Flotte,
				IF(CD.SinSansFraisTel IS NULL,'',CONCAT('urgence-sinistre: ',CD.SinSansFraisTel)) AS SinTelSansFrais_FR,
				IF(CD.SinSansFraisTel IS NULL,'',CONCAT('emergency-disaster: ',CD.SinSansFraisTel)) AS SinTelSansFrais_EN""; 
 
SET pRequete = ""FROM CarteRose AS CR 
                JOIN Succursales AS S  
                  ON S.ID = CR.FKSuccursale
				JOIN CieDetails AS CD
				  ON CD.PKCieDetail = CR.FKCieDetail""; 
 
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""SELECT "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
END IF;           
        PREPARE stmt FROM @pRequete; 
EXECUTE stmt; 
END"
        ' Registers the routine under the name SP_V_CarteRoses, with its type, parameter list and
        ' body as set above.
        AddToDictio("SP_V_CarteRoses", rout)

        ' Passes the table and column name together with the full ALTER statement. The new column
        ' defaults to 'ask' and is positioned AFTER TacheAutomatique, so that column must already
        ' exist. The backslash before the apostrophe in the column comment is MySQL's escape
        ' inside a quoted string.
        G_DBConnection.AddColumnToTable("Succursales", "TacheImmageDelete", "ALTER TABLE `Succursales` " & _
                                 "ADD COLUMN `TacheImmageDelete` ENUM('yes','no','ask') CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'ask'  NULL  " & _
                                 "COMMENT 'Savoir si on efface les images apres l\'avoir transferer dans une tache' AFTER `TacheAutomatique`;")

        ' Passes 'TEXT' as the target type beside the full CHANGE statement, which keeps the
        ' column name and makes it a nullable utf8 TEXT column.
        G_DBConnection.AlterColumnToTable("Sinistres", "Circonstances", "TEXT", "ALTER TABLE `Sinistres` " & _
                                            "CHANGE `Circonstances` `Circonstances` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL;")

        ' Looks for a task type with key 8 and, when the count is zero, inserts a French/English
        ' description with code 'B'.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TacheAutomatiqueType WHERE PKTacheAutomatiqueType = 8") = 0 Then G_DBConnection.ExecuteNonQueryDistant("insert into `TacheAutomatiqueType` (`DescFR`, `DescEN`, `Code`) values('Download appel B2B2C','Download B2B2C calls','B');")

        ' The new column is placed AFTER B2B2CAddressIP, which must already be present in
        ' Succursales.
        G_DBConnection.AddColumnToTable("Succursales", "B2B2CMonthBeforeTrf", "ALTER TABLE `Succursales` " & _
                                 "ADD COLUMN `B2B2CMonthBeforeTrf` SMALLINT(2) NULL AFTER `B2B2CAddressIP`;")


        ' The column defaults to 0. The ListB2B2CMalTransfere report inserted next filters on it,
        ' so this column must exist before that report is run.
        G_DBConnection.AddColumnToTable("FilesSansPapier", "B2B2CErrorTrf", "ALTER TABLE `FilesSansPapier` " & _
                                        "ADD COLUMN `B2B2CErrorTrf` TINYINT(1) DEFAULT 0  NULL AFTER `B2B2CUniqueId`;")

        ' Inserts the report only when no row with this Ident exists. VB passes the \r\n and \'
        ' sequences through literally, and MySQL turns them into line breaks and quotes inside the
        ' string literals. The Tables value carries its own WHERE clause: files of type B2B2C that
        ' are not deleted, have a unique id and have B2B2CErrorTrf set. Grouping by PKFile with
        ' MIN(B.StartTime) gives one row per file, dated by its earliest joined B2B2C call.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'ListB2B2CMalTransfere'") = 0 Then G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine & _
"values('0','ListB2B2CMalTransfere','Liste des appel B2B2C transfert en erreur','Liste des appel B2B2C transfert en erreur','Liste des appel B2B2C transfert en erreur','Liste des appel B2B2C transfert en erreur',NULL,NULL,'FSP.`PKFile`,\r\n" & _
"FSP.`FileName`, \r\n" & _
"FSP.`FKFicheClient`, \r\n" & _
"FSP.`FKPolice`, \r\n" & _
"MIN(B.StartTime) AS DateInserted, \r\n" & _
"FSP.B2B2CUniqueId','FilesSansPapier AS FSP" & _
"\r\nJOIN B2B2C AS B" & _
"\r\n  ON B.UniqueID = FSP.B2B2CUniqueId\r\n" & _
"JOIN Succursales AS S" & _
"\r\n  ON S.ID = FSP.FKSuccursale" & _
"\r\nWHERE FSP.B2B2CUniqueId IS NOT NULL\r\n" & _
"  AND FSP.FileType = \'B2B2C\'\r\n" & _
"  AND NOT FSP.Deleted" & _
"\r\n  AND `B2B2CErrorTrf`',NULL," & _
"'GROUP BY FSP.PKFile',NULL,NULL,NULL,NULL,NULL,NULL,'',NULL,'Evroren',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','B2B2C','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-09-29 12:06:41');")

' Builds the DepotAutre report row over SP_V_OperationDetail, with one row per NumOperation.
' Amounts are multiplied by -1, so a stored MontantBrut of -50 with no other charges shows as 50.
' The WHERE keeps code E rows except sub-code ACP, and code ACP rows except sub-code T, and only
' where some amount is non-zero. For NSF rows it drops sub-code Y; for other rows it keeps only
' unreversed ones. The Order slot holds a LIMIT of 2^64−1, the largest unsigned 64-bit value.
' FooterSum repeats the sums with blank labels. The FR and EN footer texts hold per-sub-code total
' queries.
If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'DepotAutre';", 0) > 1 Then G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine & _
"values('0','DepotAutre','Dépôt autre','Other Deposit','Dépôt autre','Other deposit','FKClient,Nom,DateEff,LCSC_DescCourteFR,LCSC_DescCourteEN,MontantTotal','FKClient,Nom,DateEff,LCSC_DescCourteFR,LCSC_DescCourteEN,FKCodeSousCode,MontantTotal',' GROUP_CONCAT(DISTINCT O.FKClient  SEPARATOR \' | \') AS FKClient,\r\n GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Prenom,\' \',Cli.Nom)) SEPARATOR \' | \') AS Nom,\r\n GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Nom,\' \',Cli.Prenom)) SEPARATOR \' | \') AS NomInvert,\r\n O.DateEff,\r\n LCSC.DescCourteFR as LCSC_DescCourteFR,\r\n LCSC.DescCourteEN as LCSC_DescCourteEN,\r\n O.FKCodeSousCode,\r\n Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut,\r\n SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, \r\n O.Reference'," & _
"'SP_V_OperationDetail','((LCSC.`Code` = \'E\' AND LCSC.SousCode <> \'ACP\') OR (LCSC.`Code` = \'ACP\' AND LCSC.SousCode <> \'T\')) AND (O.MontantBrut <> 0 OR O.FDMontant <> 0 OR O.Honoraire <> 0 OR O.MontantTaxe <> 0) AND IF(O.NSF <> 0,O.SousCode <> \'Y\', O.Renverse = 0)','Group By O.`NumOperation`',NULL,'LIMIT 18446744073709551615',' \'\' AS FKClient,\r\n \'\' AS Nom,\r\n \'\' AS NomInvert,\r\n \'\' AS DateEff,\r\n \'\' as LCSC_DescCourteFR,\r\n \'\' AS LCSC_DescCourteEN,\r\n \'\' AS FKCodeSousCode,\r\n Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut,\r\n SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, \'\' AS Reference'," & _
"'Groupe\r\nTexte|Execute\r\nSELECT CAST(CONCAT(\""Total (\"",DescCourteFR,\""):\"",DescMoyenFR) AS CHAR) AS \""C0\"", \""Sum(MontantTotal)\"" AS \""C2\"", CAST(CONCAT(\""FKCodeSousCode IN (\"",GROUP_CONCAT(PKCodeSousCode),\"")\"")AS CHAR) AS \""C3\"" FROM LstCodeSousCodes WHERE `AfficherDansDepotJournalier` <> 0 GROUP BY SousCode','Groupe\r\nTexte|Execute\r\nSELECT CAST(CONCAT(\""Total (\"",DescCourteEN,\""):\"",DescMoyenEN) AS CHAR) AS \""C0\"", \""Sum(MontantTotal)\"" AS \""C2\"", CAST(CONCAT(\""FKCodeSousCode IN (\"",GROUP_CONCAT(PKCodeSousCode),\"")\"")AS CHAR) AS \""C3\"" FROM LstCodeSousCodes WHERE `AfficherDansDepotJournalier` <> 0 GROUP BY SousCode',NULL,'Date,DatePer,Producteur,Sous-Agent,User,TypeAction,Assureur,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2014-12-03 11:12:09');")

        ' One ALTER adds two columns, but only eDocAssureur is passed as the column name.
        ' eDocClasse follows it, and eDocAutoTask must already exist.
        G_DBConnection.AddColumnToTable("Succursales", "eDocAssureur", "ALTER TABLE `Succursales`   " & vbNewLine & _
                                            "  ADD COLUMN `eDocAssureur` VARCHAR(500) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `eDocAutoTask`," & vbNewLine & _
                                            "  ADD COLUMN `eDocClasse` VARCHAR(150) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `eDocAssureur`;")


        ' With no AFTER clause, MySQL appends this column at the end of the table. The
        ' BigDescriptionSansPapier step later positions its own column after this one.
        G_DBConnection.AddColumnToTable("EmployesPreference", "RafraichirTache", "ALTER TABLE `EmployesPreference` ADD COLUMN `RafraichirTache` TINYINT(1) DEFAULT 0  NULL;")


        ' Replaces the Tables part of the BordereauPolice report. CPM takes the highest DLSequence
        ' per client and policy. CP and CC are then joined only on that sequence, so a policy with
        ' CommProp sequences 1, 2 and 3 contributes only row 3 and the CommChantier row numbered
        ' 3. The left joins keep operations that have no commission, site, employer, class,
        ' financier or branch data.
        UpdateRapportTable.UpdateTable("BordereauPolice", "Operation AS O " & vbNewLine & _
                                       "JOIN CieDetails AS CD " & vbNewLine & _
                                       "  ON CD.PKCieDetail = O.FKCie " & vbNewLine & _
                                       "JOIN Emetteur AS E " & vbNewLine & _
                                       "  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies " & vbNewLine & _
                                       "JOIN LstCodeSousCodes AS LCSC " & vbNewLine & _
                                       "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & vbNewLine & _
                                       "JOIN Polices AS P " & vbNewLine & _
                                       "  ON P.`FKFicheClient` = O.`FKClient` " & vbNewLine & _
                                       "  AND P.`PoliceNum` = O.`FkPolice` " & vbNewLine & _
                                       "JOIN Clients AS C " & vbNewLine & _
                                       "  ON C.`PKClient` = P.`FKAssure` " & vbNewLine & _
                                       "LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM " & vbNewLine & _
                                       "  ON CPM.FKFicheClient = P.`FKFicheClient` " & vbNewLine & _
                                       "  AND CPM.NoPolice = P.`PoliceNum` " & vbNewLine & _
                                       "LEFT JOIN CommProp AS CP " & vbNewLine & _
                                       "  ON CP.`FKFicheClient` = P.`FKFicheClient` " & vbNewLine & _
                                       "  AND CP.`NoPolice` = P.`PoliceNum` " & vbNewLine & _
                                       "  AND CP.`DlSequence` = CPM.MaxSequence " & vbNewLine & _
                                       "LEfT JOIN CommChantier AS CC " & vbNewLine & _
                                       "  ON CC.`FKFicheClient` = P.`FKFicheClient` " & vbNewLine & _
                                       "  AND CC.`NoPolice` = P.`PoliceNum` " & vbNewLine & _
                                       "  AND CC.`DlSequence` = CPM.MaxSequence " & vbNewLine & _
                                       "LEFT JOIN `CommChantierChoix` AS CA " & vbNewLine & _
                                       "  ON CA.`PKCommChantierChoix` = CC.`FKAffectation` " & vbNewLine & _
                                       "LEFT JOIN `CommChantierChoix` AS CT " & vbNewLine & _
                                       "  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj` " & vbNewLine & _
                                       "LEFT JOIN `CommChantierChoix` AS CM " & vbNewLine & _
                                       "  ON CM.`PKCommChantierChoix` = CC.`FKMateriel` " & vbNewLine & _
                                       "LEFT JOIN Employers AS EP " & vbNewLine & _
                                       "  ON EP.`PKEmployer` = P.`FKEmployer` " & vbNewLine & _
                                       "LEFT JOIN Classes AS CL " & vbNewLine & _
                                       "  ON CL.`PKClasse` = P.`FKClasse` " & vbNewLine & _
                                       "LEFT JOIN `Financiers` AS FI  " & vbNewLine & _
                                       "  ON FI.`PKFinancier` = P.`FKFinancier`" & vbNewLine & _
                                       "LEFT JOIN Succursales AS S" & vbNewLine & _
                                       "  ON S.ID = O.FKSuccursale", UpdateRapportCol.Tables)

        ' Replaces the SELECT list of the same report. Sums run over the operations of each output
        ' group. Prime removes the Flex percentage before rounding: Prime 1100 with Flex 10 gives
        ' 1100/1.10 = 1000. TypePol is 'A' for FKMode 1 and 'D' for any other mode. The material
        ' text is the label alone when CM.Fixed is set; otherwise the label is followed by ': '
        ' and CC.MaterielText. PrimeNette is gross amount minus company commission, summed.
        UpdateRapportTable.UpdateTable("BordereauPolice", "CD.`NomMoyenFR`," & vbNewLine & _
                                       "CD.`NomMoyenEN`," & vbNewLine & _
                                       "IF(P.`FKMode` = 1,'A','D') AS TypePol," & vbNewLine & _
                                       "CL.`DescCourtFR`," & vbNewLine & _
                                       "CL.`DescCourtEN`," & vbNewLine & _
                                       "TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd," & vbNewLine & _
                                       "P.`FKFicheClient`," & vbNewLine & _
                                       "P.`Solde`," & vbNewLine & _
                                       "P.`PoliceNum`," & vbNewLine & _
                                       "REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier," & vbNewLine & _
                                       "TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier," & vbNewLine & _
                                       "TRIM(IFNULL(CC.App,'')) AS AppChantier," & vbNewLine & _
                                       "TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier," & vbNewLine & _
                                       "TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier," & vbNewLine & _
                                       "IFNULL(CA.`Display_EN`,'') AS AffectationEN," & vbNewLine & _
                                       "IFNULL(CA.`Display_FR`,'') AS AffectationFR," & vbNewLine & _
                                       "IFNULL(CT.`Display_EN`,'') AS TypeChantierEN," & vbNewLine & _
                                       "IFNULL(CT.`Display_FR`,'') AS TypeChantierFR," & vbNewLine & _
                                       "CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN," & vbNewLine & _
                                       "CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR," & vbNewLine & _
                                       "P.`NoPolice`, " & vbNewLine & _
                                       "TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom," & vbNewLine & _
                                       "C.`Rue`," & vbNewLine & _
                                       "C.`Ville`," & vbNewLine & _
                                       "C.`Province`," & vbNewLine & _
                                       "C.`CodePostal`," & vbNewLine & _
                                       "CP.`LimParSin`," & vbNewLine & _
                                       "CP.`LimParYear`," & vbNewLine & _
                                       "CP.`Franchise`," & vbNewLine & _
                                       "CP.`NbRepresentant`," & vbNewLine & _
                                       "CAST(P.`DateEffective` AS DATE) AS `DateEffective`," & vbNewLine & _
                                       "CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`," & vbNewLine & _
                                       "SUM(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime," & vbNewLine & _
                                       "CP.`Flex`," & vbNewLine & _
                                       "CP.`PrimeAnnuel`," & vbNewLine & _
                                       "SUM(O.`MontantBrut`) AS MontantBrut," & vbNewLine & _
                                       "SUM(O.`FDMontant` + O.Honoraire) AS `Frais`," & vbNewLine & _
                                       "SUM(O.`MontantTaxe`) AS MontantTaxe," & vbNewLine & _
                                       "SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`," & vbNewLine & _
                                       "SUM(O.`MontantComiComp`) AS MontantComiComp," & vbNewLine & _
                                       "SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`," & vbNewLine & _
                                       "IFNULL(FI.ShortCode,'') AS Financement," & vbNewLine & _
                                       "CP.`CDPSF`," & vbNewLine & _
                                       "S.NomLongFR AS NomSucc", UpdateRapportCol.SelectColumns)

        ' Sets the UI value for BordereauPolice to this comma-separated list of filter names.
        UpdateRapportTable.UpdateTable("BordereauPolice", "Date,DateEff,DateOp,DatePer,Succursale,Emetteur", UpdateRapportCol.UI)

        ' One ALTER adds three columns under the name AjusterAZero. AjusterAZero goes at the end
        ' of the table, AjustSupA follows it and AjustInfA follows AjustSupA, so the statement
        ' depends on its own clause order.
        G_DBConnection.AddColumnToTable("Succursales", "AjusterAZero", "ALTER TABLE `Succursales` " & vbNewLine & _
                                                                          "ADD COLUMN `AjusterAZero` TINYINT(1) DEFAULT 0  NULL ," & vbNewLine & _
                                                                          "ADD COLUMN `AjustSupA` DECIMAL(12,2) NULL AFTER `AjusterAZero`," & vbNewLine & _
                                                                          "ADD COLUMN `AjustInfA` DECIMAL(12,2) NULL AFTER `AjustSupA`;")

        ' Adds a nullable flag that defaults to 0, appended at the end of Polices.
        G_DBConnection.AddColumnToTable("Polices", "HasSoldeReporter", "ALTER TABLE `Polices` " & _
                                             "ADD COLUMN `HasSoldeReporter` TINYINT(1) DEFAULT 0  NULL;")

        ' Inserts EncFinancier only when it is absent. Its Tables value is a two-part UNION, and
        ' both parts contain {0}, so whatever fills that placeholder filters both. The first part
        ' makes one bold summary row per NumOperation with a PutInOneText line. The second lists
        ' each operation under NumOperation + 0.5. With ORDER BY NumOperation, PkOperation,
        ' operation 42's summary sorts at 42, its detail lines at 42.5, and both come before 43.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'EncFinancier'") = 0 Then G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine & _
"values('0','EncFinancier','Encaissement financié','Encaissement financié','Encaissement financié','Encaissement financié','FKClient,FkPolice,NomLongFR,NomLongEN,DescMoyenFR,DescMoyenEN,MontantBrut,NonTaxable,MontantTaxe,Honoraire,FDMontant','FKClient,FkPolice,NomLongFR,NomLongEN,DescMoyenFR,DescMoyenEN,MontantBrut,NonTaxable,MontantTaxe,Honoraire,FDMontant','O.FKClient, \r\nO.FkPolice, \r\nF.NomLongFR, \r\nF.NomLongEN, \r\nLCSC.DescMoyenFR, \r\nLCSC.DescMoyenEN, \r\nSUM(O.MontantBrut) AS MontantBrut, \r\nSUM(O.NonTaxable) AS NonTaxable, \r\nSUM(O.MontantTaxe) AS MontantTaxe, \r\nSUM(Honoraire) AS Honoraire, \r\nSUM(FDMontant) AS FDMontant, \r\nNumOperation AS NumOperation, \r\nMIN(PkOperation) AS PkOperation, \r\n1 AS NeeToBeBold, 1 AS PutInOne, \r\nCONCAT(F.NomLongFR,\'    Date: \',DATE_FORMAT(O.DateEff,\'%Y-%m-%d\'),\'    Total: \',SUM(MontantBrut+MontantTaxe+Honoraire+FDMontant),\'$\') AS PutInOneText','Operation AS O\r\nJOIN Financiers AS F\r\n  ON F.PKFinancier = O.FKFinancier\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode\r\nWHERE FKFinancier <> 0 AND LCSC.GroupEncaisser \r\nAND {0}\r\nGROUP BY NumOperation\r\nUNION\r\nSELECT O.FKClient, O.FkPolice, F.NomLongFR, F.NomLongEN, \r\nLCSC.DescMoyenFR, LCSC.DescMoyenEN, O.MontantBrut, O.NonTaxable, \r\nO.MontantTaxe, Honoraire, FDMontant, NumOperation +0.5 AS NumOperation, \r\nO.PkOperation, 0 AS NeeToBeBold, 0 AS PutInOne, \'\' AS PutInOneText\r\nFROM Operation AS O\r\nJOIN Financiers AS F\r\n  ON F.PKFinancier = O.FKFinancier\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode\r\nWHERE FKFinancier <> 0 AND LCSC.GroupEncaisser\r\nAND {0}',NULL,NULL,NULL,'ORDER BY NumOperation, PkOperation',NULL,NULL,NULL,NULL,'Date,DatePer','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-10-11 15:59:03');")

' Places the flag AFTER RafraichirTache, so the earlier step that adds RafraichirTache must have
' run first.
G_DBConnection.AddColumnToTable("EmployesPreference", "BigDescriptionSansPapier", "ALTER TABLE `EmployesPreference` " & _
                                   "ADD COLUMN `BigDescriptionSansPapier` TINYINT(1) DEFAULT 0  NULL AFTER `RafraichirTache`;")


        ' The same statement also narrows Code to VARCHAR(1) while adding IsQuestionnaire; only
        ' IsQuestionnaire is passed as the column name.
        G_DBConnection.AddColumnToTable("QuickMessage", "IsQuestionnaire", "ALTER TABLE `QuickMessage` " & _
                                           "CHANGE `Code` `Code` VARCHAR(1) CHARSET utf8 COLLATE utf8_unicode_ci NULL," & _
                                           " ADD COLUMN `IsQuestionnaire` TINYINT(1) DEFAULT 0  NULL;")

        ' Adds the same flag to Taches, AFTER FKPriorite, which must already exist.
        G_DBConnection.AddColumnToTable("Taches", "IsQuestionnaire", "ALTER TABLE `Taches` " & _
                                   "ADD COLUMN `IsQuestionnaire` TINYINT(1) DEFAULT 0  NULL AFTER `FKPriorite`;")

    End Sub
End Module
