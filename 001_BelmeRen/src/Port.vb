''' <summary>
''' A free local TCP port, for the SSH tunnel's local end.
''' </summary>
Public Class Port
    Public Shared Function GetAvailablePort() As Integer
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Listener.Start()
        Dim Free As Integer = CType(Listener.LocalEndpoint, Net.IPEndPoint).Port
        Listener.Stop()
        Return Free
    End Function
End Class
