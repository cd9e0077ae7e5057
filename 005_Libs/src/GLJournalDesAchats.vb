' Builds a purchase journal for one ledger. Each non-reversed, non-in-house invoice transaction
' whose latest operation period falls in the range gets a bold header row, followed by one debit
' or credit row per account it touched. The outer query picks the transactions, and the inner
' query, run once per transaction, fetches their account lines; all rows are appended in order to
' one in-memory table.
Imports BelmeRen

Public Class GLJournalDesAchats

    Public Shared Function Generate(ByVal fromDate As Date, ByVal toDate As Date, ByVal GLID As Integer, ByRef connexion As cConnectDatabaseForComptabilite) As BelmeRen.cEvrorenDataTable

        ' Recupere la liste des trasactions (à exclure) qui sont liée à des factures de la maison
        Dim table As New BelmeRen.cEvrorenDataTable()

        ' The columns are fixed here, so the values assigned below are converted to these types;
        ' Date stays empty on account rows.
        table.Columns.Add("Date", GetType(Date))
        table.Columns.Add("Operation", GetType(String))
        table.Columns.Add("Nom", GetType(String))
        table.Columns.Add("Debit", GetType(Decimal))
        table.Columns.Add("Credit", GetType(Decimal))
        table.Columns.Add("NeeToBeBold", GetType(String))

        ' Recupere la liste de tout les compte dans factures oprating
        For Each row As DataRow In connexion.GetDataTable(String.Format("SELECT MAX(GLOperation.DatePeriode) AS Date, " &
              "PKGLTransaction, " &
              "GLTransaction.Remarque, " &
              "1 AS NeeToBeBold " &
              "FROM GLTransaction JOIN GLInvoice ON GLInvoice.PKGLInvoice = GLTransaction.FKGLInvoice  JOIN GLOperation ON GLOperation.FKGLTransaction = GLTransaction.PKGLTransaction " &
              "WHERE GLTransaction.FKGLInvoice IS NOT NULL AND GLTransaction.FKGLInvoice > 0 AND `GLTransaction`.`FKGLTransactionRenverseBy` IS NULL AND GLInvoice.InHouse = 0 AND GLTransaction.FKGLGestion = " & GLID & " " &
              "GROUP BY GLOperation.FKGLTransaction " &
              "HAVING MAX(GLOperation.DatePeriode) >= '{0}' AND MAX(GLOperation.DatePeriode) < '{1}';",
              fromDate.ToMysqlDateString(),
              toDate.ToMysqlDateString()), False).Rows

            ' Creation de la ligne d'entete de la facture
            Dim row1 = table.NewRow()
            row1("Date") = row("Date")
            ' Operation carries the transaction key on header rows but the account code on the
            ' detail rows below.
            row1("Operation") = row("PKGLTransaction")
            row1("Nom") = row("Remarque")
            ' The strings "0" become Decimal zero through the column type, so header rows show no
            ' amounts.
            row1("Debit") = "0"
            row1("Credit") = "0"
            row1("NeeToBeBold") = row("NeeToBeBold")

            table.Rows.Add(row1)

            ' The first half of the UNION groups by source code into Debit, the second by
            ' destination code into Credit. Unlike the header filter, this query tests
            ' DateEffective and includes toDate itself, so an operation dated on toDate appears
            ' here even though a transaction whose latest period is toDate is excluded above.
            For Each row2 As DataRow In connexion.GetDataTable(String.Format("SELECT GLCode.Code, " &
              "GLCode.Name, " &
              "SUM(Amount) AS Debit, " &
              "0 AS Credit, " &
              "0 AS NeeToBeBold " &
              "FROM GLOperation LEFT JOIN GLCode ON GLCode.PKGLCode = GLOperation.FKCodeSource " &
              "WHERE FKGLTransaction = {0} " &
              "AND GLOperation.DateEffective >= '{1}' AND GLOperation.DateEffective <= '{2}'" &
              "	GROUP BY GLOperation.FKCodeSource " &
              "UNION " &
              "SELECT GLCode.Code, " &
              "GLCode.Name, " &
              "0 AS Debit, " &
              "SUM(Amount) AS Credit, " &
              "0 AS NeeToBeBold " &
              "FROM GLOperation LEFT JOIN GLCode ON GLCode.PKGLCode = GLOperation.FKCodeDestination " &
              "WHERE FKGLTransaction = {0} " &
              "AND GLOperation.DateEffective >= '{1}' AND GLOperation.DateEffective <= '{2}' " &
              "GROUP BY GLOperation.FKCodeDestination;",
              row("PKGLTransaction").ToString(),
              fromDate.ToMysqlDateString(),
              toDate.ToMysqlDateString()), False).Rows

                ' Each detail row lands right after its header, which keeps the table grouped by
                ' transaction.
                Dim row3 = table.NewRow()
                row3("Operation") = row2("Code")
                row3("Nom") = row2("Name")
                row3("Debit") = row2("Debit")
                row3("Credit") = row2("Credit")
                row3("NeeToBeBold") = row2("NeeToBeBold")
                table.Rows.Add(row3)
            Next
        Next

        Return table

    End Function
End Class
