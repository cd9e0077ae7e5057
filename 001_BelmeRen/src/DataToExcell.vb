' Exports tabular data to a legacy .xls workbook using ExcelLibrary, from a list of DataGridViews,
' a single data table or a whole data set. The public entry points feed each source through
' AddGrid or AddTable, which open sheets via AddPage/Addheader and write rows while sharing the
' row, column, total-row and sheet counters held in fields. A source that grows too long is split
' across extra sheets, and writing stops once the running total reaches a cap, which sets the
' truncated flag. saveFile then pads small workbooks through PutRightSize and writes the file, and
' Reset must be called before reusing the instance.
Imports ExcelLibrary.SpreadSheet
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Public Class DataToExcell

    Dim workbook As New Workbook
    Dim worksheet As Worksheet
    ''' <summary>
    ''' Scratch holder for the text of the cell AddTable is currently writing.
    ''' </summary>
    Dim texte As String
    Dim iRow As Integer = 0
    Dim iCol As Integer = 0
    Dim iTotalRows As Integer = 0
    ''' <summary>
    ''' Numbers the sheets opened by AddPage. GridView2Excell restarts it per grid, while Set2Excell
    ''' keeps it running across tables.
    ''' </summary>
    Dim iSheetCount As Integer = 0
    ''' <summary>
    ''' Set once any row limit is hit. Reset does not clear it, so GetTruncate stays True for later
    ''' exports on the same instance.
    ''' </summary>
    Private truncated As Boolean = False

    Public ReadOnly Property GetTruncate() As Boolean
        Get
            Return truncated
        End Get
    End Property

    ''' <summary>
    ''' Each grid adds its own sheet(s) to the shared workbook. The file is written only if at least
    ''' one grid had rows, but FileName, possibly replaced by GetFileNameUnsed, is returned either
    ''' way.
    ''' </summary>
    Public Function GridView2Excell(ByVal FileName As String, ByVal tableList As List(Of DataGridView), Optional ByRef createUniqueName As Boolean = False) As String
        Dim anySheetAdded As Boolean = False
        For Each obj As DataGridView In tableList
            iSheetCount = 0
            ' Or (not OrElse) is used here, so AddGrid still runs for every grid after one has
            ' already added a sheet.
            anySheetAdded = anySheetAdded Or AddGrid(obj)

        Next
        If createUniqueName Then
            FileName = GetFileNameUnsed(FileName, g_FolderIntermediaireLocalApp, ".xls", True)
        End If
        If anySheetAdded Then saveFile(FileName)
        Return FileName
    End Function

    Public Sub Table2Excell(ByVal FileName As String, ByVal table As cEvrorenDataTable)
        If AddTable(table) Then
            saveFile(FileName)
        End If
    End Sub


    Public Sub Set2Excell(ByVal FileName As String, ByVal mySet As cEvrorenDataSet)

        Dim i As Integer = 0
        ' Tables are added in order. After each table the loop stops if the accumulated row total
        ' exceeds 70000, so later tables are dropped.
        For i = i To mySet.Tables.Count - 1
            Dim table As DataTable = mySet.Tables.Item(i)
            If AddTable(table) Then
                iRow = 0
                iCol = 0
            End If
            If iTotalRows + iRow > 70000 Then
                Exit For
            End If

        Next
        ' iTotalRows includes header rows, so it is above zero as soon as any table had at least
        ' one data row.
        If iTotalRows > 0 Then
            saveFile(FileName)
        End If

    End Sub
    ''' <summary>
    ''' Writes the header plus all rows, splitting to a new "Sheet N" page when a page reaches 35000
    ''' rows and stopping when the total reaches 70000. For example, a 50,000-row table on a fresh
    ''' instance gives 34,999 data rows on page one, then 15,001 on page two, and iTotalRows ends at
    ''' 50,002. Returns False and adds nothing for a table with no rows.
    ''' </summary>
    Private Function AddTable(ByVal table As DataTable) As Boolean
        Dim sheetAdded As Boolean = False
        If table.Rows.Count > 0 Then

            AddPage(table)

            For Each tRow As DataRow In table.Rows
                ' The current partial page is still added before returning, so the rows already
                ' written are kept.
                If iTotalRows + iRow >= 70000 Then
                    truncated = True
                    workbook.Worksheets.Add(worksheet)
                    iTotalRows = iTotalRows + iRow
                    Return True
                End If
                If iRow >= 35000 Then
                    AddPage(table, True)
                End If

                For iCol = 0 To table.Columns.Count - 1
                    texte = tRow(iCol).ToString()
                    worksheet.Cells(iRow, iCol) = New Cell(texte)
                Next
                iRow = iRow + 1
            Next

            workbook.Worksheets.Add(worksheet)
            sheetAdded = True
            iTotalRows = iTotalRows + iRow
        End If

        Return sheetAdded
    End Function

    ''' <summary>
    ''' When fewer than 100 rows were written, adds a sheet named "Extra" with a blank cell in
    ''' column 0 for each row from iTotalRows through 100. For example, 40 rows gives 61 blank cells
    ''' on rows 40 to 100.
    ''' </summary>
    Private Sub PutRightSize()
        If iTotalRows < 100 Then

            worksheet = New Worksheet("Extra")
            For i As Integer = iTotalRows To 100

                worksheet.Cells(i, 0) = New Cell(" ")
            Next
            workbook.Worksheets.Add(worksheet)
        End If

    End Sub
    Public Sub Reset()
        iRow = 0
        iCol = 0
        iTotalRows = 0
        ' Replacing the workbook drops every sheet added so far. The current worksheet field is
        ' left as is, but AddPage replaces it before use.
        workbook = New Workbook
        iSheetCount = 0
    End Sub

    ''' <summary>
    ''' With SaveBefore, the filled page is added to the workbook and its rows are counted before a
    ''' fresh page is started. The header then occupies row 0, leaving iRow at 1.
    ''' </summary>
    Private Sub AddPage(table As DataTable, Optional SaveBefore As Boolean = False)
        If SaveBefore Then
            workbook.Worksheets.Add(worksheet)
            iTotalRows += iRow
        End If
        iSheetCount += 1

        worksheet = New Worksheet("Sheet " & iSheetCount)

        iRow = 0

        iCol = 0
        Addheader(table)
    End Sub

    Private Sub AddPage(table As DataGridView, dictio As Dictionary(Of Integer, String), Optional SaveBefore As Boolean = False)
        If SaveBefore Then
            workbook.Worksheets.Add(worksheet)
            iTotalRows += iRow
        End If
        iSheetCount += 1
        Dim sTempStr As String = String.Empty


        ' The sheet name comes from the data source's text unless the source is absent or a
        ' DataView, in which case the grid's Name is used. Non-blank grid Text overrides both, and
        ' "Sheet" is the fallback.
        If Not table.DataSource Is Nothing AndAlso Not "System.Data.DataView" = table.DataSource.ToString() Then

            sTempStr = table.DataSource.ToString
        Else
            sTempStr = table.Name
        End If

        If table.Text.Trim <> String.Empty Then
            sTempStr = table.Text.Trim
        End If

        If String.IsNullOrEmpty(sTempStr) Then
            sTempStr = "Sheet"
        End If

        ' Grids with more than 35000 rows get the sheet counter appended to every page name, which
        ' keeps split pages distinct. Otherwise only ":" and "/" are stripped.
        If table.RowCount > 35000 Then
            worksheet = New Worksheet(sTempStr.Replace(":", "") & " " & iSheetCount.ToString)
        Else
            worksheet = New Worksheet(sTempStr.Replace(":", "").Replace("/", ""))
        End If

        iRow = 0
        iCol = 0
        Addheader(table, dictio)
    End Sub

    Private Sub Addheader(table As DataTable)
        For Each col As DataColumn In table.Columns
            worksheet.Cells(iRow, iCol) = New Cell(col.ColumnName)
            iCol = iCol + 1
        Next
        iRow = iRow + 1
    End Sub

    ''' <summary>
    ''' dictio maps display index to column name, so headers follow the on-screen column order.
    ''' Hidden columns are skipped, so the written columns stay contiguous.
    ''' </summary>
    Private Sub Addheader(table As DataGridView, dictio As Dictionary(Of Integer, String))
        Dim liste As New List(Of String)
        For i As Integer = 0 To table.ColumnCount - 1

            If table.Columns.Item(dictio(i)).Visible Then
                worksheet.Cells(iRow, iCol) = New Cell(table.Columns.Item(dictio(i)).HeaderText)
                iCol = iCol + 1
                If Not liste.Contains(table.Columns.Item(dictio(i)).CellType.ToString) Then
                    liste.Add(table.Columns.Item(dictio(i)).CellType.ToString)
                End If

            End If

        Next

        iRow = iRow + 1
        iCol = 0


    End Sub

    Private Sub saveFile(ByVal FileName As String)
        PutRightSize()
        workbook.Save(FileName)
    End Sub

    ''' <summary>
    ''' Mirrors AddTable for grids, with a 45000-row page split and a 90000-row total cap. When a
    ''' column named "PutInOne" exists and a row's value is true, only that row's "PutInOneText" is
    ''' written, in column 0.
    ''' </summary>
    Private Function AddGrid(ByVal table As DataGridView) As Boolean
        Dim sheetAdded As Boolean = False
        Dim bUseBunch As Boolean = False
        If table.Columns.Contains("PutInOne") Then
            bUseBunch = True
        End If

        If table.Rows.Count > 0 Then
            Dim dictio As New Dictionary(Of Integer, String)

            For i = 0 To table.ColumnCount - 1

                ' Keying by DisplayIndex requires unique indices. A duplicate makes Dictionary.Add
                ' throw.
                dictio.Add(table.Columns(i).DisplayIndex, table.Columns(i).Name)
            Next

            AddPage(table, dictio)
            For rowIndex As Integer = 0 To table.RowCount - 1
                If iTotalRows + iRow >= 90000 Then
                    truncated = True
                    workbook.Worksheets.Add(worksheet)
                    iTotalRows = iTotalRows + iRow
                    Return True
                End If
                If iRow >= 45000 Then
                    AddPage(table, dictio, True)
                End If

                If bUseBunch AndAlso CBool(table.Rows(rowIndex).Cells("PutInOne").Value) Then
                    Dim tmpText = table.Rows(rowIndex).Cells("PutInOneText").Value.ToString
                    worksheet.Cells(iRow, 0) = New Cell(tmpText)
                Else
                    For colIndex As Integer = 0 To table.ColumnCount - 1

                        If table.Columns(dictio(colIndex)).Visible Then

                            ' CellType is matched against these types to choose the cell format.
                            ' Numeric cells use the column's own format when one is set, and
                            ' otherwise a grouped pattern with two decimals for Decimal/Double or
                            ' none for integers.
                            Select Case table.Columns(dictio(colIndex)).CellType
                                Case GetType(Decimal), GetType(Double), GetType(EvrorenDataGridViewNumbox)
                                    Dim Value As Double
                                    If Not IsDBNull(table.Rows(rowIndex).Cells(dictio(colIndex)).Value) Then
                                        ' The cell value is converted implicitly to Double, so
                                        ' this conversion throws if the value cannot be converted.
                                        Value = table.Rows(rowIndex).Cells(dictio(colIndex)).Value

                                        If table.Columns(dictio(colIndex)).DefaultCellStyle.Format.ToString = "" Then

                                            worksheet.Cells(iRow, iCol) = New Cell(Value, New CellFormat(CellFormatType.Number, "# ### ##0.00"))
                                        Else
                                            worksheet.Cells(iRow, iCol) = New Cell(Value, New CellFormat(CellFormatType.Number, table.Columns(dictio(colIndex)).DefaultCellStyle.Format))

                                        End If
                                    End If
                                Case GetType(Integer), GetType(Int16), GetType(Int32)
                                    Dim Value As Double
                                    If Not IsDBNull(table.Rows(rowIndex).Cells(dictio(colIndex)).Value) Then
                                        Value = table.Rows(rowIndex).Cells(dictio(colIndex)).Value
                                        If table.Columns(dictio(colIndex)).DefaultCellStyle.Format.ToString = "" Then
                                            worksheet.Cells(iRow, iCol) = New Cell(Value, New CellFormat(CellFormatType.Number, "# ### ##0"))
                                        Else
                                            worksheet.Cells(iRow, iCol) = New Cell(Value, New CellFormat(CellFormatType.Number, table.Columns(dictio(colIndex)).DefaultCellStyle.Format))
                                        End If
                                    End If

                                Case GetType(Date), GetType(CalendarCell)

                                    If Not IsDBNull(table.Rows(rowIndex).Cells(dictio(colIndex)).Value) AndAlso Not table.Rows(rowIndex).Cells(dictio(colIndex)).Value Is Nothing Then
                                        Dim Value As Date

                                        Value = table.Rows(rowIndex).Cells(dictio(colIndex)).Value
                                        worksheet.Cells(iRow, iCol) = New Cell(Value, "yyyy-MM-dd")
                                    End If

                                Case Else
                                    If Not IsDBNull(table.Rows(rowIndex).Cells(dictio(colIndex)).Value) AndAlso Not table.Rows(rowIndex).Cells(dictio(colIndex)).Value Is Nothing Then
                                        Dim Value As String

                                        Value = table.Rows(rowIndex).Cells(dictio(colIndex)).Value.ToString()
                                        ' After escaping, text longer than 8221 characters is cut
                                        ' to its first 8218 plus "...". A 9000-character value
                                        ' therefore becomes exactly 8221 characters.
                                        Value = FusionEscape(Value, "xls")
                                        If Value.Length > 8221 Then
                                            Value = Value.Substring(0, 8218) & "..."
                                        End If
                                        worksheet.Cells(iRow, iCol) = New Cell(Value, CellFormat.General)
                                    End If

                            End Select
                            ' iCol advances even when a null cell was skipped, so later values
                            ' stay under their headers.
                            iCol = iCol + 1

                        End If

                    Next
                End If
                iRow = iRow + 1
                iCol = 0
            Next

            workbook.Worksheets.Add(worksheet)
            sheetAdded = True

            iTotalRows = iTotalRows + iRow
        End If

        Return sheetAdded
    End Function
End Class
