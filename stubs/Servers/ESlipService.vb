' Stands in for the e-slip service (https://web.myproofofinsurance.ca/api/integration/login and
' /eslip, setting eDeliveryUrl): a LoginRequest with a known user gets a bearer token; an eSlipRq
' sent with a valid token and a policy number is filed and answered Success, otherwise Error.
Public Class ESlipService
    Inherits LoopbackHttp

    ''' <summary>UserId -> Password of the brokers the service knows.</summary>
    Public ReadOnly Accounts As New Dictionary(Of String, String)
    ''' <summary>The slips filed, by policy number.</summary>
    Public ReadOnly Slips As New Dictionary(Of String, XDocument)
    Private ReadOnly m_Tokens As New List(Of String)

    Public Sub New(Optional ByVal Port As Integer = 0)
        MyBase.New(Port)
    End Sub

    Protected Overrides Function Answer(ByVal Path As String, ByVal Fields As NameValueCollection, ByVal Body As Byte(), ByVal Context As HttpListenerContext) As Byte()
        Dim Request = XDocument.Parse(Encoding.UTF8.GetString(Body))
        If Path.EndsWith("/login") Then
            Dim User = Request.Root.Element("UserId")?.Value.Trim
            If User Is Nothing OrElse Not Accounts.ContainsKey(User) OrElse Accounts(User) <> Request.Root.Element("Password")?.Value.Trim Then
                Return Text(New XElement("LoginResponse", New XElement("Status", "FAIL")).ToString)
            End If
            Dim Token = Guid.NewGuid.ToString("N")
            SyncLock m_Tokens
                m_Tokens.Add(Token)
            End SyncLock
            Return Text(New XElement("LoginResponse", New XElement("Status", "SUCCESS"), New XElement("Token", Token)).ToString)
        End If
        Dim Status As String = "Success"
        Dim Policy = Request.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = "PolicyNumber")?.Value.Trim
        If Not m_Tokens.Contains((Context.Request.Headers("Authorization") & "").Replace("Bearer ", "")) Then
            Status = "Error: invalid token"
        ElseIf String.IsNullOrEmpty(Policy) Then
            Status = "Error: PolicyNumber missing"
        Else
            SyncLock Slips
                Slips(Policy) = Request
            End SyncLock
        End If
        Dim RqUID = Request.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = "RqUID")?.Value
        Return Text(New XElement("eSlipRs", New XElement("RqUID", RqUID), New XElement("MsgStatus", New XElement("MsgStatusCd", Status))).ToString)
    End Function
End Class
