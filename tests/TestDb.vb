Imports MySql.Data.MySqlClient

''' <summary>
''' The MariaDB that .ci/run starts on 127.0.0.1:3308, with the user the tests connect as.
''' Each test takes a fresh database of its own through Create.
''' </summary>
Public Module TestDb
    Public Const Host As String = "localhost;port=3308"
    Public Const User As String = "evroren"
    Public Const Password As String = "evroren"

    ''' <summary>A new empty database, with the settings pointing at it.</summary>
    Public Function Create(ByVal Name As String) As String
        Using cn As New MySqlConnection("Server=" & Host & ";Uid=" & User & ";Pwd=" & Password & ";SSL Mode=none")
            cn.Open()
            Call New MySqlCommand("DROP DATABASE IF EXISTS `" & Name & "`; CREATE DATABASE `" & Name & "`", cn).ExecuteNonQuery()
        End Using
        mEvroren.g_Settings.Clear()
        mEvroren.g_Settings("CurrentIP") = Host
        mEvroren.g_Settings("CurrentDBName") = Name
        mEvroren.g_Settings("CurrentDBUserName") = User
        mEvroren.g_Settings("CurrentDBUserPass") = Password
        Return Name
    End Function

    Public Function Connect(ByVal Name As String) As cConnectDatabase
        Return New cConnectDatabase(Host, User, Password, Name, False, 3308)
    End Function
End Module

''' <summary>
''' The databases the tests use. Create makes one the README's way: the 1.09 schema that ships with
''' 001_BelmeRen, brought to 1.19 by the library's example (ChangementBDAll, UpdateSMS), made once
''' per run and copied. Create109 loads the 1.09 schema alone (the upgrade's own tests).
''' </summary>
Public Module SchemaDb
    Public ReadOnly SchemaFile As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "001_BelmeRen", "src", "Schema_1_09.sql"))
    Private ReadOnly Example As String = Path.GetFullPath(Path.Combine(SchemaFile, "..", "..", "example", "bin", "Debug", "net48", "Example.exe"))
    Private Upgraded As String

    Public Function Create(ByVal Name As String) As cConnectDatabase
        If Upgraded Is Nothing Then
            Create109("t_readme")
            Dim Ini = Path.Combine(Path.GetTempPath(), "t_readme.ini")
            File.WriteAllText(Ini, "CurrentIP=" & TestDb.Host & vbLf & "CurrentDBName=t_readme" & vbLf & "CurrentDBUserName=" & TestDb.User & vbLf & "CurrentDBUserPass=" & TestDb.Password & vbLf)
            Run("mono", """" & Example & """ """ & Ini & """", Nothing)
            Upgraded = Run("mysqldump", "-h127.0.0.1 -P3308 -u" & TestDb.User & " -p" & TestDb.Password & " --routines --triggers t_readme", Nothing)
        End If
        TestDb.Create(Name)
        Run("mysql", "-h127.0.0.1 -P3308 -u" & TestDb.User & " -p" & TestDb.Password & " " & Name, Upgraded)
        Return TestDb.Connect(Name)
    End Function

    Public Function Create109(ByVal Name As String) As cConnectDatabase
        TestDb.Create(Name)
        Run("mysql", "-h127.0.0.1 -P3308 -u" & TestDb.User & " -p" & TestDb.Password & " " & Name, File.ReadAllText(SchemaFile))
        Return TestDb.Connect(Name)
    End Function

    ''' <summary>Runs a command with the given input; returns what it printed, throws when it fails.</summary>
    Private Function Run(ByVal Command As String, ByVal Args As String, ByVal Input As String) As String
        Dim Info As New ProcessStartInfo(Command, Args) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(Info)
            Dim Errors = p.StandardError.ReadToEndAsync()
            Dim Output = p.StandardOutput.ReadToEndAsync()
            If Input IsNot Nothing Then p.StandardInput.Write(Input)
            p.StandardInput.Close()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException(Errors.Result)
            Return Output.Result
        End Using
    End Function
End Module

''' <summary>
''' A real SMTP server on loopback, Debian's python3-aiosmtpd, keeping what it receives in a maildir.
''' </summary>
Public Class SmtpServer
    Implements IDisposable
    Public ReadOnly Port As Integer = BelmeRen.Port.GetAvailablePort()
    Private ReadOnly Maildir As String = Path.Combine(Path.GetTempPath(), "t_smtp_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Server As Process

    Public Sub New()
        Server = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & Port & " -c aiosmtpd.handlers.Mailbox " & Maildir) With {.UseShellExecute = False})
        Dim Up = Stopwatch.StartNew
        Do
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Return
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Loop While Up.Elapsed.TotalSeconds < 20
    End Sub

    ''' <summary>The messages received, as their raw text.</summary>
    Public Function Messages() As String()
        Dim Folder = Path.Combine(Maildir, "new")
        Return If(Directory.Exists(Folder), Directory.GetFiles(Folder).Select(Function(f) File.ReadAllText(f)).ToArray, New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Server.HasExited Then Server.Kill()
    End Sub
End Class
