''' <summary>
''' Exception that records the name of the offending parameter alongside the usual message and inner
''' exception. The one-argument constructor keeps the base default message.
''' </summary>
Public Class InvalidParameterException
    Inherits Exception

    Public Property ParameterName As String

    Public Sub New(ByVal parameterName As String)
        Me.ParameterName = parameterName
    End Sub

    Public Sub New(ByVal message As String, ByVal parameterName As String)
        MyBase.New(message)
        Me.ParameterName = parameterName
    End Sub

    Public Sub New(ByVal message As String, ByRef innerException As System.Exception, ByVal parameterName As String)
        MyBase.New(message, innerException)
        Me.ParameterName = parameterName
    End Sub

End Class
