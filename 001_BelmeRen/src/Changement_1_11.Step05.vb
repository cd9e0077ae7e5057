Imports mEvroren

Partial Public Module Changement_1_11

    ''' <summary>
    ''' Applies the step-05 changes in a fixed order: the stored-procedure changes run first, then
    ''' the table and report definitions below.
    ''' </summary>
    Private Sub Changement_1_11_05()
        ChangementStoredProc_1_11_05()
        ChangementZenmelia_1_11_05()
    End Sub

    Private Sub ChangementZenmelia_1_11_05()
        ' Creates AssoAssuCompt with an auto-increment primary key and three integer references,
        ' where FKRegroupementDeCie and FKGLCode are required and FKGLGestion may be null.
        G_DBConnection.CreateTableWhitSql("AssoAssuCompt" _
                       , "CREATE TABLE `AssoAssuCompt`(`PKAssoAssuCompt` INT(11) NOT NULL AUTO_INCREMENT,`FKRegroupementDeCie` INT(11) NOT NULL,`FKGLCode` INT(11) NOT NULL, `FKGLGestion` INT(11), PRIMARY KEY (`PKAssoAssuCompt`));", "0", "DATABASE()")

        ' Opening balance: consolidated operations before {0}. Amounts count positive when
        ' FKCodeSource is 0 and negative otherwise, matching the Amount column below. The account
        ' is the source code when set, else the destination.
        UpdateRapportTable.UpdateTable("ConcilliationBancaire", "SELECT IFNULL(SUM(IF(FKCodeSource = 0,Amount,Amount*-1)),0)" & vbCrLf &
"FROM GLOperation AS GO" & vbCrLf &
"JOIN GLCode AS GC" & vbCrLf &
"  ON GC.PKGLCode = IF(GO.FKCodeSource <> 0,GO.FKCodeSource,GO.FKCOdeDestination)" & vbCrLf &
"WHERE GO.HisConsolidated" & vbCrLf &
"AND ConsolidatedDate < '{0}'" & vbCrLf &
"AND GC.PKGLCode = {1}" & vbCrLf &
"AND GC.FKGLGestion = {2}", UpdateRapportCol.FooterSum)
        ' Sets the report's DateDefault entry to the literal text ChampDatePerName, which is the
        ' same name as the entry updated on the next call.
        UpdateRapportTable.UpdateTable("ConcilliationBancaire", "ChampDatePerName", UpdateRapportCol.DateDefault)
        ' Ties the report's ChampDatePerName entry to GO.ConsolidatedDate, a column of the
        ' GLOperation table aliased GO in the FROM clause below.
        UpdateRapportTable.UpdateTable("ConcilliationBancaire", "GO.ConsolidatedDate", UpdateRapportCol.ChampDatePerName)
        ' Unconsolidated operations are always listed, and consolidated ones only when {1} is
        ' true. Placeholder order here differs from the footer query.
        UpdateRapportTable.UpdateTable("ConcilliationBancaire", "FROM" & vbCrLf &
"  GLTransaction AS GT" & vbCrLf &
"  JOIN GLOperation AS GO" & vbCrLf &
"    ON GO.FKGLTransaction = GT.PKGLTransaction " & vbCrLf &
"  JOIN GLCode AS GC" & vbCrLf &
"    ON GC.PKGLCode = IF(GO.FKCodeSource <> 0,GO.FKCodeSource,GO.FKCOdeDestination)" & vbCrLf &
"  LEFT JOIN GLPaiementMethod as PM" & vbCrLf &
"    ON PM.PKGLPaiementMethod = GO.FKGLPaiementMethod" & vbCrLf &
"WHERE GC.PKGLCode = {0} AND ((GO.HisConsolidated AND {1}) OR NOT GO.HisConsolidated)" & vbCrLf &
"AND GO.DatePeriode < '{2}'" & vbCrLf &
"AND GC.FKGLGestion = {3}", UpdateRapportCol.Tables)
        ' These columns depend on the aliases GT, GO, GC and PM from the Tables clause above. PM
        ' comes from a LEFT JOIN, so NameFR and NameEN are null when an operation has no payment
        ' method. Amount uses the footer's sign rule: an operation of 100 shows 100 when
        ' FKCodeSource is 0 and -100 otherwise.
        UpdateRapportTable.UpdateTable("ConcilliationBancaire", "GT.PKGLTransaction," & vbCrLf &
"GO.PKGLOperation," & vbCrLf &
"GT.Source," & vbCrLf &
"GT.Remarque," & vbCrLf &
"GO.PKGLOperation," & vbCrLf &
"GO.PourEntityName," & vbCrLf &
"GO.FKGLPaiementMethod," & vbCrLf &
"PM.NameFR," & vbCrLf &
"PM.NameEN," & vbCrLf &
"GO.NoCheque," & vbCrLf &
"GC.Name," & vbCrLf &
"GO.Amount * IF(GO.FKCodeSource = 0,1,-1) AS Amount," & vbCrLf &
"GO.DatePeriode," & vbCrLf &
"GO.DateEffective," & vbCrLf &
"GO.HisConsolidated," & vbCrLf &
"GO.ConsolidatedDate", UpdateRapportCol.SelectColumns)
    End Sub
End Module
