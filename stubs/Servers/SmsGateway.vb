' Stands in for the SMS gateway (http://sms-gateway.example/caution/sms/test.php, setting
' SmsGatewayUrl): checks the account's sid and token and the destination number, then queues the
' message and prints it; a refused post answers an HTTP error.
Public Class SmsGateway
    Inherits LoopbackHttp

    ''' <summary>sid -> token of the accounts the gateway knows.</summary>
    Public ReadOnly Accounts As New Dictionary(Of String, String)
    ''' <summary>The queued messages: sid, numFrom, numTo, body.</summary>
    Public ReadOnly Queue As New List(Of NameValueCollection)

    Public Sub New(Optional ByVal Port As Integer = 0)
        MyBase.New(Port)
    End Sub

    Protected Overrides Function Answer(ByVal Path As String, ByVal Fields As NameValueCollection, ByVal Body As Byte(), ByVal Context As HttpListenerContext) As Byte()
        If Not Accounts.ContainsKey(Fields("sid") & "") OrElse Accounts(Fields("sid")) <> Fields("token") Then
            Context.Response.StatusCode = 401
            Return Text("unknown account")
        End If
        If Not System.Text.RegularExpressions.Regex.IsMatch(Fields("numTo") & "", "^\+?[0-9]{10,15}$") OrElse (Fields("body") & "") = "" Then
            Context.Response.StatusCode = 400
            Return Text("invalid number or empty message")
        End If
        SyncLock Queue
            Queue.Add(Fields)
            Console.WriteLine("SMS " & Fields("numFrom") & " -> " & Fields("numTo") & ": " & Fields("body"))
            Return Text("queued " & Queue.Count)
        End SyncLock
    End Function
End Class
