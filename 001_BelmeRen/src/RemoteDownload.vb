Imports SevenZip
Imports System.Net
Imports System.Net.Sockets
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Renci.SshNet

Public Module RemoteDownload
    ''' <summary>
    ''' Refreshes the local databases from a remote store. It empties the Entrepot folder, refuses
    ''' to go on unless the settings point at a local server, and copies two remote paths over SCP
    ''' on port 3322. It then expands the .gz archives, runs each .tar file as SQL, marks every
    ''' employer as ConsultationOnly and empties the folder again. When txtlog is Nothing, nothing
    ''' is logged.
    ''' </summary>
    Public Sub RemoteDownload2(ByVal uName As String, ByVal pass As String, ByVal BDName As String, Optional ByRef txtlog As TextBox = Nothing)
        Dim m_connstring As String

        Dim l_DirectoryStr As String = Application.StartupPath & "\Entrepot"
        If Not Directory.Exists(l_DirectoryStr) Then Directory.CreateDirectory(l_DirectoryStr)
        Dim dir As DirectoryInfo
        dir = New DirectoryInfo(l_DirectoryStr)

        ' Emptying the folder first means the .gz and .tar loops below only see files from this
        ' run. The folder is emptied even when one of the checks below then stops the run.
        For Each fichier As FileInfo In dir.GetFiles("*.*")
            AddLog("Del " & fichier.Name, txtlog)
            System.IO.File.Delete(fichier.FullName)
        Next

        If g_Settings("CurrentIP").ToUpper().Contains("PORT") = True Or g_Settings("CurrentIP").ToUpper().Contains("127.0.0.1") = False Then
            MsgBox("Impossible de faire la mise à jour, configuration non local")
            Exit Sub
        End If
        If g_Settings("CurrentDBUserName").ToUpper() = "EVROREN" Then
            MsgBox("Impossible de faire la mise à jour, nom d'utilisateur bd erroné")
            Exit Sub
        End If

        Dim scp As Renci.SshNet.ScpClient

        AddLog("connect ", txtlog)

        ' The setting RemoteDownloadHost, when present, names another server holding the same files.
        Dim l_Host As String = If(g_Settings.ContainsKey("RemoteDownloadHost"), g_Settings("RemoteDownloadHost"), "updates.example")
        Dim entries As IPAddress() = Dns.GetHostAddresses(l_Host)
        Dim ipaddress As IPAddress = Nothing
        ' The loop keeps overwriting, so the last IPv4 address in the DNS answer is used and IPv6
        ' addresses are skipped.
        If entries.Count > 0 Then
            For Each item As IPAddress In entries
                If (item.AddressFamily = AddressFamily.InterNetwork) Then
                    ipaddress = item
                End If
            Next
        End If

        scp = New ScpClient(ipaddress.ToString(), 3322, uName, pass)
        ' As OpenSSH does for a new host: the server's key is checked against known_hosts beside the
        ' settings; a server not listed yet is added, a listed one answering with another key is refused.
        AddHandler scp.HostKeyReceived, Sub(sender, e)
                                            Dim l_KnownHosts As String = Path.Combine(Path.GetDirectoryName(g_SettingsFilePath), "known_hosts")
                                            Dim l_Entry As String = "[" & l_Host & "]:3322 " & e.HostKeyName & " "
                                            Dim l_Line As String = l_Entry & Convert.ToBase64String(e.HostKey)
                                            ' Entries are matched on the host name (not the
                                            ' resolved IP), the port and the key type. A key of
                                            ' another type for the same host therefore counts as a
                                            ' new host.
                                            Dim l_Known As String = If(System.IO.File.Exists(l_KnownHosts), System.IO.File.ReadAllLines(l_KnownHosts).FirstOrDefault(Function(l) l.StartsWith(l_Entry)), Nothing)
                                            If l_Known Is Nothing Then
                                                ' For an unknown host, the line is appended and
                                                ' CanTrust keeps the library's default, so the first
                                                ' connection goes ahead.
                                                System.IO.File.AppendAllText(l_KnownHosts, l_Line & vbLf)
                                            Else
                                                ' The whole line must match, key included. A changed
                                                ' key sets CanTrust to False, and Connect then
                                                ' fails.
                                                e.CanTrust = (l_Known = l_Line)
                                            End If
                                        End Sub
        scp.Connect()
        AddLog("connect ok", txtlog)

        scp.Download("/mnt/entrepot/EvrorenPublic", New DirectoryInfo(l_DirectoryStr))
        AddLog("download EvrorenPublic ", txtlog)

        scp.Download("/mnt/entrepot/" & BDName, New DirectoryInfo(l_DirectoryStr))
        AddLog("download BD ", txtlog)

        scp.Disconnect()
        scp.Dispose()
        scp = Nothing

        ' The .gz archives must be expanded before the next loop, because the .tar files it
        ' processes come out of them into the same folder.
        For Each fichier As FileInfo In dir.GetFiles("*.gz")
            AddLog("7z " & fichier.Name, txtlog)
            Using x = New SevenZipExtractor(fichier.FullName)
                x.ExtractArchive(l_DirectoryStr)
            End Using
            System.IO.File.Delete(fichier.FullName)
        Next

        For Each fichier As FileInfo In dir.GetFiles("*.tar")
            AddLog("bd " & fichier.Name, txtlog)
            ' A name containing "EvrorenPublic" is sent to that database. Every other file goes to
            ' CurrentDBName, whatever BDName was downloaded.
            If fichier.Name.Contains("EvrorenPublic") Then
                m_connstring = "Database=" & "EvrorenPublic" & ";server=" & g_Settings("CurrentIP") & ";User Id=" & g_Settings("CurrentDBUserName") & ";Password=" & g_Settings("CurrentDBUserPass") & ";default command timeout=10000;Charset=utf8;"
            Else
                m_connstring = "Database=" & g_Settings("CurrentDBName") & ";server=" & g_Settings("CurrentIP") & ";User Id=" & g_Settings("CurrentDBUserName") & ";Password=" & g_Settings("CurrentDBUserPass") & ";default command timeout=10000;Charset=utf8;"
            End If
            m_connstring &= "SSL Mode=none;"
            ' A file whose name lacks "tables" is run as a single script. If it fails, the error
            ' is logged and the next file is still processed.
            If Not fichier.Name.Contains("tables") Then

                Try
                    Dim _script As MySqlScript
                    _script = New MySqlScript(New MySqlConnection(m_connstring), System.IO.File.ReadAllText(fichier.FullName))
                    _script.Delimiter = ";"
                    _script.Execute()
                Catch ex As Exception
                    AddLog("bd erreur:  " + ex.Message, txtlog)
                End Try
            Else
                ' A "tables" file is split into chunks at lines that are exactly "--", and each
                ' chunk runs on its own. A chunk's statements only run when a "--" line follows
                ' them.
                Dim strmFile As StreamReader
                strmFile = System.IO.File.OpenText(fichier.FullName)
                Dim l_query = String.Empty

                Dim lstrFileLine As String
                Dim b_OK = True
                Dim _script As MySqlScript
                _script = New MySqlScript(New MySqlConnection(m_connstring))
                While b_OK
                    lstrFileLine = strmFile.ReadLine()
                    If lstrFileLine = "--" Then
                        Try
                            ' Appending "DELIMITER ;" puts the delimiter back to ";" if the chunk
                            ' changed it. A failing chunk is logged with its text and then
                            ' dropped, so later chunks still run.
                            _script.Query = l_query & vbCrLf & "DELIMITER ;" & vbCrLf & "SELECT NOW();"
                            _script.Delimiter = ";"
                            _script.Execute()
                            l_query = String.Empty
                        Catch ex As Exception
                            AddLog("bd erreur:  " + ex.Message & vbCrLf & l_query, txtlog)
                            l_query = String.Empty
                        End Try
                    Else
                        l_query &= lstrFileLine & vbCrLf
                    End If
                    b_OK = Not strmFile.EndOfStream
                End While

                strmFile.Close()
            End If
            ' The file is deleted whether its SQL succeeded or not, because the errors were
            ' already caught and logged.
            System.IO.File.Delete(fichier.FullName)
        Next
        Dim _script2 As MySqlScript
        ' The employers are in the restored database, whichever dump came last.
        m_connstring = "Database=" & g_Settings("CurrentDBName") & ";server=" & g_Settings("CurrentIP") & ";User Id=" & g_Settings("CurrentDBUserName") & ";Password=" & g_Settings("CurrentDBUserPass") & ";default command timeout=10000;Charset=utf8;SSL Mode=none;"
        _script2 = New MySqlScript(New MySqlConnection(m_connstring))
        ' This update has no Try. If it fails, the exception reaches the caller and the final
        ' cleanup and the "fin" log line are skipped.
        _script2.Query = "UPDATE `Employers` SET `ConsultationOnly`=1;"
        _script2.Delimiter = ";"
        _script2.Execute()

        For Each fichier As FileInfo In dir.GetFiles("*.*")
            AddLog("Del " & fichier.Name, txtlog)
            System.IO.File.Delete(fichier.FullName)
        Next
        AddLog("fin", txtlog)
    End Sub
    ''' <summary>
    ''' Refresh repaints the box after each line, so progress shows during the long synchronous run.
    ''' With Nothing, the call does nothing.
    ''' </summary>
    Private Sub AddLog(texte As String, ByRef txtlog As TextBox)
        If txtlog IsNot Nothing Then
            txtlog.Text &= (texte & vbCrLf)
            txtlog.Refresh()
        End If
    End Sub
End Module
