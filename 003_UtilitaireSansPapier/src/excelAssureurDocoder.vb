' Maps the columns of spreadsheet tables in four known layouts onto one set of conciliation
' fields, then stores the rows in ConciliationTable. Each public Import function scans the column
' headings with substring tests and records which column feeds which field. Only when every
' required field has been found does it create a log entry through SaveConciliationLog, with a
' layout code from 1 to 4. It then copies the rows through SaveToBD, or through NovaSaveToBD for
' the fourth layout, and returns 1. Otherwise it writes nothing and returns 0.
Imports BelmeRen

Module excelAssureurDocoder

    ''' <summary>
    ''' Layout code 1: expects seven headings, including a separate HONORAIRE column, and matches
    ''' each by a fixed uppercase phrase.
    ''' </summary>
    Function ImportUniqueFile(ByRef excelTable As cEvrorenDataTable, PKUser As Integer, NomDocument As String, monPath As String) As Integer
        Dim res As Integer = 0
        Dim maColumnName As String

        ' MotClé is the list of fields still missing: each matched heading removes its field, so
        ' an empty list means all were found. A second heading matching the same rule leaves the
        ' list unchanged, but DictioEmplacement.Add then throws because the key already exists.
        Dim MotClé As New List(Of String) From {
            "NoPolice",
            "NomClient",
            "DateEff",
            "PrimeFacture",
            "Honoraire",
            "MontantCommission",
            "TauxCommission"
        }
        Dim DictioEmplacement As New Dictionary(Of String, String)
        ' Each heading goes to the first branch it matches and to no other. String.Contains is
        ' case-sensitive here, so a lowercase heading matches nothing.
        For Each spreadColumn As DataColumn In excelTable.Columns
            maColumnName = spreadColumn.ColumnName

            If maColumnName.Contains("NO DE POLICE") Then
                MotClé.Remove("NoPolice")
                DictioEmplacement.Add("NoPolice", maColumnName)
            ElseIf maColumnName.Contains("NOM ASSURE") Then
                MotClé.Remove("NomClient")
                DictioEmplacement.Add("NomClient", maColumnName)
            ElseIf maColumnName.Contains("DATE EFFECTIVE") Then
                MotClé.Remove("DateEff")
                DictioEmplacement.Add("DateEff", maColumnName)
            ElseIf maColumnName.Contains("FACTUREE") Then
                MotClé.Remove("PrimeFacture")
                DictioEmplacement.Add("PrimeFacture", maColumnName)
            ElseIf maColumnName.Contains("HONORAIRE") Then
                MotClé.Remove("Honoraire")
                DictioEmplacement.Add("Honoraire", maColumnName)
            ElseIf maColumnName.Contains("MONTANT COMMISSION") Then
                MotClé.Remove("MontantCommission")
                DictioEmplacement.Add("MontantCommission", maColumnName)
            ElseIf maColumnName.Contains("TAUX COMMISSION MOYEN POLICE") Then
                MotClé.Remove("TauxCommission")
                DictioEmplacement.Add("TauxCommission", maColumnName)
            End If

        Next
        ' A partial match writes nothing, creates no log row and returns 0.
        If MotClé.Count = 0 Then
            ' The layout code 1 is stored as FKConciliationAssureur, and the returned key links
            ' every saved row to this import.
            Dim ConciliationTableLogKey As Integer = SaveConciliationLog(PKUser,
                                                                         1, NomDocument, monPath)
            SaveToBD(excelTable, ConciliationTableLogKey, DictioEmplacement)
            res = 1
        End If
        Return res
    End Function
    ''' <summary>
    ''' Layout code 2: accepts French or English headings and needs six fields. Honoraire is not
    ''' required, so SaveToBD leaves that column unset for this layout.
    ''' </summary>
    Function ImportIntactFile(ByRef excelTable As cEvrorenDataTable, PKUser As Integer, NomDocument As String, monPath As String) As Integer
        Dim res As Integer = 0
        Dim maColumnName As String

        Dim MotClé As New List(Of String) From {
            "NoPolice",
            "NomClient",
            "DateEff",
            "PrimeFacture",
            "MontantCommission",
            "TauxCommission"
        }
        Dim DictioEmplacement As New Dictionary(Of String, String)
        For Each spreadColumn As DataColumn In excelTable.Columns
            maColumnName = spreadColumn.ColumnName

            If maColumnName.Contains("NOM ASSURE") Or maColumnName.Contains("INSURED NAME") Then
                MotClé.Remove("NomClient")
                DictioEmplacement.Add("NomClient", maColumnName)
            ElseIf (maColumnName.Contains("PRIME") Or maColumnName.Contains("PREMIUM")) AndAlso Not maColumnName.Contains("NET") Then
                MotClé.Remove("PrimeFacture")
                DictioEmplacement.Add("PrimeFacture", maColumnName)
            ElseIf maColumnName.Contains("NUMERO") And maColumnName.Contains("POLICE") Then
                MotClé.Remove("NoPolice")
                DictioEmplacement.Add("NoPolice", maColumnName)
            ElseIf (maColumnName.Contains("DATE") AndAlso maColumnName.Contains("DE PROD.")) Or
                (maColumnName.Contains("REPORT") AndAlso maColumnName.Contains("CREATION")) Then
                MotClé.Remove("DateEff")
                DictioEmplacement.Add("DateEff", maColumnName)
            ElseIf maColumnName.Contains("COMMISSION") AndAlso Not (maColumnName.Contains("TAUX") Or maColumnName.Contains("RATE")) Then
                MotClé.Remove("MontantCommission")
                DictioEmplacement.Add("MontantCommission", maColumnName)
            ElseIf maColumnName.Contains("TAUX") Or maColumnName.Contains("RATE") Then
                MotClé.Remove("TauxCommission")
                DictioEmplacement.Add("TauxCommission", maColumnName)

            End If
        Next

        If MotClé.Count = 0 Then
            Dim ConciliationTableLogKey As Integer = SaveConciliationLog(PKUser,
                                                                         2, NomDocument, monPath)
            SaveToBD(excelTable, ConciliationTableLogKey, DictioEmplacement)
            res = 1
        End If
        Return res
    End Function

    ''' <summary>
    ''' Layout code 3: uses short keywords, so the order of the tests decides ambiguous headings.
    ''' </summary>
    Function ImportEconomicalFile(ByRef excelTable As cEvrorenDataTable, PKUser As Integer, NomDocument As String, monPath As String) As Integer

        Dim res As Integer = 0
        Dim maColumnName As String

        Dim MotClé As New List(Of String) From {
            "NoPolice",
            "NomClient",
            "DateEff",
            "PrimeFacture",
            "Honoraire",
            "MontantCommission",
            "TauxCommission"
        }
        Dim DictioEmplacement As New Dictionary(Of String, String)
        For Each spreadColumn As DataColumn In excelTable.Columns
            maColumnName = spreadColumn.ColumnName
            ' ASSURÉ is tested before PRIME, and POLICE before DATE. A heading such as "DATE
            ' POLICE" is therefore taken as the policy number, and DateEff stays missing unless
            ' another heading holds DATE.
            If maColumnName.Contains("ASSURÉ") Then
                MotClé.Remove("NomClient")
                DictioEmplacement.Add("NomClient", maColumnName)
            ElseIf maColumnName.Contains("PRIME") Then
                MotClé.Remove("PrimeFacture")
                DictioEmplacement.Add("PrimeFacture", maColumnName)
            ElseIf maColumnName.Contains("POLICE") Then
                MotClé.Remove("NoPolice")
                DictioEmplacement.Add("NoPolice", maColumnName)
            ElseIf maColumnName.Contains("DATE") Then
                MotClé.Remove("DateEff")
                DictioEmplacement.Add("DateEff", maColumnName)
            ElseIf maColumnName.Contains("HONORAIRE") Then
                MotClé.Remove("Honoraire")
                DictioEmplacement.Add("Honoraire", maColumnName)
            ElseIf maColumnName.Contains("COMMISSION") AndAlso maColumnName.ToUpper.Contains("MONTANT") Then
                MotClé.Remove("MontantCommission")
                DictioEmplacement.Add("MontantCommission", maColumnName)
            ElseIf maColumnName.Contains("TAUX") AndAlso maColumnName.ToUpper.Contains("COMMISSION") Then
                MotClé.Remove("TauxCommission")
                DictioEmplacement.Add("TauxCommission", maColumnName)
            End If
        Next

        If MotClé.Count = 0 Then
            Dim ConciliationTableLogKey As Integer = SaveConciliationLog(PKUser,
                                                                         3, NomDocument, monPath)
            SaveToBD(excelTable, ConciliationTableLogKey, DictioEmplacement)
            res = 1
        End If
        Return res
    End Function

    ''' <summary>
    ''' Layout code 4: a transaction listing with one line per amount. Its lines are merged per
    ''' transaction by NovaSaveToBD instead of copied one to one.
    ''' </summary>
    Function ImportNovaproFile(ByRef excelTable As cEvrorenDataTable, PKUser As Integer, NomDocument As String, monPath As String) As Integer

        Dim res As Integer = 0
        Dim maColumnName As String

        Dim MotClé As New List(Of String) From {
            "NomClient",
            "Montant",
            "NoPolice",
            "DateEff",
            "Description",
            "Transaction",
            "Desc2"
        }
        ' Stores column positions rather than names, and NovaSaveToBD and FeedRowNovaMontant read
        ' cells by these indexes.
        Dim DictioEmplacement As New Dictionary(Of String, Integer)
        For i As Integer = 0 To excelTable.Columns.Count - 1
            maColumnName = excelTable.Columns(i).ColumnName
            If maColumnName.Contains("Date fermeture") Then
                MotClé.Remove("DateEff")
                DictioEmplacement.Add("DateEff", i)
            ElseIf maColumnName.Contains("Nom du client") Then
                MotClé.Remove("NomClient")
                DictioEmplacement.Add("NomClient", i)
            ElseIf maColumnName.Contains("Police n°") Then
                MotClé.Remove("NoPolice")
                DictioEmplacement.Add("NoPolice", i)
            ElseIf maColumnName.Contains("Trans.") Then
                MotClé.Remove("Transaction")
                DictioEmplacement.Add("Transaction", i)
            ElseIf maColumnName.Contains("Descr. 2") Then
                MotClé.Remove("Desc2")
                DictioEmplacement.Add("Desc2", i)
            ElseIf maColumnName.Contains("Descr.") Then
                MotClé.Remove("Description")
                DictioEmplacement.Add("Description", i)
            ElseIf maColumnName.Contains("Détails (acompte)") Then
                MotClé.Remove("Montant")
                DictioEmplacement.Add("Montant", i)
            End If
        Next

        If MotClé.Count = 0 Then
            Dim ConciliationTableLogKey As Integer = SaveConciliationLog(PKUser,
                                                                         4, NomDocument, monPath)
            NovaSaveToBD(excelTable, ConciliationTableLogKey, DictioEmplacement)
            res = 1
        End If
        Return res
    End Function


    Private Function SaveConciliationLog(FKEmployer As Integer, FKConcilAssureur As Integer, FileName As String, Path As String) As Integer

        Dim dictioQuery As New Dictionary(Of String, String)
        dictioQuery.Add("FKEmployer", FKEmployer.ToString)
        dictioQuery.Add("FKConciliationAssureur", FKConcilAssureur.ToString)

        ' With no name given, the name comes from the path without its extension; for example
        ' ...\releve.xlsx gives releve.
        If FileName.IsNullOrEmpty Then
            FileName = System.IO.Path.GetFileNameWithoutExtension(Path)
        End If
        dictioQuery.Add("FileName", FileName)
        dictioQuery.Add("Path", Path)

        ' The callers use the value returned by Insert as FKConciliationTableLog for every row
        ' they save.
        Return G_DBConnection.Insert("ConciliationTableLog", dictioQuery)
    End Function

    Private Sub NovaSaveToBD(ByVal excelTable As cEvrorenDataTable, FKLog As Integer, ByRef dictioTranslater As Dictionary(Of String, Integer))
        Dim query As String = "SELECT PKConciliationTable,
NoPolice,
FKConciliationTableLog,
NomClient,
DateEff,
PrimeFacture,
Honoraire,
TauxCommission,
MontantCommission
FROM ConciliationTable
WHERE 1 = 0"
        ' WHERE 1 = 0 returns no rows, so theTable starts empty but carries the ConciliationTable
        ' columns, keyed on PKConciliationTable.
        Dim theTable As cEvrorenDataTable = G_DBConnection.GetDataTableWithCommands(query, "PKConciliationTable", "")
        Dim dictioMontant As New Dictionary(Of String, DataRow)
        ' Spreadsheet lines are grouped by transaction number. The first line of a group creates
        ' the output row, and the later lines only add amounts to it, overwriting any field
        ' already set.
        For Each spreadRow As DataRow In excelTable.Rows
            ' Runs of two or more whitespace characters become one space before the split. For
            ' example "4512   FACTURE" gives ["4512", "FACTURE"], and "4512" is the grouping key.
            Dim maTransaction As String() = Text.RegularExpressions.Regex.Replace(spreadRow(dictioTranslater("Transaction")).ToString, "\s{2,}", " ").Trim.Split(" "c)
            If dictioMontant.ContainsKey(maTransaction(0)) Then
                Dim maRow As DataRow = dictioMontant(maTransaction(0))
                FeedRowNovaMontant(maTransaction, spreadRow, dictioTranslater, maRow)
            Else
                Dim maRow As DataRow = theTable.NewRow
                maRow("FKConciliationTableLog") = FKLog
                ' Only the first space-separated token of the policy cell is kept. Client name and
                ' date come from the first line of the group only.
                maRow("NoPolice") = spreadRow(dictioTranslater("NoPolice")).ToString.Trim.Split(" "c)(0)
                maRow("NomClient") = spreadRow(dictioTranslater("NomClient")).ToString.Trim
                maRow("DateEff") = spreadRow(dictioTranslater("DateEff")).ToString.Trim
                FeedRowNovaMontant(maTransaction, spreadRow, dictioTranslater, maRow)
                dictioMontant.Add(maTransaction(0), maRow)
            End If
        Next
        ' Rows are added only after all lines are merged, and the table is saved only when at
        ' least one transaction was found.
        If dictioMontant.Count > 0 Then
            For Each dictioMontantItem As KeyValuePair(Of String, DataRow) In dictioMontant
                theTable.Rows.Add(dictioMontantItem.Value)
            Next
            G_DBConnection.UpdateDataTableWithCommand(theTable, True)
        End If
    End Sub

    Private Sub FeedRowNovaMontant(maTransaction As String(), ByRef spreadRow As DataRow, ByRef DictioEmplacement As Dictionary(Of String, Integer), ByRef MaRow As DataRow)
        ' The second token of the transaction cell chooses the branch, so that cell needs at least
        ' two tokens. A FACTURE line holds a premium or a fee, and any other line holds a
        ' commission.
        If maTransaction(1).Trim.ToUpper = "FACTURE" Then
            Dim motClé As New List(Of String) From {
                "HONORAIRE",
                "HONORAIRES"
                    }
            ' The amount counts as a fee when the first word of Desc2, uppercased, is HONORAIRE or
            ' HONORAIRES; otherwise it is the invoiced premium.
            If motClé.Contains(Text.RegularExpressions.Regex.Replace(spreadRow(DictioEmplacement("Desc2")).ToString, "\s{2,}", " ").Trim.Split(" "c)(0).ToUpper) Then
                MaRow("Honoraire") = mDeltek.EvrorenCDec(spreadRow(DictioEmplacement("Montant")).ToString.Trim)
            Else
                MaRow("PrimeFacture") = mDeltek.EvrorenCDec(spreadRow(DictioEmplacement("Montant")).ToString.Trim)
            End If
        Else
            ' The rate is the Description text before its first "%". For example "12.5% sur prime"
            ' gives "12.5" before conversion with EvrorenCDec.
            MaRow("TauxCommission") = mDeltek.EvrorenCDec(spreadRow(DictioEmplacement("Description")).ToString.Trim.Split("%"c)(0))
            MaRow("MontantCommission") = mDeltek.EvrorenCDec(spreadRow(DictioEmplacement("Montant")).ToString.Trim)
        End If
    End Sub

    Private Sub SaveToBD(ByRef maTable As cEvrorenDataTable, FKConciliationTableLog As Integer,
                         translatedDictio As Dictionary(Of String, String))
        Dim query As String = "SELECT PKConciliationTable,
NoPolice,
FKConciliationTableLog,
NomClient,
DateEff,
PrimeFacture,
Honoraire,
TauxCommission,
MontantCommission
FROM ConciliationTable
WHERE 1 = 0"
        Dim theTable As cEvrorenDataTable = G_DBConnection.GetDataTableWithCommands(query, "PKConciliationTable", "")

        For Each spreadRow As DataRow In maTable.Rows
            ' Lines with an empty date cell are skipped entirely; a DBNull cell also gives an
            ' empty string here.
            If spreadRow(translatedDictio("DateEff")).ToString.Length = 0 Then
                Continue For
            End If
            Dim maRow As DataRow = theTable.NewRow
            maRow("NoPolice") = spreadRow(translatedDictio("NoPolice")).ToString.Trim
            maRow("NomClient") = spreadRow(translatedDictio("NomClient")).ToString.Trim
            Dim maDate As Date
            ' An 8-character value without slashes is read as yyyyMMdd and rebuilt as yyyy-MM-dd
            ' before conversion. Any other value goes through CDate, which follows the current culture.
            If spreadRow(translatedDictio("DateEff")).ToString.Length = 8 AndAlso Not spreadRow(translatedDictio("DateEff")).ToString.Contains("/") Then
                Dim maString As String = spreadRow(translatedDictio("DateEff")).ToString
                maDate = CType(maString.Substring(0, 4) & "-" & maString.Substring(4, 2) & "-" & maString.Substring(6, 2), Date)
            Else
                maDate = CDate(spreadRow(translatedDictio("DateEff")))
            End If
            maRow("DateEff") = maDate.ToMysqlDateString
            maRow("PrimeFacture") = mDeltek.EvrorenCDec(spreadRow(translatedDictio("PrimeFacture")).ToString.Trim)
            ' Honoraire is filled only for layouts that mapped it; for layout 2 the column stays
            ' at its default.
            If translatedDictio.ContainsKey("Honoraire") Then
                maRow("Honoraire") = mDeltek.EvrorenCDec(spreadRow(translatedDictio("Honoraire")).ToString.Trim)
            End If
            maRow("MontantCommission") = mDeltek.EvrorenCDec(spreadRow(translatedDictio("MontantCommission")).ToString.Trim)
            maRow("TauxCommission") = mDeltek.EvrorenCDec(spreadRow(translatedDictio("TauxCommission")).ToString.Trim)
            maRow("FKConciliationTableLog") = FKConciliationTableLog
            theTable.Rows.Add(maRow)
        Next
        ' Runs even when every line was skipped and theTable holds no new rows.
        G_DBConnection.UpdateDataTableWithCommand(theTable, True)
    End Sub
End Module
