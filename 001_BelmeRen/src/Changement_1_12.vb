' Applies the 1.12 database update: it adds and backfills journal-entry columns, rewrites the
' query text of three journal reports, inserts new report rows and registers a stored-procedure
' definition. Changement keeps the caller's dictionary in a shared field and then runs
' AppliquerChangements, which calls each step in a fixed order and finally records "1.12" in
' Licences. Steps either send SQL straight through G_DBConnection, replace report fragments
' through UpdateRapportTable.UpdateTable, or build a Routine and store it with AddToDictio. The
' field must be set before any step runs, because AddToDictio reads it.
Partial Public Module Changement_1_12
  ''' <summary>
  ''' Refers to the caller's own dictionary object, not a copy, so every entry added through
  ''' AddToDictio is visible to the caller once Changement returns.
  ''' </summary>
  Private dictioRoutine As Dictionary(Of String, Routine)

  ''' <summary>
  ''' The dictionary passed in must not be Nothing, because AddToDictio calls ContainsKey on it as
  ''' soon as a step registers a routine.
  ''' </summary>
  Public Sub Changement(ByRef dictRout As Dictionary(Of String, Routine))
    dictioRoutine = dictRout

    AppliquerChangements()

  End Sub

  ''' <summary>
  ''' Acts as an insert-or-replace. When two steps register the same key, the later Routine
  ''' overwrites the earlier one, so the last definition registered for a name wins. A Nothing key
  ''' makes ContainsKey throw.
  ''' </summary>
  Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As Routine)
    If dictioRoutine.ContainsKey(KeyItem) Then
      dictioRoutine.Item(KeyItem) = ValueItem
    Else
      dictioRoutine.Add(KeyItem, ValueItem)
    End If
  End Sub

  ''' <summary>
  ''' Steps run strictly in this sequence, and each one works on the schema left by the steps before
  ''' it.
  ''' </summary>
  Private Sub AppliquerChangements()

    Changement_1_12_1()

    Changement_1_12_6()

    Changement_1_12_9()

    Changement_1_12_15()

    Changement_1_12_20()

    Changement_1_12_24()

    Changement_1_12_30()

    Changement_1_12_35()

    Changement_1_12_41()

    Changement_1_12_42()

    Changement_1_12_48()

    Changement_1_12_57()

    Changement_1_12_64()

    Changement_1_12_73()

    Changement_1_12_78()

    changement_1_12_80()

    Changement_1_12_90()

    Changement_1_12_95()

    ' Writing the FinishedUpdateFor marker last means it is only recorded after every step has
    ' returned. An exception in any earlier step leaves the marker unset.
    G_DBConnection.Update("Licences", New Dictionary(Of String, String) From {{"FinishedUpdateFor", "1.12"}}, "", False)

  End Sub

#Region "Changement_1_12_1"
  Private Sub Changement_1_12_1()
    ChangementZenmelia_1_12_1()
  End Sub
  Private Sub ChangementZenmelia_1_12_1()
    ' Because of DEFAULT 1, rows that already exist receive NoTransaction 1 when the column is
    ' added.
    G_DBConnection.AddColumnToTable("GLGestion", "NoTransaction", "ALTER TABLE `GLGestion` ADD COLUMN `NoTransaction` INT(11) DEFAULT 1  NULL AFTER `NoFed`;", True, "DATABASE()")

    ' The column is nullable and has no default, so every existing operation starts with a NULL
    ' EntreeJournal, which is exactly what the count below detects.
    G_DBConnection.AddColumnToTable("GLOperation", "EntreeJournal", "ALTER TABLE `GLOperation` ADD COLUMN `EntreeJournal` VARCHAR(12) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NoReference`;", True, "DATABASE()")

    ' The backfill runs only while at least one operation still has no EntreeJournal. Once it
    ' runs, however, it numbers every operation listed in the temporary table, not only the NULL
    ' ones.
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM GLOperation WHERE EntreeJournal IS NULL;") > 0 Then
      G_DBConnection.ExecuteNonQueryDistant("CREATE TABLE `TempGLJournal`(  
  `PKTempGLJournal` INT(11) NOT NULL AUTO_INCREMENT,
  `LstPKGLOperation` TEXT,
  `MinPK` INT(11),
  `FKGLGestion` INT(11),
  `NoTransaction` INT(11),
  PRIMARY KEY (`PKTempGLJournal`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
INSERT INTO TempGLJournal (LstPKGLOperation,MinPK,FKGLGestion)
(SELECT GROUP_CONCAT(DISTINCT PKGLOperation), MIN(PKGLOperation) AS MinPK,GT.FKGLGestion
FROM GLOperation AS GO
JOIN `GLTransaction` AS GT
  ON GT.PKGLTransaction = GO.FKGLTransaction
GROUP BY GT.FKGLGestion, IF(NoReference LIKE 'J%' OR NoReference LIKE 'I%',NoReference,IF(NoReference IS NULL AND GO.FKGLPaiementMethod = 1, CONCAT('C',NoCheque), FKGLTransaction))
ORDER BY FKGLGestion, MinPK);
UPDATE TempGLJournal AS TGJ
JOIN (SELECT MIN(PKTempGLJournal) AS PKTempGLJournal, FKGLGestion
FROM TempGLJournal
GROUP BY FKGLGestion) AS GG
  ON GG.FKGLGestion = TGJ.FKGLGestion
SET TGJ.NoTransaction = (TGJ.PKTempGLJournal - GG.PKTempGLJournal + 1);
UPDATE GLOperation AS GO
JOIN TempGLJournal AS TGJ
  ON FIND_IN_SET(GO.PKGLOperation,TGJ.LstPKGLOperation)
SET GO.EntreeJournal = CONCAT('J',TGJ.NoTransaction);
UPDATE GLGestion AS GG
JOIN (SELECT MAX(SUBSTRING(EntreeJournal,2) + 1) AS NoJournal, GT.FKGLGestion
FROM GLOperation AS GO
JOIN GLTransaction AS GT
  ON GT.PKGLTransaction = GO.FKGLTransaction
GROUP BY GT.FKGLGestion) AS GO
  ON GO.FKGLGestion = GG.PKGLGestion
SET GG.NoTransaction = GO.NoJournal;
DROP TABLE TempGLJournal;")
    End If

    Dim Table As String = "JournalAchat"
    Dim Columns As String

    ' Produces the header line for each invoice in the purchase journal. The account and amount
    ' columns are left empty here because the detail lines come from the second half of the Tables
    ' fragment. Any column added to this list must also be added, in the same position, to the
    ' detail SELECT, because UNION ALL needs both halves to have the same number of columns (12
    ' here).
    Columns =
"GO.EntreeJournal AS NoReference,
DATE_FORMAT(GO.DatePeriode, '%Y-%m-%d') AS DatePeriode, 
GO.EntreeJournal AS Ref, 
GT.PKGLTransaction AS NoTransaction,
CONCAT(IFNULL(GT.Source,''),', ',IFNULL(GO.PourEntityName,'')) AS `Message`, 
'' AS DescCompte, 
NULL AS Debit, 
NULL AS Credit ,
0 AS FKCodeSource,
0 AS FKCodeDestination, 
GI.PKGLInvoice,
0 AS NeeToBeBold"


    UpdateRapportTable.UpdateTable(Table, Columns, UpdateRapportCol.SelectColumns)


    Table = "JournalAchat"
    ' The first half gives one header row per invoice. After UNION ALL, the inner union splits
    ' each operation into a source row (destination forced to 0) and a destination row (source
    ' forced to 0). Debit takes the amount when FKCodeSource is 0, and Credit takes it otherwise.
    ' For example, 50 moved from code 10 to code 20 gives a credit of 50 on code 10 and a debit of
    ' 50 on code 20. Operations linked to an invoice payment (FKGLInvoicePay set) are excluded
    ' everywhere. {0} and {1} are left in the text unformatted.
    Columns =
"GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
LEFT JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GO.FKGLInvoicePay IS NULL AND {1}
AND {0}
  GROUP BY GI.PKGLInvoice  
UNION ALL
SELECT '' AS DatePeriode, '' AS NoReference, GO.EntreeJournal AS Ref, GT.PKGLTransaction AS NoTransaction, GC.`Code`, GC.`Name`, IF(GO.FKCodeSource = 0,GO.Amount,0), IF(GO.FKCodeSource <> 0,GO.Amount,0), GO.FKCodeSource, GO.FKCodeDestination, GI.PKGLInvoice, 0
FROM GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`  
JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, `FKGLInvoicePay`, NoReference, EntreeJournal
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, FKGLInvoicePay, NoReference, EntreeJournal
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL  
)AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
LEFT JOIN GLCode AS GC
  ON IF(GO.`FKCodeSource` = 0, GO.FKCOdeDestination, GO.FKCodeSource) = GC.`PKGLCode`
WHERE GO.FKGLInvoicePay IS NULL AND {1}"

    UpdateRapportTable.UpdateTable(Table, Columns, UpdateRapportCol.Tables)

    'JournalVente
    Table = "JournalVente"
    ' Same layout as the purchase journal, except that the message also includes the cheque
    ' number, followed by a comma, whenever NoCheque is positive.
    Columns =
"GO.EntreeJournal AS NoReference,
DATE_FORMAT(GO.DatePeriode, '%Y-%m-%d') AS DatePeriode, 
GO.EntreeJournal AS Ref, 
GT.PKGLTransaction AS NoTransaction,
CONCAT(IFNULL(GT.Source,''),', ',IF(IFNULL(GO.NoCheque,0) > 0, CONCAT(GO.Nocheque,', '),''),IFNULL(GO.PourEntityName,'')) AS Message, 
'' AS DescCompte, 
NULL AS Debit, 
NULL AS Credit ,
0 AS FKCodeSource,
0 AS FKCodeDestination, 
GI.PKGLInvoice,
0 AS NeeToBeBold"

    UpdateRapportTable.UpdateTable(Table, Columns, UpdateRapportCol.SelectColumns)


    Table = "JournalVente"
    ' Unlike the purchase journal, GLCode is matched on source OR destination. Since each inner
    ' row carries only one nonzero code, the OR normally selects that code's row.
    Columns = "GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
LEFT JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GO.FKGLInvoicePay IS NULL AND {1}
AND {0}
  GROUP BY GI.PKGLInvoice  
UNION ALL
SELECT '' AS DatePeriode, '' AS NoReference, GO.EntreeJournal AS Ref, GT.PKGLTransaction AS NoTransaction, GC.`Code`, GC.`Name`, IF(GO.FKCodeSource = 0,GO.Amount,0), IF(GO.FKCodeSource <> 0,GO.Amount,0), GO.FKCodeSource, GO.FKCodeDestination, GI.PKGLInvoice, 0
FROM GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`  
JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, `FKGLInvoicePay`, NoReference, EntreeJournal
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, FKGLInvoicePay, NoReference, EntreeJournal
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL  
)AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
LEFT JOIN GLCode AS GC
  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`
WHERE GO.FKGLInvoicePay IS NULL AND {1}"

    UpdateRapportTable.UpdateTable(Table, Columns, UpdateRapportCol.Tables)


    ' JournalEncaissement
    Table = "JournalEncaissement"
    ' The receipts journal groups by transaction rather than by invoice. Its column order also
    ' differs from the other two journals: NeeToBeBold comes before the two code columns, and the
    ' last column is the transaction key. Any change must therefore keep the detail SELECT aligned
    ' to this order.
    Columns =
"GO.EntreeJournal AS NoReference, 
DATE_FORMAT(GO.DatePeriode,'%Y-%m-%d') AS DatePeriode, 
GO.EntreeJournal AS Ref, 
GT.PKGLTransaction AS NoTransaction,
CONCAT(IF(IFNULL(GO.NoCheque,0) > 0, CONCAT(GO.NoCheque,', ',IFNULL(GO.PourEntityName,'')),IFNULL(GO.PourEntityName,''))) AS `Code`, 
TRIM(CONCAT('Emp: ',TRIM(IFNULL(E.Prenom,'')),' ', TRIM(IFNULL(E.Nom,'')))) AS `Name`, 
NULL AS Debit, 
NULL AS Credit, 
0 AS NeeToBeBold, 
0 AS FKCodeSource, 
0 AS FKCodeDestination,
GT.PKGLTransaction"
    UpdateRapportTable.UpdateTable(Table, Columns, UpdateRapportCol.SelectColumns)


    Table = "JournalEncaissement"
    ' Header rows need an inner join to Employers on FKEmployerFait, so a transaction whose
    ' operations have no matching employer gets no header. Detail rows come from every operation
    ' of each transaction that the DISTINCT subquery matched under {0} and {1}. As a result, a
    ' transaction is listed in full even when only one of its operations meets the filter. Unlike
    ' the invoice journals, operations are not split: each gives one row, on its source code when
    ' set and otherwise on its destination code.
    Columns =
"GLOperation AS GO 
JOIN GLTransaction AS GT
  ON GT.PKGLTransaction = GO.`FKGLTransaction`
JOIN Employers AS E
  ON E.PKEmployer = GO.FKEmployerFait
WHERE {0} AND {1}
GROUP BY PKGLTransaction
UNION ALL
SELECT '' AS NoReference, '' AS DatePeriode, GO.EntreeJournal AS Ref, GT.PKGLTransaction AS NoTransaction, GC.`Code`, GC.Name, IF(GO.`FKCodeSource` = 0,GO.Amount,0), IF(GO.`FKCodeSource` <> 0,GO.Amount,0), 0 AS NeeToBeBold, GO.`FKCodeSource`, GO.`FKCodeDestination`, GT.PKGLTransaction 
FROM GLTransaction AS GT
JOIN
(SELECT DISTINCT GO.FKGLTransaction 
FROM GLOperation AS GO 
JOIN GLTransaction AS GT
  ON GT.PKGLTransaction = GO.`FKGLTransaction`
WHERE {0} AND {1}) AS GF
ON GF.FKGLTransaction = GT.PKGLTransaction
JOIN GLOperation AS GO
  ON GO.FKGLTransaction = GT.PKGLTransaction  
JOIN GLCode AS GC
  ON GC.PKGLCode = IF(GO.FKCodeSource = 0, GO.FKCodeDestination, GO.FKCodeSource)"

    UpdateRapportTable.UpdateTable(Table, Columns, UpdateRapportCol.Tables)

    ' Adds an index over Code and SousCode, the two columns the following UPDATE joins on.
    G_DBConnection.AddIndexToTable("LstCodeSousCodes", "CodeSousCode", "Code,SousCode")

    ' Operations with code T and sub-code Y are moved to sub-code E when MontantBrut is negative
    ' and to M otherwise, so zero goes to M. FKCodeSousCode is set from the matching
    ' LstCodeSousCodes row. Because the join is inner, an operation with no matching row keeps Y,
    ' and operations already converted are not touched again on a later run.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O
JOIN LstCodeSousCodes AS LCSC
  ON LCSC.`Code` = O.`Code`
  AND LCSC.SousCode = IF(O.MontantBrut < 0, 'E','M')
SET O.FKCodeSousCode = LCSC.PKCodeSousCode, O.SousCode = LCSC.SousCode
WHERE O.`Code` = 'T' AND O.SousCode = 'Y';")

  End Sub
#End Region

#Region "Changement_1_12_6"
  Private Sub Changement_1_12_6()
    ChangementZenmelia_1_12_6()
    ChangementIxmelix_1_12_6()

  End Sub

  Private Sub ChangementIxmelix_1_12_6()
    ' The report row is inserted only when no row with this Ident exists, so running the update
    ' again adds no duplicate. The report reads from SP_V_OperationDetailFicheClient and groups by
    ' policy reference, keeping code Q operations separate from the rest. TauxComiComp is total
    ' commission divided by total gross times 100, rounded to 2 places, and 0 when gross is 0. For
    ' example, 150 on 1000 gives 15.00.
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident='resume_SolPolice';", 0) = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) values('0','resume_SolPolice','Résumé des Soliciations Polices','Summary of pol. sol.','Résumé des Soliciations Polices actuelle','Summary of pol. sol.','P_RefTexte,FKFicheClient,Cli_NomComplet,LCSC_GroupeDescFR,LCSC_GroupeDescEN,NoPolice,DateEff,FraisDivers,TPA,MontantBrut,TauxComiComp,MontantComiComp,Payable,MontantTotal,Cl_DescCourtFR,Cl_DescCourtEN,NomCourtFR,NomCourtEN,Hon',NULL,'P.RefTexte as P_RefTexte,O.FKClient,\r\nO.FKPolice,Cli.FKFicheClient,\r\nP.`NoPolice`,\r\nTRIM(CONCAT(`Ass`.`Prenom`, \' \', `Ass`.`Nom`)) AS `Cli_NomComplet`,\r\nTRIM(CONCAT(`Ass`.`Nom`, \' \', `Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,\r\nGROUP_CONCAT(DISTINCT Cl.DescCourtFR SEPARATOR \'/\') AS Cl_DescCourtFR,\r\nGROUP_CONCAT(DISTINCT Cl.DescCourtEN SEPARATOR \'/\') AS Cl_DescCourtEN,\r\nGROUP_CONCAT(DISTINCT `G`.`DescCourtFR` SEPARATOR \'/\') AS `G_DescCourtFR`,\r\nGROUP_CONCAT(DISTINCT `G`.`DescCourtEN` SEPARATOR \'/\') AS `G_DescCourtEN`,\r\nGROUP_CONCAT(DISTINCT `LCSC`.`GroupeDescFR` SEPARATOR \'/\') AS `LCSC_GroupeDescFR`,\r\nGROUP_CONCAT(DISTINCT `LCSC`.`GroupeDescEN` SEPARATOR \'/\') AS `LCSC_GroupeDescEN`,\r\nGROUP_CONCAT(DISTINCT `O`.`DateEff` SEPARATOR \'/\') AS O_DateEff,\r\nSUM(O.FDMontant) AS FraisDivers,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0)) AS TPA,\r\nSUM(O.Honoraire) AS Hon,\r\nSUM(`MontantBrut`) AS MontantBrut,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut`) AS MontantTotal,\r\nIF(SUM(IFNULL(MontantBrut, 0)) = 0 ,0, ROUND((SUM(IFNULL(`MontantComiComp`,0)) / SUM(IFNULL(`MontantBrut`,0))) * 100,2)) AS `TauxComiComp`,\r\nSUM(`MontantComiComp`) AS MontantComiComp,\r\nSUM(IFNULL(O.FDMontant, 0) + IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut` - `MontantComiComp`) AS Payable,\r\nGROUP_CONCAT(DISTINCT Ci.NomCourtFR SEPARATOR \'/\') AS Ci_NomCourtFR,\r\nGROUP_CONCAT(DISTINCT Ci.NomCourtEN SEPARATOR \'/\') AS Ci_NomCourtEN,\r\nCOUNT(O.PKOperation) AS NbTrans','SP_V_OperationDetailFicheClient',' ((LCSC.`GroupFacture` = 1 AND O.Code <> \'DIV\') OR O.Code=\'Q\')','GROUP BY P.RefTexte, if(O.Code=\'Q\' ,1,0)',NULL,'ORDER BY P.RefTexte LIMIT    18446744073709551615','\'\' AS RefTexte,\r\n\'\' AS FKClient,\r\n\'\' AS FKPolice,\r\n\'\' AS FKFicheClient,\r\n\'\' AS `NoPolice`,\r\n\'\' AS `Cli_NomComplet`,\r\n\'\' AS `Cli_NomCompletInvert`,\r\n\'\' AS Cl_DescCourtFR,\r\n\'\' AS Cl_DescCourtEN,\r\n\'\' AS `G_DescCourtFR`,\r\n\'\' AS `G_DescCourtEN`,\r\n\'\' AS `LCSC_GroupeDescFR`,\r\n\'\' AS `LCSC_GroupeDescEN`,\r\n\'\' AS O_DateEff,\r\n\'\' AS FraisDivers,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0)) AS TPA,\r\nSUM(O.Honoraire) AS Hon,\r\nSUM(`MontantBrut`) AS MontantBrut,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut`) AS MontantTotal,\r\nIF(SUM(IFNULL(MontantBrut, 0)) = 0 ,0, ROUND((SUM(IFNULL(`MontantComiComp`,0)) / SUM(IFNULL(`MontantBrut`,0))) * 100,2)) AS `TauxComiComp`,\r\nSUM(`MontantComiComp`) AS MontantComiComp,\r\nSUM(IFNULL(O.FDMontant, 0) + IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut` - `MontantComiComp`) AS Payable,\r\n\'\' AS Ci_NomCourtFR,\r\n\'\' AS Ci_NomCourtEN,\r\nCOUNT(O.PKOperation) AS NbTrans',NULL,NULL,'Date,DatePer,Producteur,Sous-Agent,User,TypePol,StatusPol,TypeAction,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur','SELECT CAST(CONCAT(\'Ci.PKCieDetail = \', CD.`PKCieDetail`) AS CHAR) AS `Where`, CAST(CONCAT(CD.NomLongFR, \'-\',LM.TextFR, \'(\', IFNULL(CD.CodeAgent,\'\'), \')\') AS CHAR) AS ParametreFR, CAST(CONCAT(CD.NomLongEN, \'-\',LM.TextEN, \'(\', IFNULL(CD.CodeAgent,\'\'), \')\') AS CHAR) AS ParametreEN FROM `CieDetails` AS CD LEFT JOIN `LstMode` AS LM ON LM.`PKMode` = CD.`FKMode`;','0',NULL,NULL,NULL,NULL,NULL,'1','2013-11-27 08:52:22');")

    End If
  End Sub

  Private Sub ChangementZenmelia_1_12_6()

    ' The procedure is only built here and stored in the dictionary; this method does not create
    ' it in the database. A doubled quote inside the VB literal becomes a single double quote in
    ' the SQL text.
    Dim r As New Routine
    r.ChangeTab = False
    r.RoutineType = e_RoutineType.StoredProc
    ' pWhere, pGroup and pOrder are joined into the query as given, in that order, separated by
    ' spaces. Each must therefore carry its own keyword (for example "WHERE MinMax.CountTache >
    ' 1") or be empty. A NULL argument makes CONCAT return NULL, leaving nothing to prepare.
    r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' MinMax holds, for each NoMemoOriginal, the first and last task keys, the first and last
    ' modification dates and the task count. The query joins the first task to find the creator
    ' and the last task (EndTache) to find the closer. The policy number comes from Polices, or
    ' from PoliceVie with V removed from FKPolice when Polices has none. A blank pChamps, after
    ' TRIM, selects the default column list.
    r.RoutineDefinition = "BEGIN

DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;

DROP TEMPORARY TABLE IF EXISTS MinMax;
CREATE TEMPORARY TABLE MinMax (`Premier` INT(11),
  `Dernier` INT(11),
  `PremierDate` DATETIME,
  `DernierDate` DATETIME,
  `CountTache` INT(11),
  INDEX (`Premier`),
  INDEX (`Dernier`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
  
INSERT INTO MinMax (SELECT MIN(PkTache) AS Premier, MAX(PkTache) AS Dernier, MIN(DateModifier) AS PremierDate,
					MAX(DateModifier) AS DernierDate, COUNT(PkTache) AS CountTache
					FROM Taches
					GROUP BY NoMemoOriginal);

SET pChampsDefault = ""Creator.Prenom AS CreatorPrenom,
	Creator.Nom AS CreatorNom,
	CONCAT(Creator.Prenom, ' ', Creator.Nom) AS CreatorNomPrenom,
	Closer.Prenom AS CloserPrenom,
	Closer.Nom AS CloserNom,
	CONCAT(Closer.Prenom, ' ', Closer.Nom) AS CloserNomPrenom,
	MinMax.*,
	EndTache.FKFicheClient,
	EndTache.FKPolice,
	IFNULL(P.NoPolice,PV.`NoPolice`) AS NoPolice,
	C.Prenom AS ClientPrenom,
	C.Nom AS ClientNom,
	CONCAT(C.Nom, ' ', C.Prenom) AS ClientNomPrenom,
	CONCAT(C.Prenom, ' ', C.Nom) AS ClientPrenomNom"";

SET pRequete = ""FROM Taches
	JOIN  MinMax
	  ON MinMax.Premier = Taches.PkTache
	JOIN Taches AS EndTache
	  ON EndTache.PkTache = MinMax.Dernier
	JOIN Employers AS Creator
	  ON Taches.FKEmployerDeQui = Creator.PKEmployer
	JOIN Employers AS Closer
	  ON EndTache.FKEmployerDeQui = Closer.PKEmployer
	LEFT JOIN Polices AS P
	  ON EndTache.FKPolice = P.PoliceNum 
	  AND EndTache.FKFicheClient = P.FKFicheClient
	LEFT JOIN PoliceVie AS PV
	  ON PV.`FKFicheClient` = EndTache.`FKFicheClient`
	  AND PV.`PoliceNum` = REPLACE(EndTache.`FKPolice`,'V','')
	LEFT JOIN Succursales AS S
	  ON P.FKSuccursales = S.ID
	LEFT JOIN FicheClient AS FC
	  ON FC.PKFicheClient = EndTache.FKFicheClient
	LEFT JOIN Clients AS C
	  ON C.PKClient = FC.FKClient"";

  IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
  ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
  END IF;
          
  PREPARE stmt FROM @pRequete;

  EXECUTE stmt;
END"
    ' The key is the procedure name. Through AddToDictio, it replaces any definition already
    ' stored under that name.
    AddToDictio("SP_V_TacheStatistique", r)

  End Sub
#End Region


#Region "Changement_1_12_9"
  Private Sub Changement_1_12_9()
    ChangementZenmelia_1_12_9()
    ChangementIxmelix_1_12_9()
  End Sub

  Private Sub ChangementZenmelia_1_12_9()
    ' The row is inserted only when the LogOnAndOff report is absent. Each log line shows its
    ' close time, or, when none was recorded, 'Connecté'/'Connected' if Actif is true and
    ' 'Erreur'/'Error' if it is not.
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'LogOnAndOff'") = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','LogOnAndOff','Historique de connection des utilisateurs',' ','Historique de connection des utilisateurs','','Ouverture,FermetureFR,FermetureEN,NomEmployer','Ouverture,FermetureFR,FermetureEN,NomEmployer','FKEmploye, DATE_FORMAT(LogOuverture,\'%Y-%m-%d %H:%i:%s\') AS Ouverture, IF(Actif,IFNULL(LogFermeture,\'Connecté\'), IFNULL(LogFermeture,\'Erreur\')) AS FermetureFR, IF(Actif,IFNULL(LogFermeture,\'Connected\'), IFNULL(LogFermeture,\'Error\')) AS FermetureEN, CONCAT(TRIM(IFNULL(E.Prenom,\'\')),\' \', TRIM(IFNULL(E.Nom,\'\'))) AS NomEmployer','EmployerLog AS EL\r\nJOIN Employers AS E\r\n  ON EL.FKEmploye = E.PKEmployer',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff','ChampDateEffName','Evroren',NULL,NULL,NULL,'LogOuverture',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','B2B2C','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-04-11 11:03:15');")
    End If

  End Sub

#End Region

End Module
