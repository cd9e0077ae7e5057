' Stands in for the SimplePIN payment service (API v2, XML over HTTP): keeps customers and invoices
' in memory and answers customer/list, customer/add, customer/update, invoice/add and
' invoice/payment_form on a loopback port, checking the Authorization and Token headers.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Linq
Imports System.Xml.Linq

Public Class SimplePinService
    Implements IDisposable

    Private ReadOnly m_Listener As New HttpListener
    Private ReadOnly m_Authorization As String
    Private ReadOnly m_Token As String
    Private ReadOnly m_Customers As New Dictionary(Of String, XElement)
    Private ReadOnly m_Invoices As New Dictionary(Of String, XElement)

    ''' <summary>The base address to put first in Financiers.ConfigSimplePIN ("url;authorization;token").</summary>
    Public ReadOnly Property Url As String

    Public Sub New(port As Integer, authorization As String, token As String)
        Url = "http://127.0.0.1:" & port & "/api/v2/"
        m_Authorization = authorization
        m_Token = token
        m_Listener.Prefixes.Add(Url)
        m_Listener.Start()
        Dim Worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        Worker.Start()
    End Sub

    Private Sub Serve()
        While m_Listener.IsListening
            Dim Context As HttpListenerContext
            Try
                Context = m_Listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim Status As Integer = 200
            Dim Answer As XElement
            Try
                Answer = Handle(Context.Request, Status)
            Catch ex As Exception
                Status = 400
                Answer = New XElement("error_model", New XElement("error", "ERROR: " & ex.Message))
            End Try
            Dim Bytes = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""UTF-8""?>" & Answer.ToString)
            Context.Response.StatusCode = Status
            Context.Response.ContentType = "application/xml"
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Context.Response.Close()
        End While
    End Sub

    Private Function Handle(Request As HttpListenerRequest, ByRef Status As Integer) As XElement
        If Request.Headers("Authorization") <> m_Authorization OrElse Request.Headers("Token") <> m_Token Then
            Status = 401
            Return New XElement("error_model", New XElement("error", "ERROR: unauthorized"))
        End If
        Dim Demande As XElement = Nothing
        If Request.HasEntityBody Then
            Using Reader As New StreamReader(Request.InputStream, Encoding.UTF8)
                Demande = XElement.Parse(Reader.ReadToEnd.Trim)
            End Using
        End If
        SyncLock m_Customers
            Select Case Request.Url.AbsolutePath.Substring(New Uri(Url).AbsolutePath.Length)
                Case "customer/list"
                    Dim Search = CStr(Demande.Element("search")).ToUpperInvariant
                    Return New XElement("customer_list_model", m_Customers.Values.Where(Function(c) CStr(c.Element("customer_id")).ToUpperInvariant.Contains(Search) OrElse CStr(c.Element("customer_name")).ToUpperInvariant.Contains(Search)))
                Case "customer/add"
                    Dim Id = CStr(Demande.Element("customer_id"))
                    If m_Customers.ContainsKey(Id) Then Return Failure(Status, 409, "customer " & Id & " already exists")
                    m_Customers(Id) = New XElement("customer_model", Demande.Elements)
                    Return m_Customers(Id)
                Case "customer/update"
                    Dim Id = Request.QueryString("customer_id")
                    If Not m_Customers.ContainsKey(Id) Then Return Failure(Status, 404, "customer " & Id & " not found")
                    m_Customers(Id) = New XElement("customer_model", Demande.Elements)
                    Return m_Customers(Id)
                Case "invoice/add"
                    Dim Id = CStr(Demande.Element("customer_id"))
                    If Not m_Customers.ContainsKey(Id) Then Return Failure(Status, 404, "customer " & Id & " not found")
                    Dim Uuid = Guid.NewGuid.ToString
                    Dim Total As Decimal = Demande.Descendants("line_item").Sum(Function(l) CDec(l.Element("quantity")) * CDec(l.Element("unit_price"))) +
                        Demande.Descendants("tax_model").Sum(Function(t) CDec(t.Element("amount")))
                    m_Invoices(Uuid) = New XElement("invoice_model", New XElement("uuid", Uuid), Demande.Element("customer_id"), Demande.Element("invoice_number"),
                        New XElement("total", Total.ToString(Globalization.CultureInfo.InvariantCulture)), Demande.Element("state"),
                        New XElement("url", Url & "customer/payment-form?invoiceId=" & Uuid))
                    Return m_Invoices(Uuid)
                Case "invoice/payment_form"
                    Dim Uuid = CStr(Demande.Element("uuid"))
                    If Not m_Invoices.ContainsKey(Uuid) Then Return Failure(Status, 404, "invoice " & Uuid & " not found")
                    Return New XElement("payment_form_model", New XElement("url", Url & "customer/payment-form?invoiceId=" & Uuid & "&locale=" & CStr(Demande.Element("locale"))))
                Case Else
                    Return Failure(Status, 404, "unknown request " & Request.Url.AbsolutePath)
            End Select
        End SyncLock
    End Function

    Private Shared Function Failure(ByRef Status As Integer, Code As Integer, Message As String) As XElement
        Status = Code
        Return New XElement("error_model", New XElement("error", "ERROR: " & Message))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Close()
    End Sub
End Class
