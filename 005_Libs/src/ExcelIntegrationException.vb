''' <summary>
''' Reports a failure while reading Excel data in one of two forms: a single located error carrying
''' sheet, row and column, or an aggregate holding a list of such errors. The location constructors
''' leave the list empty. The aggregate constructors leave the location at zero and Nothing.
''' </summary>
Public Class ExcelIntegrationException
    Inherits Exception

    Public ReadOnly Property ExcelColumn As Integer

    Public ReadOnly Property ExcelRow As Integer

    Public ReadOnly Property ExcelSheet As String

    Public ReadOnly Property InnerExcellIntegrationException As New List(Of ExcelIntegrationException)

    Public Sub New(ByVal excelSheet As String, ByVal excelRow As Integer, ByVal excelCell As Integer)
        Me.New(String.Empty, excelSheet, excelRow, excelCell)
    End Sub

    Public Sub New(ByVal message As String, ByVal excelSheet As String, ByVal excellRow As Integer, ByVal excelCell As Integer)
        MyBase.New(message)

        Me.ExcelSheet = excelSheet
        Me.ExcelRow = excellRow
        Me.ExcelColumn = excelCell
    End Sub

    Public Sub New(ByVal innerExceptions As IEnumerable(Of ExcelIntegrationException))
        Me.New(String.Empty, innerExceptions)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerExceptions As IEnumerable(Of ExcelIntegrationException))
        MyBase.New(message)
        ' ToList copies the sequence, so later changes to the caller's collection do not reach
        ' this list. A Nothing argument makes ToList throw.
        Me.InnerExcellIntegrationException = innerExceptions.ToList()
    End Sub
End Class
