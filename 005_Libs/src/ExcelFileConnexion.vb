Imports System.Text.RegularExpressions
Imports ExcelLibrary.SpreadSheet

''' <summary>
''' Writes cells of an .xls file. Statements of the form
''' UPDATE [Sheet$B3:B3] SET [F1] = 'value'; are queued by AddToExecutionPlan and applied to the
''' file, in order, by Flush.
''' </summary>
Public Class ExcelFileConnexion
    Implements IDisposable

    Private ReadOnly m_FileName As String
    Private ReadOnly m_Plan As New List(Of String)
    ''' <summary>
    ''' Only the first cell of the range is used: the second cell reference is matched but ignored,
    ''' so [Feuil$B3:D9] writes B3 alone. The value may contain doubled quotes and, with Singleline,
    ''' line breaks.
    ''' </summary>
    Private Shared ReadOnly m_Update As New Regex("^UPDATE \[(?<sheet>.*)\$(?<col>[A-Z]+)(?<row>\d+):[A-Z]+\d+\] SET \[F1\] = '(?<value>(?:[^']|'')*)';?$", RegexOptions.Singleline)

    Public Sub New(ByVal fileName As String)
        m_FileName = fileName
    End Sub

    Public Sub AddToExecutionPlan(ByVal sql As String)
        m_Plan.Add(sql)
    End Sub

    Public Sub Flush()
        Dim book As Workbook = Workbook.Load(m_FileName)
        For Each sql As String In m_Plan
            Dim m As Match = m_Update.Match(sql.Trim)
            ' An unmatched statement throws before Save and before the plan is cleared, so the
            ' file on disk is left unchanged.
            If Not m.Success Then Throw New InvalidOperationException("Commande non reconnue : " & sql)
            Dim sheet As Worksheet = book.Worksheets.FirstOrDefault(Function(w) w.Name = m.Groups("sheet").Value)
            ' A sheet name that is not in the workbook gets a new sheet, appended at the end.
            If sheet Is Nothing Then
                sheet = New Worksheet(m.Groups("sheet").Value)
                book.Worksheets.Add(sheet)
            End If
            ' Column letters are read as base 26 with A as 1. Example: "AB" gives 1*26+2 = 28.
            Dim col As Integer = 0
            For Each c As Char In m.Groups("col").Value
                col = col * 26 + (AscW(c) - AscW("A"c) + 1)
            Next
            ' Row and column become zero-based, so B3 maps to (2, 1). Each value is stored as
            ' text, with '' turned back into '.
            sheet.Cells(CInt(m.Groups("row").Value) - 1, col - 1) = New Cell(m.Groups("value").Value.Replace("''", "'"))
        Next
        ' The plan is emptied before saving, so a later Flush applies only statements queued after
        ' this one.
        m_Plan.Clear()
        book.Save(m_FileName)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Queued statements are dropped without being written. Only Flush writes to the file.
        m_Plan.Clear()
    End Sub
End Class
