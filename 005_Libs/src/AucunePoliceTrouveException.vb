''' <summary>
''' Raises an invalid-parameter error under its own type. Every constructor passes its arguments
''' unchanged to InvalidParameterException, so ParameterName, message and inner exception behave as
''' they do there.
''' </summary>
Public Class AucunePoliceTrouveException
    Inherits InvalidParameterException

    Public Sub New(ByVal parameterName As String)
        MyBase.New(parameterName)
    End Sub

    Public Sub New(ByVal message As String, ByVal parameterName As String)
        MyBase.New(message, parameterName)
    End Sub

    Public Sub New(ByVal message As String, ByRef innerException As Exception, ByVal parameterName As String)
        MyBase.New(message, innerException, parameterName)
    End Sub
End Class
