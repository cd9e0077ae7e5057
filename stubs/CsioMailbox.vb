' Stands in for the CSIO message web service (MessageServices.aspx): an XML-over-HTTP mailbox on
' loopback. Accounts sign in, list, retrieve, delete and send messages with attachments; messages
' are kept in memory and delivered to the account named in ToEmailAddress.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq

Public Class CsioMailbox
    Implements IDisposable

    Private ReadOnly m_Listener As New HttpListener
    Private ReadOnly m_Accounts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_Sessions As New Dictionary(Of String, String)
    Private ReadOnly m_Messages As New List(Of XElement)

    ''' <summary>Url is the prefix to listen on, e.g. http://127.0.0.1:8731/v1/MessageServices.aspx/.</summary>
    Public Sub New(ByVal Url As String)
        m_Listener.Prefixes.Add(If(Url.EndsWith("/"), Url, Url & "/"))
        m_Listener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub AddAccount(ByVal Id As String, ByVal Password As String)
        SyncLock m_Accounts
            m_Accounts(Id) = Password
        End SyncLock
    End Sub

    Private Sub Serve()
        While m_Listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = m_Listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim Reply As XElement
            Try
                Using r As New StreamReader(ctx.Request.InputStream, Encoding.ASCII)
                    SyncLock m_Accounts
                        Reply = Answer(XElement.Parse(r.ReadToEnd()))
                    End SyncLock
                End Using
            Catch ex As Exception
                Reply = New XElement("Response", New XElement("Status", "FAIL: " & ex.Message))
            End Try
            Dim b = Encoding.UTF8.GetBytes(Reply.ToString())
            ctx.Response.KeepAlive = False
            ctx.Response.ContentType = "application/xml"
            ctx.Response.ContentLength64 = b.Length
            ctx.Response.OutputStream.Write(b, 0, b.Length)
            ctx.Response.Close()
        End While
    End Sub

    Private Function Answer(ByVal Req As XElement) As XElement
        Dim Cmd = CStr(Req.Element("CommandType"))
        If Cmd = "SignIn" Then
            Dim Id = CStr(Req.Element("CSIOnetID"))
            If Not m_Accounts.ContainsKey(Id) OrElse m_Accounts(Id) <> CStr(Req.Element("CSIOnetPassword")) Then Return Reply("Invalid credentials")
            Dim Session = Guid.NewGuid.ToString
            m_Sessions(Session) = Id
            Return Reply("SUCCESS", New XElement("SessionGUID", Session), New XElement("UserGUID", Guid.NewGuid.ToString))
        End If
        Dim User As String = Nothing
        If Not m_Sessions.TryGetValue(CStr(Req.Element("SessionGUID")), User) Then Return Reply("Invalid session")
        Select Case Cmd
            Case "SignOut"
                m_Sessions.Remove(CStr(Req.Element("SessionGUID")))
                Return Reply("SUCCESS")
            Case "List"
                Dim Du = CDate(CStr(Req.Element("FromDateTime"))), Au = CDate(CStr(Req.Element("ToDateTime")))
                Dim Found = m_Messages.Where(Function(m) String.Equals(CStr(m.Element("ToEmailAddress")), User, StringComparison.OrdinalIgnoreCase) _
                                                 AndAlso CDate(CStr(m.Element("DateTime"))) >= Du AndAlso CDate(CStr(m.Element("DateTime"))) <= Au).ToList
                Return Reply("SUCCESS", New XElement("MessagesAvailable", Found.Count),
                             Found.Select(Function(m) New XElement("Message", m.Element("MessageGUID"), m.Element("FromEmailAddress"), m.Element("DateTime"))))
            Case "Retrieve", "Delete"
                Dim m = Find(User, CStr(Req.Element("MessageGUID")))
                If m Is Nothing Then Return Reply("Message not found")
                If Cmd = "Delete" OrElse CStr(Req.Element("Delete")) = "1" Then m_Messages.Remove(m)
                If Cmd = "Delete" Then Return Reply("SUCCESS", m.Element("MessageGUID"))
                Return Reply("SUCCESS", m.Elements())
            Case "Send"
                Dim m As New XElement("Message", New XElement("MessageGUID", Guid.NewGuid.ToString), New XElement("FromEmailAddress", User),
                                      New XElement("DateTime", Now.ToString("yyyy-MM-ddTHH:mm:ss")),
                                      Req.Element("ToEmailAddress"), Req.Element("MessageType"), Req.Element("MessageSubject"), Req.Element("Attachments"))
                For Each a In m.Descendants("Attachment")
                    a.Value = a.Value.Trim
                Next
                m_Messages.Add(m)
                Return Reply("SUCCESS", m.Element("MessageGUID"))
        End Select
        Return Reply("Unknown command " & Cmd)
    End Function

    Private Function Find(ByVal User As String, ByVal Id As String) As XElement
        Return m_Messages.FirstOrDefault(Function(m) CStr(m.Element("MessageGUID")) = Id AndAlso String.Equals(CStr(m.Element("ToEmailAddress")), User, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function Reply(ByVal Status As String, ByVal ParamArray Content() As Object) As XElement
        Return New XElement("Response", New XElement("Status", Status), Content)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Close()
    End Sub
End Class
