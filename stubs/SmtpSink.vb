' Stands in for the office mail server: an SMTP server on loopback that accepts every message
' and keeps it (envelope sender, recipients and the raw DATA text) in Messages.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class SmtpSink
    Implements IDisposable

    Public Class Message
        Public Property [From] As String
        Public Property [To] As New List(Of String)
        Public Property Data As String
    End Class

    Private ReadOnly m_Listener As TcpListener
    Public ReadOnly Messages As New List(Of Message)

    Public Sub New(ByVal Port As Integer)
        m_Listener = New TcpListener(IPAddress.Loopback, Port)
        m_Listener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Serve()
        Do
            Dim Client As TcpClient
            Try
                Client = m_Listener.AcceptTcpClient()
            Catch ex As Exception
                Return
            End Try
            Using Flux As NetworkStream = Client.GetStream(), r As New StreamReader(Flux), w As New StreamWriter(Flux) With {.AutoFlush = True, .NewLine = vbCrLf}
                Dim Courant As New Message
                w.WriteLine("220 localhost SMTP")
                Do
                    Dim Ligne = r.ReadLine()
                    If Ligne Is Nothing Then Exit Do
                    Dim Cmd = Ligne.ToUpperInvariant
                    If Cmd.StartsWith("MAIL FROM:") Then
                        Courant.From = Ligne.Substring(10).Trim(" "c, "<"c, ">"c)
                    ElseIf Cmd.StartsWith("RCPT TO:") Then
                        Courant.To.Add(Ligne.Substring(8).Trim(" "c, "<"c, ">"c))
                    ElseIf Cmd = "DATA" Then
                        w.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                        Dim Texte As New Text.StringBuilder
                        Do
                            Ligne = r.ReadLine()
                            If Ligne Is Nothing OrElse Ligne = "." Then Exit Do
                            Texte.AppendLine(If(Ligne.StartsWith(".."), Ligne.Substring(1), Ligne))
                        Loop
                        Courant.Data = Texte.ToString
                        SyncLock Messages
                            Messages.Add(Courant)
                        End SyncLock
                        Courant = New Message
                    ElseIf Cmd = "QUIT" Then
                        w.WriteLine("221 Bye")
                        Exit Do
                    End If
                    If Cmd.StartsWith("EHLO") Then
                        w.WriteLine("250 localhost")
                    ElseIf Cmd <> "DATA" Then
                        w.WriteLine("250 OK")
                    Else
                        w.WriteLine("250 Queued")
                    End If
                Loop
            End Using
            Client.Close()
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Stop()
    End Sub
End Class
