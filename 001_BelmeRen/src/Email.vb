Imports System.Net.Mail

''' <summary>
''' Plain data holder; nothing here validates either field.
''' </summary>
Public Class Email

    Public Type As String
    Public ak As String

    ''' <summary>The address, held in ak.</summary>
    Public ReadOnly Property Email As String
        Get
            Return ak
        End Get
    End Property

End Class
