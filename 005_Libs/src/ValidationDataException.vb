''' <summary>
''' Signals, under its own type, an Excel error located by sheet, row and column. Both constructors
''' forward to ExcelIntegrationException, and the first passes an empty message.
''' </summary>
Friend Class ValidationDataException
    Inherits ExcelIntegrationException

    Public Sub New(ByVal excelSheet As String, ByVal excelRow As Integer, ByVal excelCell As Integer)
        Me.New(String.Empty, excelSheet, excelRow, excelCell)
    End Sub

    Public Sub New(ByVal message As String, ByVal excelSheet As String, ByVal excellRow As Integer, ByVal excelCell As Integer)
        MyBase.New(message, excelSheet, excellRow, excelCell)
    End Sub
End Class
