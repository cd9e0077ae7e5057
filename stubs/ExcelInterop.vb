' Stands in for Microsoft.Office.Interop.Excel (the Excel object model, ProgId "Excel.Application"):
' opens a workbook, its sheets 1-based, the used range of a sheet and its values as a 1-based
' two-dimensional array, with only the members the callers use. The file is read with NPOI
' (.xls and .xlsx).
Imports NPOI.SS.UserModel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlRangeValueDataType
        xlRangeValueDefault = 10
    End Enum

    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        ''' <summary>
        ''' An empty body: nothing is closed here, whereas Excel's Quit shuts down the Excel
        ''' application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(ByVal Filename As String) As Workbook
            Using fs As New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Return New Workbook(WorkbookFactory.Create(fs))
            End Using
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly m_book As IWorkbook

        Friend Sub New(ByVal book As IWorkbook)
            m_book = book
        End Sub

        ''' <summary>Sheet by its 1-based index.</summary>
        Public ReadOnly Property Sheets(ByVal index As Integer) As Worksheet
            Get
                Return New Worksheet(m_book.GetSheetAt(index - 1))
            End Get
        End Property

        Public Sub Close()
            m_book.Close()
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly m_sheet As ISheet

        Friend Sub New(ByVal sheet As ISheet)
            m_sheet = sheet
        End Sub

        ''' <summary>From the first to the last row and column that hold a cell.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim firstCol As Integer = Integer.MaxValue, lastCol As Integer = -1
                For r As Integer = m_sheet.FirstRowNum To m_sheet.LastRowNum
                    Dim row As IRow = m_sheet.GetRow(r)
                    If row IsNot Nothing AndAlso row.LastCellNum > 0 Then
                        firstCol = Math.Min(firstCol, CInt(row.FirstCellNum))
                        lastCol = Math.Max(lastCol, row.LastCellNum - 1)
                    End If
                Next
                Return New Range(m_sheet, m_sheet.FirstRowNum, m_sheet.LastRowNum, If(lastCol < 0, 0, firstCol), lastCol)
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly m_sheet As ISheet
        Private ReadOnly m_r1, m_r2, m_c1, m_c2 As Integer

        Friend Sub New(ByVal sheet As ISheet, ByVal r1 As Integer, ByVal r2 As Integer, ByVal c1 As Integer, ByVal c2 As Integer)
            m_sheet = sheet : m_r1 = r1 : m_r2 = r2 : m_c1 = c1 : m_c2 = c2
        End Sub

        ''' <summary>Cells as Object(1 To rows, 1 To columns): Double, String, Boolean or Date, Nothing when empty.</summary>
        Public ReadOnly Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                ' The result is always a 1-based two-dimensional array, even for a single cell,
                ' whereas Excel's Range.Value returns the bare value for a one-cell range.
                Dim rows As Integer = Math.Max(0, m_r2 - m_r1 + 1), cols As Integer = Math.Max(0, m_c2 - m_c1 + 1)
                Dim values As Array = Array.CreateInstance(GetType(Object), New Integer() {rows, cols}, New Integer() {1, 1})
                For r As Integer = 0 To rows - 1
                    Dim row As IRow = m_sheet.GetRow(m_r1 + r)
                    If row Is Nothing Then Continue For
                    For c As Integer = 0 To cols - 1
                        values.SetValue(CellValue(row.GetCell(m_c1 + c)), r + 1, c + 1)
                    Next
                Next
                Return values
            End Get
        End Property

        Private Shared Function CellValue(ByVal cell As ICell) As Object
            If cell Is Nothing Then Return Nothing
            Dim t As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case t
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue
                    Return cell.NumericCellValue
                Case CellType.String
                    If cell.StringCellValue = "" Then Return Nothing
                    Return cell.StringCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
                Case Else
                    Return Nothing
            End Select
        End Function
    End Class
End Namespace
