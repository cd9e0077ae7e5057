''' <summary>A dump on the loopback SSH server (tests/entrepot-start.sh) restored into a database.</summary>
Public Class RemoteDownloadTests

    <Fact>
    Public Sub DumpOnSshServerRestored()
        ' The database and a database user limited to it on the loopback address are created
        ' first, and the settings below hand these credentials to RemoteDownload2.
        TestDb.Create("t_doc_restore")
        Dim Admin = TestDb.Connect("t_doc_restore")
        Admin.ExecuteNonQueryDistant("CREATE USER IF NOT EXISTS 'doc_restore'@'127.0.0.1' IDENTIFIED BY 'doc'; GRANT ALL ON t_doc_restore.* TO 'doc_restore'@'127.0.0.1'")
        Dim Dump = Path.GetTempFileName()
        ' Both dump rows insert ConsultationOnly 0, yet the last assertion expects True for both,
        ' so the download-and-restore path is what sets that flag.
        File.WriteAllText(Dump, "CREATE TABLE `Employers` (`PKEmployer` INT PRIMARY KEY, `Nom` VARCHAR(50), `ConsultationOnly` TINYINT(1) DEFAULT 0);" & vbLf &
                                "INSERT INTO `Employers` VALUES (1,'Tremblay',0),(2,'Côté',0);" & vbLf)
        ' The script sits three folders above the test binaries and takes the database name and
        ' dump path. ReadToEnd waits for it to close its output, and the trimmed text is taken as
        ' the space-separated process ids killed in Finally.
        Dim Start As New ProcessStartInfo("bash", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "entrepot-start.sh") & " t_doc_restore " & Dump) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim Pids As String
        Using p = Process.Start(Start)
            Pids = p.StandardOutput.ReadToEnd.Trim
            p.WaitForExit()
        End Using
        Dim SavedSettings = mEvroren.g_SettingsFilePath
        ' The settings path moves into a fresh GUID folder and known_hosts is kept beside it, so
        ' the host keys written here never touch the real settings folder; the old path is
        ' restored in Finally.
        mEvroren.g_SettingsFilePath = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString, "Settings.ini")
        Dim KnownHosts = Path.Combine(Path.GetDirectoryName(mEvroren.g_SettingsFilePath), "known_hosts")
        Directory.CreateDirectory(Path.GetDirectoryName(KnownHosts))
        Try
            mEvroren.g_Settings("CurrentIP") = "127.0.0.1"
            mEvroren.g_Settings("CurrentDBUserName") = "doc_restore"
            mEvroren.g_Settings("CurrentDBUserPass") = "doc"
            mEvroren.g_Settings("RemoteDownloadHost") = "127.0.0.1"
            ' A server answering with another key than the one known for it is refused.
            File.WriteAllText(KnownHosts, "[127.0.0.1]:3322 ssh-ed25519 AAAAC3NzaC1lZDI1NTE5AAAAIH8a7awJ/Gsu0XeBGU5M1kYFiwCg7l1/JIkuwMbaYHde" & vbLf)
            Assert.Throws(Of Renci.SshNet.Common.SshConnectionException)(Sub() RemoteDownload.RemoteDownload2("docentrepot", "Entrepot1", "t_doc_restore"))
            ' A server not known yet is trusted and its key kept.
            File.Delete(KnownHosts)
            RemoteDownload.RemoteDownload2("docentrepot", "Entrepot1", "t_doc_restore")
            Dim HostKey = File.ReadAllText("/tmp/entrepot/host.pub").Split(" "c)
            ' The file must hold exactly one line: the bracketed host with port 3322, then the
            ' first two space-separated fields of host.pub, its key type and key.
            Assert.Equal({"[127.0.0.1]:3322 " & HostKey(0) & " " & HostKey(1)}, File.ReadAllLines(KnownHosts))
        Finally
            mEvroren.g_SettingsFilePath = SavedSettings
            For Each Pid In Pids.Split(" "c)
                Process.GetProcessById(CInt(Pid)).Kill()
            Next
        End Try
        ' The restored rows are read after the server processes are killed, through the admin
        ' connection opened at the start.
        Dim Rows = Admin.GetDataTable("SELECT Nom, ConsultationOnly FROM Employers ORDER BY PKEmployer")
        Assert.Equal({"Tremblay|True", "Côté|True"}, Rows.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString))
    End Sub
End Class
