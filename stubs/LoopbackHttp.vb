' The tiny HTTP helper the loopback stand-ins share (the SMS gateway, the e-slip service, the
' telephony services): an HttpListener on 127.0.0.1 that hands each request's path and fields
' (query string plus form body) to the stand-in and writes back what it answers.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text

Public MustInherit Class LoopbackHttp
    Implements IDisposable

    Private ReadOnly m_Listener As New HttpListener
    ''' <summary>Base address, e.g. http://127.0.0.1:40123 (no trailing slash).</summary>
    Public ReadOnly Url As String

    ''' <summary>Port 0 takes a free port.</summary>
    Protected Sub New(ByVal Port As Integer)
        If Port = 0 Then Port = FreePort()
        Url = "http://127.0.0.1:" & Port
        m_Listener.Prefixes.Add(Url & "/")
        m_Listener.Start()
        m_Listener.BeginGetContext(AddressOf OnRequest, Nothing)
    End Sub

    ''' <summary>The reply body for one request; set Context.Response.StatusCode for an error.</summary>
    Protected MustOverride Function Answer(ByVal Path As String, ByVal Fields As NameValueCollection, ByVal Body As Byte(), ByVal Context As HttpListenerContext) As Byte()

    Private Sub OnRequest(ByVal Result As IAsyncResult)
        Dim Context As HttpListenerContext
        Try
            Context = m_Listener.EndGetContext(Result)
            m_Listener.BeginGetContext(AddressOf OnRequest, Nothing)
        Catch ex As Exception
            Return ' listener closed
        End Try
        Dim Body As Byte()
        Using ms As New MemoryStream
            Context.Request.InputStream.CopyTo(ms)
            Body = ms.ToArray
        End Using
        Dim Fields = Web.HttpUtility.ParseQueryString(Context.Request.Url.Query)
        If (Context.Request.ContentType & "").StartsWith("application/x-www-form-urlencoded") Then Fields.Add(Web.HttpUtility.ParseQueryString(Encoding.UTF8.GetString(Body)))
        Dim Reply As Byte()
        Try
            Reply = Answer(Context.Request.Url.AbsolutePath, Fields, Body, Context)
        Catch ex As Exception
            Context.Response.StatusCode = 500
            Reply = Encoding.UTF8.GetBytes(ex.Message)
        End Try
        Context.Response.OutputStream.Write(Reply, 0, Reply.Length)
        Context.Response.Close()
    End Sub

    ''' <summary>
    ''' True when the request carries HTTP basic credentials equal to User/Password; otherwise
    ''' answers 401 with the challenge a WebClient needs before it sends its credentials.
    ''' </summary>
    Protected Shared Function BasicAuth(ByVal Context As HttpListenerContext, ByVal User As String, ByVal Password As String) As Boolean
        Dim Header As String = Context.Request.Headers("Authorization")
        If Header IsNot Nothing AndAlso Header.StartsWith("Basic ") AndAlso
            Encoding.UTF8.GetString(Convert.FromBase64String(Header.Substring(6))) = User & ":" & Password Then Return True
        Context.Response.StatusCode = 401
        Context.Response.AddHeader("WWW-Authenticate", "Basic realm=""standin""")
        Return False
    End Function

    ''' <summary>A loopback port nothing listens on.</summary>
    Public Shared Function FreePort() As Integer
        Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        FreePort = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
    End Function

    Protected Shared Function Text(ByVal Value As String) As Byte()
        Return Encoding.UTF8.GetBytes(Value)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Close()
    End Sub
End Class
