Imports System.Net.Mail

''' <summary>
''' Plain data holder; nothing here validates either field.
''' </summary>
Public Class Email

    Public Type As String
    Public ak As String

End Class
