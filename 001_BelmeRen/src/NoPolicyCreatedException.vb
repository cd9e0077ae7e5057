''' <summary>
''' Exception carrying a dictionary from field names to values, exposed read-only as FieldValues,
''' with the default message.
''' </summary>
Public Class NoPolicyCreatedException
    Inherits Exception
#Region "Property"
    Private _fieldValue As Dictionary(Of String, String)

    Public ReadOnly Property FieldValues As Dictionary(Of String, String)
        Get
            Return _fieldValue
        End Get
    End Property
#End Region


    Public Sub New(fieldValue As Dictionary(Of String, String))
        _fieldValue = fieldValue
    End Sub
End Class
