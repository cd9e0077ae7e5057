' Applies database schema and data changes through G_DBConnection, grouped under Changements_
' methods that call their step methods in a fixed order. The steps add or retype columns, insert
' report definitions and reference rows when a count query shows they are absent, and rewrite
' report SQL that is stored as text in Rapports. One MySQL function is dropped and recreated. One
' stored procedure is not run here; its definition is built as a Routine value and passed to
' AddToDictio under its name. Many steps check the data first, so that running them again changes
' nothing.
Imports System.Collections.Generic

Partial Public Module Changement_1_09

    ''' <summary>
    ''' Widens a percentage column and adds the Operation_Nouvelle report definition when it is
    ''' missing.
    ''' </summary>
    Private Sub ChangementDavid_1_9_24()
        ' DECIMAL(12,2) keeps ten digits before the point and two after, so the largest value is
        ' 9999999999.99, and NULL stays allowed.
        G_DBConnection.AlterColumnToTable("HabiAvenants", "Pourcentage", "DECIMAL(12,2)", "alter table `HabiAvenants` change `Pourcentage` `Pourcentage` DECIMAL(12,2) NULL", False)

        ' The row is inserted only when no Rapports row has this Ident, so a rerun adds no
        ' duplicate. Inside the literal, quotes of the stored SQL are written as \' because they
        ' sit within MySQL single-quoted strings. The Tables field names SP_V_OperationDetail and
        ' the Where field holds O.Code = 'N'.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident = 'Operation_Nouvelle'", 0) = 0 Then
            ' The stored MontantTotal adds gross, tax, Honoraire, FDMontant and FDMontantTaxe,
            ' each NULL counted as 0; for example 100 + 9 + 5 + NULL + NULL gives 114. The
            ' FooterSum text repeats every alias, with blanks for text fields and SUM for amounts.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','Operation_Nouvelle','Opérations de nouvelle','New operations','Liste des opérations de nouvelle','New  Operations list','FKClient,Nom,Ci_NomCourtFR,Ci_NomCourtEN,NoIARD,FkPolice,NumOperation,Cl_DescCourtFR,Cl_DescCourtEN,RaisonDesc,DateOp,DateEff,MontantBrut,Hon,FD, O_MontantComiComp, O_TauxComiComp,O_TauxComiProd,O_MontantComiProd,O_NonTaxable,O_MontantTaxe,O_TauxTaxe,E_NomComplet,LCSC_DescFR,LCSC_DescEN,MontantTotal,O_TauxComiComp,O_MontantComiComp,OperR_DescFR,OperR_DescEN',NULL,'O.FKClient,	 TRIM(CONCAT(Cli.Prenom,\' \',Cli.Nom)) AS Nom, 	 TRIM(CONCAT(Cli.Nom,\' \',Cli.Prenom)) AS NomInvert,	 Ci.NomCourtFR as Ci_NomCourtFR,	 Ci.NomCourtEN as Ci_NomCourtEN,	 O.NoIARD,	 O.FkPolice,	 O.NumOperation,	 Cl.DescCourtFR as Cl_DescCourtFR,	 Cl.DescCourtEN as Cl_DescCourtEN,	 O.RaisonDesc,	 O.DateOp,	 O.DateEff,	 O.Code, 	 P.FKStatusPolice,	 O.MontantBrut AS MontantBrut,	 O.MontantBrut AS MontantReel,	 IFNULL(O.Honoraire,0) AS Hon,	 if( NOT (O.Code in (\'DIV\') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS FD,	 if( (O.Code in (\'DIV\') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS Interets,	 `O`.`MontantComiComp` AS `O_MontantComiComp`,	 `O`.`TauxComiComp`           AS `O_TauxComiComp`,	 `O`.`TauxComiProd`           AS `O_TauxComiProd`,	 `O`.`MontantComiProd` AS `O_MontantComiProd`,	 `O`.`NonTaxable`            AS `O_NonTaxable`,	 `O`.`MontantTaxe` AS `O_MontantTaxe`,	 `O`.`MontantTaxe` AS TaxeReel,	 `O`.`TauxTaxe`             AS `O_TauxTaxe`,	 CONCAT(`E`.`Prenom`, \' \', `E`.`Nom`)   AS `E_NomComplet`,	 `LCSC`.`NotesFR`             AS `LCSC_DescFR`,	 `LCSC`.`NotesEN`             AS `LCSC_DescEN`,	 (IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0)) AS MontantTotal,	 O.Reference,OperR.DescFR AS OperR_DescFR,OperR.DescEN AS OperR_DescEN,O.RaisonCode','SP_V_OperationDetail','O.Code = \'N\'','Group By O.NumOperation, O.PkOperation','','LIMIT 18446744073709551615','\'\' AS FKClient,	 \'\' AS Nom, 	 \'\' AS NomInvert,	 \'\' as Ci_NomCourtFR,	 \'\'as Ci_NomCourtEN,	 \'\' AS NoIARD,	 \'\' AS FkPolice,	 \'\' AS NumOperation,	 \'\' AS Cl_DescCourtFR,	 \'\' as Cl_DescCourtEN,	 \r\n\'\' AS RaisonDesc,	 \'\' AS DateOp,	 \'\' AS DateEff,	 \'\' AS Code, 	 \'\' AS FKStatusPolice,	 SUM(O.MontantBrut) AS MontantBrut,	 SUM(O.MontantBrut) AS MontantReel,	 SUM(IFNULL(O.Honoraire,0)) AS Hon,	 \r\nSUM(if( NOT (O.Code in (\'DIV\') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS FD,	 SUM(if( (O.Code in (\'DIV\') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS Interets,	 \r\nSUM(`O`.`MontantComiComp`) AS `O_MontantComiComp`,	 \'\' AS `O_TauxComiComp`,	 \'\'           AS `O_TauxComiProd`,	 SUM(`O`.`MontantComiProd`) AS `O_MontantComiProd`,\r\nSUM(`O`.`NonTaxable`)            AS `O_NonTaxable`,	 SUM(`O`.`MontantTaxe`) AS `O_MontantTaxe`,	 SUM(`O`.`MontantTaxe`) AS TaxeReel,	 \'\'             AS `O_TauxTaxe`,	 \r\n\'\'   AS `E_NomComplet`,	 \'\'             AS `LCSC_DescFR`,	 \'\'             AS `LCSC_DescEN`,	 \r\nSUM((IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0))) AS MontantTotal,	 \'\' AS Reference, \'\' AS OperR_DescFR, \'\' AS OperR_DescEN,\'\' AS RaisonCode',NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,Sous-Agent,User,Assureur,Module,Succursale','ChampDatePerName','Evroren','O.FKSuccursale','O.FKModule','O.DateEff','','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','User',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2014-05-01 15:29:13');")
        End If
    End Sub

    ''' <summary>
    ''' Retypes an event parent column, adds a user right, adds NoPolice to the Operation_Annulation
    ''' report, and adds an invoiced total column to AutoProp and HabiProp.
    ''' </summary>
    Private Sub ChangementKevin_1_9_24()
        ' BIGINT(20) UNSIGNED NULL accepts 0 up to 2^64−1, or NULL; negative values are refused.
        G_DBConnection.AlterColumnToTable("EventTemporel", "IDEventTempParent", "BIGINT(20) UNSIGNED", "ALTER TABLE `EventTemporel` " & _
                                                                                        " CHANGE `IDEventTempParent` `IDEventTempParent` BIGINT(20) UNSIGNED NULL;", False)

        ' The column name contains hyphens, so it must be quoted with backticks. Existing and new
        ' rows get 0, and the column is placed right after D_Client_Changer-Producteur.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Client_Changer-Producteur-Si-Prospect", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Client_Changer-Producteur-Si-Prospect` TINYINT(1) DEFAULT 0  NULL AFTER `D_Client_Changer-Producteur`;", True, "DATABASE()")

        ' The LIKE test acts as the done marker: once the new SelectColumns, which contains
        ' P.NoPolice, is stored, the count is nonzero and the update is skipped. With no
        ' Operation_Annulation row the count is also 0, and the Ident condition then selects no
        ' row.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident = 'Operation_Annulation' AND SelectColumns LIKE '%P.NoPolice%'", 0) = 0 Then
            Dim dic As New Dictionary(Of String, String)
            ' P.NoPolice goes right after O.FkPolice; the other aliases keep their previous order.
            dic.Add("SelectColumns", "O.FKClient,	 TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Nom, 	 TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS NomInvert,	 Ci.NomCourtFR AS Ci_NomCourtFR,	 Ci.NomCourtEN AS Ci_NomCourtEN,	 O.NoIARD,	 O.FkPolice,	P.NoPolice,	 O.NumOperation,	 Cl.DescCourtFR AS Cl_DescCourtFR,	 Cl.DescCourtEN AS Cl_DescCourtEN,	 O.RaisonDesc,	 O.DateOp,	 O.DateEff,	 O.Code, 	 P.FKStatusPolice,	 O.MontantBrut AS MontantBrut,	 O.MontantBrut AS MontantReel,	 IFNULL(O.Honoraire,0) AS Hon,	 IF( NOT (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS FD,	 IF( (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS Interets,	 `O`.`MontantComiComp` AS `O_MontantComiComp`,	 `O`.`TauxComiComp`           AS `O_TauxComiComp`,	 `O`.`TauxComiProd`           AS `O_TauxComiProd`,	 `O`.`MontantComiProd` AS `O_MontantComiProd`,	 `O`.`NonTaxable`            AS `O_NonTaxable`,	 `O`.`MontantTaxe` AS `O_MontantTaxe`,	 `O`.`MontantTaxe` AS TaxeReel,	 `O`.`TauxTaxe`             AS `O_TauxTaxe`,	 CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)   AS `E_NomComplet`,	 `LCSC`.`NotesFR`             AS `LCSC_DescFR`,	 `LCSC`.`NotesEN`             AS `LCSC_DescEN`,	 (IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0)) AS MontantTotal,	 O.Reference,OperR.DescFR AS OperR_DescFR,OperR.DescEN AS OperR_DescEN,O.RaisonCode")
            ' The footer list mirrors SelectColumns alias for alias, including a blank NoPolice at
            ' the same position. Keep the two lists in step when either is changed.
            dic.Add("FooterSum", "'' AS FKClient,	 '' AS Nom, 	 '' AS NomInvert,	 '' AS Ci_NomCourtFR,	 ''AS Ci_NomCourtEN,	 '' AS NoIARD,	 '' AS FkPolice,	 '' AS NoPolice,	 '' AS NumOperation,	 '' AS Cl_DescCourtFR,	 '' AS Cl_DescCourtEN,	             '' AS RaisonDesc,	 '' AS DateOp,	 '' AS DateEff,	 '' AS CODE, 	 '' AS FKStatusPolice,	 SUM(O.MontantBrut) AS MontantBrut,	 SUM(O.MontantBrut) AS MontantReel,	 SUM(IFNULL(O.Honoraire,0)) AS Hon,	 SUM(IF( NOT (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS FD,	 SUM(IF( (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS Interets,	 SUM(`O`.`MontantComiComp`) AS `O_MontantComiComp`,	 '' AS `O_TauxComiComp`,	 ''           AS `O_TauxComiProd`,	 SUM(`O`.`MontantComiProd`) AS `O_MontantComiProd`,SUM(`O`.`NonTaxable`)            AS `O_NonTaxable`,	 SUM(`O`.`MontantTaxe`) AS `O_MontantTaxe`,	 SUM(`O`.`MontantTaxe`) AS TaxeReel,	 ''             AS `O_TauxTaxe`,	             ''   AS `E_NomComplet`,	 ''             AS `LCSC_DescFR`,	 ''             AS `LCSC_DescEN`,	 SUM((IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0))) AS MontantTotal,	 '' AS Reference, '' AS OperR_DescFR, '' AS OperR_DescEN,'' AS RaisonCode")
            ' NoPolice joins the default visible fields right after FkPolice.
            dic.Add("ChampsVisibleDefault", "FKClient,Nom,Ci_NomCourtFR,Ci_NomCourtEN,NoIARD,FkPolice,NoPolice,NumOperation,Cl_DescCourtFR,Cl_DescCourtEN,RaisonDesc,DateOp,DateEff,MontantBrut,Hon,FD, O_MontantComiComp, O_TauxComiComp,O_TauxComiProd,O_MontantComiProd,O_NonTaxable,O_MontantTaxe,O_TauxTaxe,E_NomComplet,LCSC_DescFR,LCSC_DescEN,MontantTotal,O_TauxComiComp,O_MontantComiComp,OperR_DescFR,OperR_DescEN")
            ' All three fields are sent in one Update keyed on the report's Ident.
            G_DBConnection.Update("Rapports", dic, "Ident = 'Operation_Annulation'", False)
        End If

        ' The ALTER and an UPDATE are passed as one statement string, so existing rows get
        ' TotPrmFacture copied from TotPrm instead of staying at the 0.00 default. For example, a
        ' row with TotPrm 850.00 gets TotPrmFacture 850.00.
        G_DBConnection.AddColumnToTable("AutoProp", "TotPrmFacture", "ALTER TABLE `AutoProp` ADD COLUMN `TotPrmFacture` DECIMAL(12,2) DEFAULT 0.00  NULL AFTER `TotPrm`;UPDATE AutoProp SET TotPrmFacture = TotPrm;", False, "DATABASE()")

        ' Same change as for AutoProp, applied to HabiProp.
        G_DBConnection.AddColumnToTable("HabiProp", "TotPrmFacture", "ALTER TABLE `HabiProp` ADD COLUMN `TotPrmFacture` DECIMAL(12,2) DEFAULT 0.00  NULL AFTER `TotPrm`;UPDATE HabiProp SET TotPrmFacture = TotPrm;", False, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Runs the stored procedure step first, then the data step.
    ''' </summary>
    Private Sub Changements_1_9_25()
        ChangementStoredProc_1_9_25()
        ChangementMaxime_1_9_25()
    End Sub

    ''' <summary>
    ''' Builds the SP_V_HistoriqueSomme definition and hands it to AddToDictio; no SQL is sent to
    ''' the database in this method.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_25()
        Dim Routinee As Routine = Nothing
        ' The procedure assembles its query text at call time from the parameters below, then runs
        ' it with PREPARE and EXECUTE.
        Routinee.RoutineType = e_RoutineType.StoredProc
        ' The parameters are spliced in as raw SQL, joined only by spaces, so callers pass
        ' complete clauses, e.g. "WHERE O.FKClient = 12", "GROUP BY O.NumOperation", "ORDER BY
        ' O.DateOp". In MySQL, CONCAT returns NULL if any argument is NULL, so empty strings are
        ' needed rather than NULL.
        Routinee.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The net is the summed gross plus tax, taken as 0 for TypePol 'D' with codes N, P, Q, R,
        ' X, A or DEP and for codes ACP and PRE, plus summed Honoraire and FDMontant. Debit holds
        ' the net when it is at least 0.00000001. Credit holds its negation when it is at most
        ' −0.00000001. A zero net, DUP and the excluded cases give NULL in both. For example, 100
        ' + 9 + 5 + 0 gives Debit 114.00, while −50 − 4.50 gives Credit 54.50.
        Routinee.RoutineDefinition = "BEGIN 		DECLARE pRequete TEXT; 	DECLARE pChampsDefault TEXT; 	 	SET pChampsDefault = ""  	`O`.`PkOperation`         AS `PkOperation`, 	`O`.`FKClient`            AS `FKClient`, 	`O`.`Reference`           AS `Reference`, 	SUM(`O`.`MontantBrut`)    AS `MontantBrut`, 	SUM(`O`.`MontantTaxe`)    AS `MontantTaxe`, 	`O`.`NumOperation`        AS `NumOperation`, 	`O`.`RenversementNumOper` AS `RenversementNumOper`, 	`O`.`Renverse`            AS `Renverse`, 	`O`.`Code`                AS `Code`, 	`O`.`SousCode`            AS `SousCode`, 	`O`.`FKSuccursale`        AS `Succursale`, 	`O`.`FKModule`            AS `Module`, 	`O`.`RaisonCode`          AS `RaisonCode`,IFNULL(O.NewTauxComiComp,O.TauxComiComp) AS TauxComiUsed, 	`LCS`.`DescFR`            AS `DescFR`, 	`LCS`.`DescEN`            AS `DescEN`, 	CAST(`O`.`DateEff` AS DATE) AS `DateEff`, 	`O`.`NoFacture`           AS `Fact/Ojc`, 	CAST(`O`.`DateOp` AS DATE) AS `DateOp`, 	`O`.`NoIARD`              AS `Police`, 	`O`.`FkPolice`            AS `Num`, 	CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, 	CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, 	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, 	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, 	SUM(`O`.`NonTaxable`)     AS `NonTaxable`, 	SUM(`O`.`Honoraire`)      AS `Honoraire`, 	SUM(`O`.`FDMontant`)      AS `FDMontant`, 	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, 	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`,	`O`.`TypePol`             AS `TypePol`, 	E.CodeUtil  AS E_Code,	CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom,	P.CodeUtil  AS P_Code,	CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom,	IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; 		SET pRequete = "" 	FROM `Operation` `O` 	LEFT JOIN `Genres` `G` 	  ON `O`.`FKGenre` = `G`.`PKGenre` 	LEFT JOIN `Classes` `C` 	  ON `O`.`FKClasse` = `C`.`PKClasse`	LEFT JOIN `LstCodeSousCodes` `LCS` 	  ON `O`.`Code` = `LCS`.`Code` 	  AND `O`.`SousCode` = `LCS`.`SousCode`	LEFT JOIN Employers AS E 	  ON E.PKEmployer = O.PKUser	LEFT JOIN Employers AS P 	  ON P.PKEmployer = O.PkProducteur"";		 IF TRIM(pChamps) = """" THEN 	  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	 ELSE 	  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	 END IF;                     	 	 PREPARE stmt FROM @pRequete; 	 EXECUTE stmt; 	 END"
        Routinee.ChangeTab = True
        ' When pChamps is blank after TRIM, the default column list is used. Any other value
        ' replaces that list entirely, while the FROM part and its joins stay fixed.
        AddToDictio("SP_V_HistoriqueSomme", Routinee)
    End Sub

    ''' <summary>
    ''' Adds PRE reference rows, recreates GetTypeCommissionAX, adds a pre-invoicing right and
    ''' rewrites ArchiveTache on single tasks.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_25()
        ' Only key 70 is checked, while keys 70, 71 and 72 go in one multi-row INSERT, so key 70
        ' stands for the whole set. These rows use Code 'PRE', which SP_V_HistoriqueSomme leaves
        ' out of Debit and Credit.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstCodeSousCodes WHERE PKCodeSousCode = 70") = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LstCodeSousCodes`(`PKCodeSousCode`,`Code`,`SousCode`,`DescFR`,`DescEN`,`NotesFR`,`NotesEN`,`DescCourteFR`,`DescCourteEN`,`DescMoyenFR`,`DescMoyenEN`,`GroupeDescFR`,`GroupeDescEN`,`Actif`,`AfficherDanslistingTypeTransaction`,`CodeRemplace`,`SousCodeRemplace`,`CodeMettreFraisDivers`,`AfficherDansDepotJournalier`,`DebitCredit`,`FKPoliceType`,`GroupForResultat`,`GroupFacture`,`GroupEncaisser`,`GroupNSF`,`FKTypeCommission`,`ChangeState`,`UpdateDate`) VALUES (70,'PRE','Hon','Pre-Hon','Pre-Hon','Prefacturation d\'honoraire','Pre-invoicing honoraries','PHon','PHon','Prefact Hon','Pre-inv Hon','Prefacturation','Pre-Invoicing',1,1,NULL,NULL,0,0,1,NULL,0,0,0,0,1,0,'2014-05-01 09:00:59'),(71,'PRE','Tr','Pre-Trans','Pre-Trans','Prefacturation transfert','Pre-invoicing Transfer','PTr','PTr','Prefact Trans','Pre-inv Trans','Prefacturation','Pre-Invoicing',1,1,NULL,NULL,0,0,1,NULL,0,0,0,0,1,0,'2014-05-01 09:04:43'),(72,'PRE','Y','Pre-Rv','Pre-Rv','Prefacturation renverse','Reversed pre-invoicing','PRv','PRv','Prefact Rev','Pre-inv Rv','Prefacturation','Pre-Invoicing',1,1,NULL,NULL,0,0,1,NULL,0,0,0,0,1,0,'2014-05-01 15:28:21')")
        End If

        ' The function is dropped and recreated on every run. Among non-reversed operations dated
        ' on or before vDate for that client and policy, with code N or R or a DEP deposit of
        ' sub-code N or R, it takes the latest DatePeriode and the latest DateOp separately. It then
        ' reads the code of the rows that match both. If nothing matches, MAX yields NULL and the
        ' result is 0. If both N and R match, MAX returns 'R', because 'R' sorts after 'N', and a
        ' DEP row counts only when no N or R row matches, since 'DEP' sorts before both.
        G_DBConnection.ExecuteNonQueryDistantWithVariable("DROP FUNCTION IF EXISTS `GetTypeCommissionAX`;		CREATE FUNCTION `GetTypeCommissionAX`(vDate DATE, vFKClient INT(11), vFKPolice INT(11)) RETURNS INT(11)	BEGIN	     	     SET @CodeOper = (SELECT MAX(O.`Code`) FROM Operation AS O LEFT JOIN 	                                                                (SELECT MAX(O.`DatePeriode`) AS DatePeriode, MAX(O.DateOp) AS DateOp, O.`FKClient`, O.`FkPolice` FROM Operation AS O	                                                                WHERE O.`DateEff` <= vDate	                                                                AND (O.`Code` IN('N','R') OR (O.`Code` = 'DEP' AND O.`SousCode` IN('N','R')))	                                                                AND O.`FKClient` = vFKClient	                                                                AND O.`FkPolice` = vFKPolice	                                                                AND O.Renverse = 0 ) AS OO 	                                                                  ON O.`FkPolice` = OO.FkPolice AND O.`FKClient` = OO.FKClient AND O.`DatePeriode` = OO.DatePeriode AND O.DateOp = OO.DateOp 	                                                                WHERE O.`DateEff` <= vDate	                                                                AND (O.`Code` IN('N','R') OR (O.`Code` = 'DEP' AND O.`SousCode` IN('N','R')))	                                                                AND O.`FKClient` = vFKClient	                                                                AND O.`FkPolice` = vFKPolice	                                                                AND O.Renverse = 0	                                                                AND NOT OO.DatePeriode IS NULL);	                                                                	    IF @CodeOper = 'N' THEN	        RETURN 1;	    ELSEIF  @CodeOper = 'R' THEN	        RETURN 2;	    ELSEIF @CodeOper = 'DEP' THEN	        RETURN 5;	    ELSE 	        RETURN 0;	    END IF;   	END;", True)

        ' The new right defaults to 0 and is placed after D_Police_Nouvelle.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Police_PreFacturation", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Police_PreFacturation` TINYINT(1) DEFAULT 0 NULL AFTER `D_Police_Nouvelle`;", True, "DATABASE()")

        ' Tasks are grouped by NoMemoOriginal, and only groups holding exactly one task with a
        ' negative ArchiveTache are kept, so PkTache in the derived table is that single task's
        ' key. Each such task then gets ArchiveTache set to FkEmployerDeQui. This statement has no
        ' count check in front of it.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches AS T JOIN (SELECT COUNT(*) AS NbTache, MAX(ArchiveTache) AS ArchTache, PkTache, NoMemoOriginal FROM `Taches` GROUP BY NoMemoOriginal HAVING NbTache = 1 AND ArchTache < 0) AS TT ON TT.PkTache = T.`PkTache`SET T.`ArchiveTache` = T.`FkEmployerDeQui`;")
    End Sub

    ''' <summary>
    ''' Runs the single step for this change set.
    ''' </summary>
    Private Sub Changements_1_9_28()
        ChangementStoredProc_1_9_28()
    End Sub

    Private Sub ChangementStoredProc_1_9_28()
    End Sub

    ''' <summary>
    ''' Runs the CieDetails cleanup first, then the report label fix.
    ''' </summary>
    Private Sub Changements_1_9_31()
        ChangementKevin_1_9_31()
        ChangementDavid_1_9_31()
    End Sub

    ''' <summary>
    ''' Replaces NULL CodeAgent and CodeGL values in CieDetails with fixed text.
    ''' </summary>
    Private Sub ChangementKevin_1_9_31()
        ' The count skips the write when no value is NULL. The UPDATE's WHERE matches the same
        ' rows, so a second run finds nothing to change.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM CieDetails WHERE (CodeAgent IS NULL);", 0) > 0 Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE CieDetails" & _
                                                  " SET CodeAgent = '-'" & _
                                                  " WHERE (CodeAgent IS NULL);")
        End If

        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM CieDetails WHERE (CodeGL IS NULL);", 0) > 0 Then
            ' CodeGL receives the quoted literal '0'.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE CieDetails" & _
                                                  " SET CodeGL = '0'" & _
                                                  " WHERE (CodeGL IS NULL);")
        End If
    End Sub

    Private Sub ChangementDavid_1_9_31()
        ' The DescFR <> condition makes a rerun touch no row. A row whose DescFR is NULL is not
        ' matched either, since NULL <> text is not true in SQL.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports set DescFR = 'Rapport bannière' WHERE Ident = 'Baniere' and DescFR <> 'Rapport bannière';")
    End Sub

    Private Sub Changements_1_9_32()
        ChangementMaxime_1_9_32()
        ChangementKevin_1_9_32()
    End Sub

    ''' <summary>
    ''' Adds a last-modifier column to eDocs and resets the SommaireComptab footer.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_32()
        ' The column is nullable with no default, so existing documents hold NULL until it is set.
        G_DBConnection.AddColumnToTable("eDocs", "FKEmployerModif", "ALTER TABLE `eDocs` ADD COLUMN `FKEmployerModif` INT(11) NULL  COMMENT 'le dernier employer a avoir fait une modification' AFTER `FKEmployer`;", True, "DATABASE()")

        ' The stored footer is compared with this exact text, CR LF included, and any difference,
        ' even in whitespace, causes an overwrite. Amounts count 0 for code DUP, code D, and
        ' TypePol 'D' unless the code is E, M, J, T or ACP. Honoraire and FDMontant add in with
        ' NULL as 0; for example gross 200, tax 18, NULL fee and FD 10 give 228.00.
        If G_DBConnection.GetDataScalar("SELECT FooterSum FROM Rapports WHERE Ident = 'SommaireComptab'") <> "'' AS Text," & vbCrLf & "SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','ACP')) OR `O`.`Code`='DUP' OR `O`.`Code`='D') ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IFNULL(O.Honoraire, 0) + IFNULL(`O`.`FDMontant`, 0) AS DECIMAL (12, 2))) AS Total" Then
            Dim dic As New Dictionary(Of String, String)
            ' This is the same literal as in the test, so after the update the test matches and
            ' later runs skip it.
            dic.Add("FooterSum", "'' AS Text," & vbCrLf & "SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','ACP')) OR `O`.`Code`='DUP' OR `O`.`Code`='D') ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IFNULL(O.Honoraire, 0) + IFNULL(`O`.`FDMontant`, 0) AS DECIMAL (12, 2))) AS Total")
            G_DBConnection.Update("Rapports", dic, "Ident = 'SommaireComptab'", False)
        End If
    End Sub

    ''' <summary>
    ''' Adds log types 63 and 64 when each is missing.
    ''' </summary>
    Private Sub ChangementKevin_1_9_32()
        ' Each key is checked and inserted on its own, so an existing 63 does not block adding 64.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType = 63", 0) = 0 Then
            ' UpdateDate comes from the server's NOW() at insert time.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO LogType" & _
                                                  "(PKLogType " & _
                                                  " ,DescFR " & _
                                                  " ,DescEN " & _
                                                  " ,UpdateDate) " & _
                                                  "VALUES " & _
                                                  "(63 " & _
                                                  ",'Configuration de fin de mois créé'" & _
                                                  ",'End of month configuration created'" & _
                                                  ",NOW());")
        End If

        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType = 64", 0) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO LogType" & _
                                                  "(PKLogType " & _
                                                  " ,DescFR " & _
                                                  " ,DescEN " & _
                                                  " ,UpdateDate) " & _
                                                  "VALUES " & _
                                                  "(64 " & _
                                                  ",'Configuration de fin de mois modifiée'" & _
                                                  ",'End of month configuration modified'" & _
                                                  ",NOW());")
        End If
    End Sub

    ''' <summary>
    ''' Runs its three steps in this order.
    ''' </summary>
    Private Sub Changements_1_9_37()
        ChangementMaxime_1_9_37()
        ChangementKevin_1_9_37()
        ChangementStoreProc_1_9_37()
    End Sub
End Module
