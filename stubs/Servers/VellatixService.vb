Imports System.ServiceModel
Imports Libs.ServiceFinancierVellatix

' Stands in for the Vellatix financing service (the IFinancement contract over basic HTTP,
' setting VellatixService): a WCF ServiceHost on loopback holding the financing company's
' transactions; GetEncaissements returns those whose operation date falls in the range, and an
' unknown login gets a fault.
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
Public Class VellatixService
    Implements IFinancement, IDisposable

    ''' <summary>UserName -> Password of the brokers the service knows.</summary>
    Public ReadOnly Accounts As New Dictionary(Of String, String)
    Public ReadOnly Transactions As New List(Of Transaction)
    Public ReadOnly Url As String
    Private ReadOnly m_Host As ServiceHost

    Public Sub New(Optional ByVal Port As Integer = 0)
        Url = "http://127.0.0.1:" & If(Port = 0, LoopbackHttp.FreePort, Port) & "/Financement.svc"
        m_Host = New ServiceHost(Me)
        m_Host.AddServiceEndpoint(GetType(IFinancement), New BasicHttpBinding, Url)
        m_Host.Open()
    End Sub

    Public Function GetEncaissements(ByVal authentificationInformation As AuthentificationInformation, ByVal from As Date, ByVal [to] As Date) As List(Of Transaction) Implements IFinancement.GetEncaissements
        If authentificationInformation Is Nothing OrElse Not Accounts.ContainsKey(authentificationInformation.UserName & "") OrElse Accounts(authentificationInformation.UserName) <> authentificationInformation.Password Then
            Throw New FaultException("Login refused")
        End If
        SyncLock Transactions
            Return Transactions.Where(Function(t) t.DateOperation >= from AndAlso t.DateOperation <= [to]).ToList
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Host.Close()
    End Sub
End Class
