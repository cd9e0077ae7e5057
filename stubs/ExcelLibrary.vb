' Stands in for ExcelLibrary (ExcelLibrary.SpreadSheet): a workbook of sheets of cells, saved to
' and loaded from Excel 97-2003 .xls files through NPOI (HSSF).
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace ExcelLibrary.SpreadSheet

    Public Enum CellFormatType
        General
        Number
    End Enum

    Public Class CellFormat
        Public Shared ReadOnly General As New CellFormat(CellFormatType.General, "General")

        Public ReadOnly Property FormatType As CellFormatType
        Public ReadOnly Property FormatString As String

        Public Sub New(formatType As CellFormatType, formatString As String)
            Me.FormatType = formatType
            Me.FormatString = formatString
        End Sub
    End Class

    Public Class Cell
        Public Property Value As Object
        ''' <summary>The Excel number format, e.g. "yyyy-MM-dd" or "# ### ##0.00".</summary>
        Public Property FormatString As String

        Public Sub New(value As Object)
            Me.New(value, CellFormat.General)
        End Sub

        Public Sub New(value As Object, format As CellFormat)
            Me.New(value, format.FormatString)
        End Sub

        Public Sub New(value As Object, formatString As String)
            Me.Value = value
            Me.FormatString = formatString
        End Sub

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Value Is Nothing OrElse IsDBNull(Value)
            End Get
        End Property
    End Class

    ''' <summary>Cells by zero-based row and column; a cell never set reads as an empty cell.</summary>
    Public Class CellCollection
        Friend ReadOnly Rows As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Cell))

        Default Public Property Item(row As Integer, column As Integer) As Cell
            Get
                Dim cells As SortedDictionary(Of Integer, Cell) = Nothing
                Dim found As Cell = Nothing
                If Rows.TryGetValue(row, cells) AndAlso cells.TryGetValue(column, found) Then Return found
                Return New Cell(Nothing)
            End Get
            Set(value As Cell)
                If Not Rows.ContainsKey(row) Then Rows.Add(row, New SortedDictionary(Of Integer, Cell))
                Rows(row)(column) = value
            End Set
        End Property
    End Class

    Public Class Worksheet
        Public Property Name As String
        Public ReadOnly Property Cells As New CellCollection

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New List(Of Worksheet)

        Public Sub Save(fileName As String)
            Dim book As New HSSFWorkbook()
            Dim styles As New Dictionary(Of String, ICellStyle)
            For Each sheet In Worksheets
                Dim target = book.CreateSheet(WorkbookUtil.CreateSafeSheetName(sheet.Name))
                For Each row In sheet.Cells.Rows
                    Dim targetRow = target.CreateRow(row.Key)
                    For Each cell In row.Value
                        If cell.Value.IsEmpty Then Continue For
                        Dim targetCell = targetRow.CreateCell(cell.Key)
                        Dim value = cell.Value.Value
                        If TypeOf value Is Date Then
                            targetCell.SetCellValue(CDate(value))
                        ElseIf TypeOf value Is Boolean Then
                            targetCell.SetCellValue(CBool(value))
                        ElseIf TypeOf value Is String OrElse Not IsNumeric(value) Then
                            targetCell.SetCellValue(value.ToString())
                        Else
                            targetCell.SetCellValue(CDbl(value))
                        End If
                        Dim format = cell.Value.FormatString
                        If Not String.IsNullOrEmpty(format) AndAlso format <> CellFormat.General.FormatString Then
                            If Not styles.ContainsKey(format) Then
                                styles(format) = book.CreateCellStyle()
                                styles(format).DataFormat = book.CreateDataFormat().GetFormat(format)
                            End If
                            targetCell.CellStyle = styles(format)
                        End If
                    Next
                Next
            Next
            Using output = File.Create(fileName)
                book.Write(output)
            End Using
        End Sub

        Public Shared Function Load(fileName As String) As Workbook
            Dim result As New Workbook
            Using input = File.OpenRead(fileName)
                Dim book As New HSSFWorkbook(input)
                For i = 0 To book.NumberOfSheets - 1
                    Dim sheet = book.GetSheetAt(i)
                    Dim worksheet As New Worksheet(sheet.SheetName)
                    For Each row As IRow In sheet
                        For Each sourceCell In row.Cells
                            Dim value = ReadValue(sourceCell, sourceCell.CellType)
                            If value IsNot Nothing Then
                                worksheet.Cells(row.RowNum, sourceCell.ColumnIndex) = New Cell(value, sourceCell.CellStyle.GetDataFormatString())
                            End If
                        Next
                    Next
                    result.Worksheets.Add(worksheet)
                Next
            End Using
            Return result
        End Function

        ''' <summary>Numbers in a date format come back as dates; formulas give their last result.</summary>
        Private Shared Function ReadValue(cell As ICell, type As CellType) As Object
            Select Case type
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue
                    Return cell.NumericCellValue
                Case CellType.String
                    Return cell.StringCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
                Case CellType.Formula
                    Return ReadValue(cell, cell.CachedFormulaResultType)
            End Select
            Return Nothing
        End Function
    End Class

End Namespace
