Imports System.Reflection
Imports System.Windows.Forms
Imports UtilitaireSansPapier

''' <summary>
''' One database from the 1.09 schema brought to 1.19 by the upgrade, as start.sh prepares it, with a
''' client (fiche 10, policies 1 and 2), the user TEST's rights and a task type.
''' </summary>
Public Class SansPapierDb
    ''' <summary>
    ''' Shared with Use, which connects to it, and with the self-update test, which points
    ''' ClientUpdateDbName at it.
    ''' </summary>
    Public Const Name As String = "t_sp"
    ''' <summary>
    ''' A new folder per fixture instance; the local database, settings file, per-test files and the
    ''' user, temp, scan and export folders all live under it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "t_sp_" & Guid.NewGuid.ToString("N"))

    ''' <summary>
    ''' The global paths are pointed at Folder before SchemaDb.Create and Use. The seed rows then go
    ''' in: employee 2's rights on module 1, fiche 10 (client 1) in module 1 with policies 1 and 2,
    ''' and fiche 20 (client 2) in module 2. A preference row, task type 1 and its subtype 50
    ''' follow. xUnit builds this fixture once for the test class, so rows added by one test stay
    ''' visible to the others.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        mEvroren.g_FolderIntermediaireLocalApp = Folder & Path.DirectorySeparatorChar
        mEvroren.g_LocalDBFilePathname = Path.Combine(Folder, "Evroren.sdf")
        mEvroren.g_LocalConnectionString = "Data Source=" & mEvroren.g_LocalDBFilePathname & ";"
        mEvroren.g_SettingsFilePath = Path.Combine(Folder, "Settings.ini")
        SchemaDb.Create(Name)
        Use()
        mEvroren.g_Licence.LoadLicence(1)
        Dim cn = mEvroren.G_DBConnection
        ' Employee 2's only rights row is for module 1; the rights test relies on fiche 20 being
        ' in module 2.
        cn.ExecuteNonQueryDistant("INSERT INTO DroitUtilisateurs (FKCabinet, FKEmployer, FKModule, FKSuccursale, D_Client_Consultation) VALUES (1, 2, 1, 1, 1)")
        cn.ExecuteNonQueryDistant("INSERT INTO Clients (PKClient, FKFicheClient, Prenom, Nom) VALUES (1, 10, 'Marie', 'Roy')")
        cn.ExecuteNonQueryDistant("INSERT INTO FicheClient (PKFicheClient, FKClient, FKCabinet, FKModule, FKSucc) VALUES (10, 1, 1, 1, 1)")
        cn.ExecuteNonQueryDistant("INSERT INTO Polices (FKFicheClient, FKCabinet, FKModule, FKClasse, FKStatusPolice, PoliceNum, NoPolice) VALUES (10, 1, 1, 1, 1, 1, 'AU-1'), (10, 1, 1, 1, 1, 2, 'AU-2')")
        ' RefreshAndSearchModes toggles UtilitaireSansPapierSearch on this row and sets it back to
        ' 0 afterwards.
        cn.ExecuteNonQueryDistant("INSERT INTO EmployesPreference (FKEmploye, SuppressionImportationAutomatiqueScan, SearchShowCancelPolicies) VALUES (2, 1, 0)")
        cn.ExecuteNonQueryDistant("INSERT INTO TachesType (PkType, NomTypeFR, NomTypeEN) VALUES (1, 'Suivi', 'Follow-up')")
        cn.ExecuteNonQueryDistant("INSERT INTO Clients (PKClient, FKFicheClient, Prenom, Nom) VALUES (2, 20, 'Paul', 'Autre')")
        cn.ExecuteNonQueryDistant("INSERT INTO FicheClient (PKFicheClient, FKClient, FKCabinet, FKModule, FKSucc) VALUES (20, 2, 1, 2, 1)")
        ' Subtype 50 is the value tests select in cmbTaches to have a task created with the
        ' filing.
        cn.ExecuteNonQueryDistant("INSERT INTO TachesSousType (PkSousType, FkType, Actif, CodeType, NomSousTypeFR, NomSousTypeEN) VALUES (50, 1, 1, 'Doc', 'Document', 'Document')")
    End Sub

    ''' <summary>
    ''' Resets the four connection settings and replaces G_DBConnection with a fresh connection. It
    ''' is called by the fixture and again before each test, since tests change shared globals.
    ''' </summary>
    Public Sub Use()
        mEvroren.g_Settings("CurrentIP") = TestDb.Host
        mEvroren.g_Settings("CurrentDBName") = Name
        mEvroren.g_Settings("CurrentDBUserName") = TestDb.User
        mEvroren.g_Settings("CurrentDBUserPass") = TestDb.Password
        mEvroren.G_DBConnection = TestDb.Connect(Name)
    End Sub
End Class

''' <summary>003's start and what it files, behind the licence check as the start would run them.</summary>
Public Class SansPapierTests
    Implements IClassFixture(Of SansPapierDb)

    Private ReadOnly Db As SansPapierDb
    ''' <summary>
    ''' xUnit creates a new class instance per test, so Seen holds only the message box texts raised
    ''' during the current test, in the order they appeared.
    ''' </summary>
    Private ReadOnly Seen As New List(Of String)

    ''' <summary>
    ''' Global state is reset here before each test, because earlier tests may have changed it. This
    ''' covers the connection, the user folder that filed documents are moved into (under DocTrf),
    ''' the temp folder that opened copies go to, and the licence.
    ''' </summary>
    Public Sub New(ByVal Db As SansPapierDb)
        Me.Db = Db
        Db.Use()
        mEvroren.g_Settings("NormalVelvovoIsLocal") = "False"
        mEvroren.g_FolderIntermediaireUser = Path.Combine(Db.Folder, "user") & Path.DirectorySeparatorChar
        mEvroren.g_FolderIntermediaireTemp = Path.Combine(Db.Folder, "temp") & Path.DirectorySeparatorChar
        mEvroren.g_Licence.LoadLicence(1)
    End Sub

    ''' <summary>The user the start logs in (Employers row TEST).</summary>
    Private Shared Function User(Optional ByVal CodeUtil As String = "TEST") As cEmployee
        Dim u As New cEmployee
        u.LoadEmploye(mEvroren.G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE CodeUtil = '" & CodeUtil & "'", False).Rows(0))
        Return u
    End Function

    ''' <summary>A file of its own in a fresh folder.</summary>
    Private Function NewFile(ByVal FileName As String) As String
        ' A GUID subfolder per call lets tests reuse a file name without colliding and keeps the
        ' name exactly as given, which the name parsing reads. The content, 'contenu de ' plus the
        ' name, is what later assertions compare.
        Dim Dir = Path.Combine(Db.Folder, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim p = Path.Combine(Dir, FileName)
        File.WriteAllText(p, "contenu de " & FileName)
        Return p
    End Function

    ''' <summary>
    ''' Answers the modal windows the form raises, as the user would: a message box is closed and its
    ''' text kept in Seen; an input box or a drop-down list takes the next answer and OK. The windows
    ''' answered are disposed at the end, while the display is still there.
    ''' </summary>
    Private Function Answer(ParamArray Answers() As String) As IDisposable
        ' Answers are used in the order given. A Windows Forms Timer ticks on the UI thread only
        ' while messages are pumped: during ShowDialog, a message box's own loop or
        ' Application.DoEvents. That is when the form's dialogs appear.
        Dim Pending As New Queue(Of String)(Answers)
        Dim Answered As New List(Of Form)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   ' Message boxes are recognised by the type name of the form the
                                   ' Windows Forms implementation shows them in, and their text is
                                   ' read from its private msgbox_text field; no other window is
                                   ' recorded in Seen.
                                   If f.GetType.Name = "MessageBoxForm" Then
                                       Seen.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.Close()
                                   ElseIf f.Modal AndAlso Pending.Count > 0 Then
                                       Answered.Add(f)
                                       Dim cbo = f.Controls.Find("cboList", True)
                                       If cbo.Length > 0 Then
                                           ' CInt throws if the answer is not a number, so answers
                                           ' meant for list dialogs must be digits.
                                           CType(cbo(0), ComboBox).SelectedIndex = CInt(Pending.Dequeue)
                                           CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                       Else
                                           Dim txt = f.Controls.OfType(Of TextBox).FirstOrDefault
                                           If txt IsNot Nothing Then txt.Text = Pending.Dequeue
                                           f.DialogResult = DialogResult.OK
                                       End If
                                   ElseIf f.Modal AndAlso Not TypeOf f Is frmTransfertSansPapier Then
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        ' The answered dialogs are kept so that Dispose can dispose them after the test's steps.
        Return New Answering With {.Timer = t, .Answered = Answered}
    End Function

    Private Class Answering
        Implements IDisposable
        Public Timer As Timer
        Public Answered As List(Of Form)

        ''' <summary>
        ''' Using disposes its resources in reverse order. With "Using frm, t = Answer()" answering
        ''' stops before the form is disposed, while "Using t = Answer(), frm" disposes the form
        ''' first with the timer still running.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Timer.Dispose()
            Answered.ForEach(Sub(f) f.Dispose())
        End Sub
    End Class

    ''' <summary>
    ''' Find searches child controls at any depth. If none has that name, indexing the empty result
    ''' throws, and CType throws on a different control type.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal CtlName As String) As T
        Return CType(frm.Controls.Find(CtlName, True)(0), T)
    End Function

    ''' <summary>
    ''' Setting SelectedValue selects the fiche in the bound list; DoEvents then runs whatever the
    ''' selection queued before the test goes on.
    ''' </summary>
    Private Shared Sub PickClient(ByVal frm As Form, ByVal Fiche As Integer)
        Ctl(Of ComboBox)(frm, "cbFiche").SelectedValue = Fiche
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reads through G_DBConnection, so it sees the database that Use connected.
    ''' </summary>
    Private Shared Function Scalar(ByVal sSql As String) As Object
        Return mEvroren.G_DBConnection.GetDataScalar(sSql)
    End Function

    <Fact>
    Public Sub TwoDroppedFilesFiledToClientAndTwoPoliciesWithTask()
        ' Three files, with the third emptied to zero bytes so the form meets an empty document.
        Dim Files = {NewFile("lettre.pdf"), NewFile("photo.jpg"), NewFile("vide.pdf")}
        File.WriteAllText(Files(2), "")
        ' The row count is taken first because the shared database already holds rows from other
        ' tests.
        Dim Before = CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier"))
        Using frm As New frmTransfertSansPapier(User, Nothing, False), t = Answer()
            frm.Show()
            Application.DoEvents()
            Dim lstFile = Ctl(Of ListBox)(frm, "lstFile")
            ' OnDragDrop is protected, so reflection raises the drop directly with FileDrop data
            ' holding the three paths, as a real drag would.
            GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lstFile,
                {New DragEventArgs(New DataObject(DataFormats.FileDrop, Files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal(3, lstFile.Items.Count)
            PickClient(frm, 10)
            ' Checking every policy and choosing subtype 50 makes each filed file go to policies 1
            ' and 2 with a task.
            Ctl(Of BoundCheckedListBox)(frm, "bclbPolice").CheckAll()
            Ctl(Of ComboBox)(frm, "cmbTaches").SelectedValue = 50
            Ctl(Of Button)(frm, "btGo").PerformClick()
            ' The empty file is not filed: it stays listed and in place, and a second try that files
            ' nothing says no transfer completed.
            Assert.Equal("vide", lstFile.Items.Cast(Of DataRowView).Single()("FileName").ToString)
            ' Subtype 0 chooses no task for the second try, with only the empty file left in the
            ' list.
            Ctl(Of ComboBox)(frm, "cmbTaches").SelectedValue = 0
            Ctl(Of Button)(frm, "btGo").PerformClick()
            Assert.Equal(1, lstFile.Items.Count)
        End Using
        Assert.True(File.Exists(Files(2)))
        ' Each file: its row for policy 1, a copy for policy 2, and its chunk.
        Assert.Equal({"Document vide.", "CustomStringFileTransferCompleted", "Document vide."}, Seen)
        ' Two files filed to two policies each make Before + 4; the empty file adds no row.
        Assert.Equal(Before + 4, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier")))
        ' The stored FileName has lost the .pdf extension.
        Assert.Equal(2, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier WHERE FKFicheClient = 10 AND FileName = 'lettre' AND FKPolice IN (1, 2)")))
        ' Each is kept five years from its filing.
        Assert.Equal(2, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier WHERE FileName = 'lettre' AND DATE(ToBeDeleted) = CURDATE() + INTERVAL 5 YEAR")))
        ' The chunk table name ends with the current year and month, formatted yyyy_MM.
        Dim Chunk = "FilesSansPapierChunk" & Date.Now.ToString("yyyy_MM")
        ' MAX(FileID) takes the newest lettre row; its bytes, read as UTF-8, must equal the text
        ' NewFile wrote.
        Assert.Equal("contenu de lettre.pdf", Text.Encoding.UTF8.GetString(CType(Scalar("SELECT FileData FROM " & Chunk & " WHERE FileID = (SELECT MAX(FileID) FROM FilesSansPapier WHERE FileName = 'lettre')"), Byte())))
        ' The original is moved, not copied: it is gone from its folder and present under DocTrf
        ' in the user folder.
        Assert.False(File.Exists(Files(0)))
        Assert.True(File.Exists(mEvroren.g_FolderIntermediaireUser & "DocTrf" & Path.DirectorySeparatorChar & "lettre.pdf"))
        ' This count is not relative to a starting value, so it covers every task for fiche 10 in
        ' the shared database.
        Assert.Equal(2, CInt(Scalar("SELECT COUNT(*) FROM Taches WHERE FKFicheClient = 10")))
    End Sub

    ''' <summary>The filing dialog given the client listed first, which the binding already selected, loads its policies.</summary>
    <Fact>
    Public Sub B2B2CSaveDialogLoadsGivenClientPolicies()
        ' Fiche 5 has a lower number than the seeded fiches 10 and 20, and the assertion expects
        ' it as the first row of the client list.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Clients (PKClient, FKFicheClient, Prenom, Nom) VALUES (5, 5, 'Eve', 'Premiere'); INSERT INTO FicheClient (PKFicheClient, FKClient, FKCabinet, FKModule, FKSucc) VALUES (5, 5, 1, 1, 1);" &
            "INSERT INTO Polices (FKFicheClient, FKCabinet, FKModule, FKSuccursales, FKClasse, FKStatusPolice, PoliceNum, NoPolice) VALUES (5, 1, 1, 1, 1, 1, 1, 'HA-1')")
        Using frm As New Libs.frmB2B2CSaveSansPapier(User, 5, True)
            frm.Show()
            Application.DoEvents()
            Assert.Equal(5, CType(Ctl(Of ComboBox)(frm, "cbFiche").DataSource, DataTable).Rows(0)("PKFicheClient"))
            ' HA-1 is the only policy of fiche 5.
            Assert.Equal(1, Ctl(Of BoundCheckedListBox)(frm, "bclbPolice").Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub StartStopsAtLicenceCheck()
        ' The current settings are written to the fixture's Settings.ini, g_SettingsFilePath,
        ' before the start runs.
        mEvroren.g_Settings_Save()
        ' The start's Main is found by name in the form's assembly and invoked as a static method
        ' without arguments; Answer closes the message box it raises.
        Dim Main = GetType(frmTransfertSansPapier).Assembly.GetType("UtilitaireSansPapier.Main")
        Using t = Answer()
            Main.GetMethod("Main").Invoke(Nothing, Nothing)
        End Using
        Assert.Equal({"Licence expiré / Licence expired"}, Seen)
        ' Besides the single expiry message, the licence is left inactive after the start stops.
        Assert.False(mEvroren.g_Licence.IsActif)
    End Sub

    <Fact>
    Public Sub SelfUpdateTakesOnlyANewerVersion()
        ' UpdateApplication is private and static; its Boolean result tells whether an update was
        ' taken.
        Dim Update = GetType(frmTransfertSansPapier).Assembly.GetType("UtilitaireSansPapier.Main").GetMethod("UpdateApplication", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim Zip As New MemoryStream
        ' With leaveOpen True, the MemoryStream stays usable after the archive is disposed.
        ' Disposing the archive first is what completes the zip before ToArray reads it.
        Using a As New Compression.ZipArchive(Zip, Compression.ZipArchiveMode.Create, True)
            Using w As New StreamWriter(a.CreateEntry("finishupdate.bat").Open)
                w.Write("echo fini")
            End Using
        End Using
        mEvroren.g_Settings("ClientUpdateDbName") = SansPapierDb.Name
        Dim OldDir = Environment.CurrentDirectory
        ' The update is unpacked relative to the current directory, here Folder, which is where
        ' the assertion looks for update/unzip.
        Environment.CurrentDirectory = Db.Folder
        Try
            Dim cn = mEvroren.G_DBConnection
            cn.ExecuteNonQueryDistant("INSERT INTO ApplicationVersion (PKVersion, Number) VALUES (900, '1.19.0.0')")
            cn.ExecuteNonQueryDistant("INSERT INTO ApplicationVersionFileSansPapier (FKApplicationVersionID) VALUES (900)")
            Assert.False(CBool(Update.Invoke(Nothing, Nothing)))
            cn.ExecuteNonQueryDistant("INSERT INTO ApplicationVersion (PKVersion, Number) VALUES (901, '1.20.0.0')")
            ' Insert takes the zip bytes as a value in a dictionary rather than as SQL text.
            cn.Insert("ApplicationVersionFileSansPapier", New Dictionary(Of String, Object) From {{"FKApplicationVersionID", 901}, {"File", Zip.ToArray}})
            Assert.True(CBool(Update.Invoke(Nothing, Nothing)))
            Assert.Equal("echo fini", File.ReadAllText(Path.Combine(Db.Folder, "update", "unzip", "finishupdate.bat")))
        Finally
            ' The process-wide current directory is put back even if an assertion fails.
            Environment.CurrentDirectory = OldDir
        End Try
    End Sub

    <Fact>
    Public Sub FileNamedFicheAndPoliceFilesItself()
        ' The name reads as fiche_policy_rest. So 10_1_x.pdf goes to fiche 10, policy 1, stored as
        ' x.pdf with its extension, and Assigned is FKPolice.
        Dim f = NewFile("10_1_x.pdf")
        Using t = Answer(), frm As New frmTransfertSansPapier(User, New List(Of String) From {f}, False)
            frm.Show()
            Application.DoEvents()
            ' The file is filed while the form loads, so the list is already empty.
            Assert.Equal(0, Ctl(Of ListBox)(frm, "lstFile").Items.Count)
        End Using
        Assert.Equal({"Document 10_1_x.pdf transféré dans le client/police."}, Seen)
        Assert.Equal("FKPolice", Scalar("SELECT Assigned FROM FilesSansPapier WHERE FileName = 'x.pdf' AND FKFicheClient = 10 AND FKPolice = 1"))
        Assert.False(File.Exists(f))
        Assert.True(File.Exists(mEvroren.g_FolderIntermediaireUser & "DocTrf" & Path.DirectorySeparatorChar & "10_1_x.pdf"))
    End Sub

    ''' <summary>Name parsing: policy 0 files to the client; unknown policy, client or a name without numbers stays in the list.</summary>
    <Fact>
    Public Sub NameParsingRules()
        ' Hyphens separate as underscores do, and policy 0 means the client itself. Policy 9 and
        ' fiche 99 don't exist, lettre_10_1 doesn't start with the numbers, and 10_1 has no part
        ' after them, so those four stay.
        Dim Files = {NewFile("10-0-client.pdf"), NewFile("10_9_inconnue.pdf"), NewFile("99_1_autre.pdf"), NewFile("lettre_10_1.pdf"), NewFile("10_1")}
        Using t = Answer(), frm As New frmTransfertSansPapier(User, Files.ToList, False)
            frm.Show()
            Application.DoEvents()
            ' Listed names drop the extension.
            Assert.Equal({"10_9_inconnue", "99_1_autre", "lettre_10_1", "10_1"}, Ctl(Of ListBox)(frm, "lstFile").Items.Cast(Of DataRowView).Select(Function(r) r("FileName").ToString))
        End Using
        ' A policy-0 filing is marked FKFicheClient in Assigned and keeps the remaining name
        ' client.pdf.
        Assert.Equal("FKFicheClient", Scalar("SELECT Assigned FROM FilesSansPapier WHERE FileName = 'client.pdf' AND FKFicheClient = 10"))
        Assert.False(File.Exists(Files(0)))
        Assert.True(File.Exists(Files(1)))
    End Sub

    ''' <summary>Rights check: a client outside the user's modules, or none, is refused and nothing is filed.</summary>
    <Fact>
    Public Sub RightsCheckRefusesClientOutsideUserModules()
        Dim f = NewFile("refus.pdf")
        Using t = Answer(), frm As New frmTransfertSansPapier(User, New List(Of String) From {f}, False)
            frm.Show()
            Application.DoEvents()
            ' The text 20 is fiche 20, in module 2, where employee 2 has no right; an empty text
            ' names no fiche. Both give the same message.
            Ctl(Of ComboBox)(frm, "cbFiche").Text = "20"
            Ctl(Of Button)(frm, "btGo").PerformClick()
            Ctl(Of ComboBox)(frm, "cbFiche").Text = ""
            Ctl(Of Button)(frm, "btGo").PerformClick()
            Assert.Equal(1, Ctl(Of ListBox)(frm, "lstFile").Items.Count)
        End Using
        Assert.Equal({"Veuilliez choisir une fiche de client existant", "Veuilliez choisir une fiche de client existant"}, Seen)
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier WHERE FileName = 'refus'")))
        ' A refused file stays in place and in the list.
        Assert.True(File.Exists(f))
    End Sub

    <Fact>
    Public Sub EmailCallFilesItsMessage()
        Dim Msg = NewFile("message.msg")
        ' As the start opens it: modal, it closes itself once the message is filed.
        Using t = Answer(), frm As New frmTransfertSansPapier(User, "client@example.invalid", "bureau@example.invalid", "RE: 10-2-Renouvellement", Msg)
            ' ShowDialog returns only once the form closes itself. Answer handles the completion
            ' message from inside that modal loop and leaves the form under test open.
            frm.ShowDialog()
            Assert.False(Ctl(Of ListBox)(frm, "lstDoc").Visible)
        End Using
        ' The completion message names the fiche and policy as C10P2.
        Assert.Equal({"CustomStringFileTransferCompleted" & vbCrLf & "C10P2"}, Seen)
        Assert.Equal(2, CInt(Scalar("SELECT FKPolice FROM FilesSansPapier WHERE FileName = 'Renouvellement' AND FKFicheClient = 10")))
        Assert.False(File.Exists(Msg))
        ' An empty message is not filed: the form stays open with it listed.
        Dim Vide = NewFile("vide.msg")
        File.WriteAllText(Vide, "")
        ' Shown without ShowDialog so the test can see the form stay visible instead of blocking
        ' until it closes.
        Using t = Answer(), frm As New frmTransfertSansPapier(User, "client@example.invalid", "bureau@example.invalid", "RE: 10-2-Vide", Vide)
            frm.Show()
            Application.DoEvents()
            Assert.True(frm.Visible)
            Assert.Equal(1, Ctl(Of ListBox)(frm, "lstFile").Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FolderModePicksUpNewScan()
        Dim Scan = Path.Combine(Db.Folder, "scan")
        Directory.CreateDirectory(Scan)
        ' Passing True as the third argument starts the form in auto-import mode on
        ' ScanStoragePath: its title ends with ( MODE AUTOIMPORT ) and btGo is disabled.
        mEvroren.g_Settings("ScanStoragePath") = Scan
        File.WriteAllText(Path.Combine(Scan, "10_1_scan1.pdf"), "scan 1")
        File.WriteAllText(Path.Combine(Scan, "sans-numero.pdf"), "autre")
        Using t = Answer(), frm As New frmTransfertSansPapier(User, Nothing, True)
            frm.Show()
            Application.DoEvents()
            ' scan1 was filed while the form loaded, with its name kept as scan1.pdf; sans-numero
            ' has no numbers and stays.
            Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier WHERE FileName = 'scan1.pdf'")))
            Assert.EndsWith("( MODE AUTOIMPORT )", frm.Text)
            Assert.False(Ctl(Of Button)(frm, "btGo").Enabled)
            File.WriteAllText(Path.Combine(Scan, "10_2_scan2.pdf"), "scan 2")
            ' btFaireMaintenant runs the folder scan at once instead of waiting for the next tick.
            Ctl(Of Button)(frm, "btFaireMaintenant").PerformClick()
            ' With the distant database out of reach a scan is not filed: it stays for the next tick.
            File.WriteAllText(Path.Combine(Scan, "10_2_scan3.pdf"), "scan 3")
            Dim Cn = mEvroren.g_DistantConnectionString
            ' Port 1 on the loopback address makes the distant connection fail; the original
            ' string is restored right after the click.
            mEvroren.g_DistantConnectionString = "server=127.0.0.1;port=1;user id=x"
            Ctl(Of Button)(frm, "btFaireMaintenant").PerformClick()
            mEvroren.g_DistantConnectionString = Cn
        End Using
        Assert.Equal("Incapable de ce connecter", Seen.Last)
        Assert.Equal(2, CInt(Scalar("SELECT FKPolice FROM FilesSansPapier WHERE FileName = 'scan2.pdf'")))
        ' Only the unfiled scan3 and the unnumbered file remain; scan1 and scan2 were moved out of
        ' the scan folder.
        Assert.Equal({"10_2_scan3.pdf", "sans-numero.pdf"}, Directory.GetFiles(Scan).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x))
    End Sub

    ''' <summary>-AutoInsertTache: the start logs in as T4CH3 and hands the file over.</summary>
    <Fact>
    Public Sub AutoInsertTacheFilesAsTaskUser()
        Dim f = NewFile("10_2_auto.pdf")
        ' The form is given the T4CH3 employee instead of TEST.
        Using t = Answer(), frm As New frmTransfertSansPapier(User("T4CH3"), New List(Of String) From {f}, False)
            frm.Show()
            Application.DoEvents()
        End Using
        ' Uploader is that employee's id, 1, not TEST's 2.
        Assert.Equal("1", Scalar("SELECT Uploader FROM FilesSansPapier WHERE FileName = 'auto.pdf' AND FKPolice = 2").ToString)
        Assert.False(File.Exists(f))
    End Sub

    <Fact>
    Public Sub StoredDocumentsListSortOpen()
        ' Both 10_0 files are filed to fiche 10 while the form loads, which makes them stored
        ' documents of that client.
        Using t = Answer(), frm As New frmTransfertSansPapier(User, New List(Of String) From {NewFile("10_0_b-doc.txt"), NewFile("10_0_a-doc.txt")}, False)
            frm.Show()
            Application.DoEvents()
            PickClient(frm, 10)
            Dim lstDoc = Ctl(Of ListBox)(frm, "lstDoc")
            ' The alphabetic sort is by FileName; the date sort is by OrdreListe, newest first.
            Ctl(Of RadioButton)(frm, "rbAlpha").Checked = True
            Assert.Equal("FileName", CType(lstDoc.DataSource, DataView).Sort)
            Ctl(Of RadioButton)(frm, "rbDate").Checked = True
            Assert.Equal("OrdreListe DESC", CType(lstDoc.DataSource, DataView).Sort)
            ' The index is looked up by name in the current view, so it holds whatever the sort.
            lstDoc.SelectedIndex = CType(lstDoc.DataSource, DataView).Cast(Of DataRowView).ToList.FindIndex(Function(r) r("FileName").ToString = "a-doc.txt")
            Ctl(Of Button)(frm, "btOpen").PerformClick()
            ' btOpen writes a copy into the temp folder with a name starting with a-doc; Single
            ' requires exactly one.
            Dim Copy = Directory.GetFiles(mEvroren.g_FolderIntermediaireTemp, "a-doc*.txt").Single
            Assert.Equal("contenu de 10_0_a-doc.txt", File.ReadAllText(Copy))
            frm.Close()
            ' Closing the form deletes the opened copy.
            Assert.False(File.Exists(Copy))
        End Using
    End Sub

    ''' <summary>Refresh finds a new client; search mode Boutton shows the refresh button, Automatique loads the policies as the number is typed.</summary>
    <Fact>
    Public Sub RefreshAndSearchModes()
        Using t = Answer(), frm As New frmTransfertSansPapier(User, Nothing, False)
            frm.Show()
            Application.DoEvents()
            ' With the default preference the refresh button is hidden.
            Assert.False(Ctl(Of Button)(frm, "btRefresh").Visible)
            ' Recherche: the number given in the search window comes back as the client.
            Ctl(Of Button)(frm, "btSearch").PerformClick()
            ' The search window opened by btSearch is reached through g_OpenForms, and Enter is
            ' sent through the protected OnKeyDown to confirm the typed number.
            Using Search = CType(mEvroren.g_OpenForms("Search"), Form)
                Dim num = Search.Controls.Find("numFicheClient", True)(0)
                num.Text = "10"
                GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(num, {New KeyEventArgs(Keys.Enter)})
            End Using
            Assert.Equal("10", Ctl(Of ComboBox)(frm, "cbFiche").Text)
            Assert.Equal(2, Ctl(Of BoundCheckedListBox)(frm, "bclbPolice").Items.Count)
            ' Fiche 30 is added after the form loaded. btnRefresh, a different control from
            ' btRefresh, reloads the client list, which then ends with fiche 30.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Clients (PKClient, FKFicheClient, Prenom, Nom) VALUES (3, 30, 'Ana', 'Neuve'); INSERT INTO FicheClient (PKFicheClient, FKClient, FKCabinet, FKModule, FKSucc) VALUES (30, 3, 1, 1, 1)")
            Ctl(Of Button)(frm, "btnRefresh").PerformClick()
            Assert.Equal(30, CType(Ctl(Of ComboBox)(frm, "cbFiche").DataSource, DataTable).Rows.Cast(Of DataRow).Last()("PKFicheClient"))
        End Using
        ' Preference 1 switches to button search; Finally sets it back to 0 because the fixture's
        ' database is shared.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE EmployesPreference SET UtilitaireSansPapierSearch = 1 WHERE FKEmploye = 2")
        Try
            Using t = Answer(), frm As New frmTransfertSansPapier(User, Nothing, False)
                frm.Show()
                Application.DoEvents()
                Assert.True(Ctl(Of Button)(frm, "btRefresh").Visible)
                Ctl(Of ComboBox)(frm, "cbFiche").Text = "10"
                ' In this mode, typing the number loads no policies until btRefresh is clicked.
                Assert.Equal(0, Ctl(Of BoundCheckedListBox)(frm, "bclbPolice").Items.Count)
                Ctl(Of Button)(frm, "btRefresh").PerformClick()
                Assert.Equal(2, Ctl(Of BoundCheckedListBox)(frm, "bclbPolice").Items.Count)
            End Using
        Finally
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE EmployesPreference SET UtilitaireSansPapierSearch = 0 WHERE FKEmploye = 2")
        End Try
    End Sub

    <Fact>
    Public Sub RemoveRenameDescribeThenFile()
        ' The two answers go, in order, to the rename box and the description box.
        Using t = Answer("Contrat signé", "Signé le 3 mars"), frm As New frmTransfertSansPapier(User, New List(Of String) From {NewFile("brouillon.pdf"), NewFile("scan.pdf")}, False)
            frm.Show()
            Application.DoEvents()
            Dim lstFile = Ctl(Of ListBox)(frm, "lstFile")
            ' ctmMenuList is reached as a non-public property because Visual Basic compiles a
            ' WithEvents field into a property.
            Dim Menu = CType(frm.GetType.GetProperty("ctmMenuList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), ContextMenuStrip)
            lstFile.SelectedIndex = 0
            ' Removing item 0 drops brouillon, so index 0 is then scan.pdf, which is renamed and
            ' described.
            Menu.Items("EnleverToolStripMenuItem").PerformClick()
            lstFile.SelectedIndex = 0
            Menu.Items("RenomerToolStripMenuItem").PerformClick()
            Menu.Items("AjouterDescriptionToolStripMenuItem").PerformClick()
            PickClient(frm, 10)
            Ctl(Of Button)(frm, "btGo").PerformClick()
        End Using
        ' The rename sets the stored name, and the description goes to Desc.
        Assert.Equal("Signé le 3 mars", Scalar("SELECT `Desc` FROM FilesSansPapier WHERE FileName = 'Contrat signé' AND FKFicheClient = 10"))
        ' A removed file is never filed.
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier WHERE FileName = 'brouillon'")))
    End Sub

    <Fact>
    Public Sub InsurerSpreadsheetImported()
        Dim cn = mEvroren.G_DBConnection
        ' The user has the right but the licence lacks the feature: the button stays hidden, and the
        ' import is driven from behind that check.
        cn.ExecuteNonQueryDistant("UPDATE DroitUtilisateurs SET D_ConciliationAutomatique = 1 WHERE FKEmployer = 2")
        Using t = Answer(), frm As New frmTransfertSansPapier(User, Nothing, False)
            frm.Show()
            Application.DoEvents()
            Assert.False(Ctl(Of Button)(frm, "btImportExcel").Visible)
        End Using
        Dim Xlsx = Path.Combine(Db.Folder, "unique.xlsx")
        ' A header row and one data row: strings go in as text cells and numbers as doubles. The
        ' date column is yyyyMMdd text and is read back as a date.
        Using wb As New NPOI.XSSF.UserModel.XSSFWorkbook()
            Dim sh = wb.CreateSheet("Feuil1")
            Dim Rows = {New Object() {"NO DE POLICE", "NOM ASSURE", "DATE EFFECTIVE", "PRIME FACTUREE", "HONORAIRE", "MONTANT COMMISSION", "TAUX COMMISSION MOYEN POLICE"},
                        New Object() {"AU-1", "Marie Roy", "20261201", 1200.5, 25, 150.06, 12.5}}
            For r = 0 To 1
                Dim row = sh.CreateRow(r)
                For c = 0 To 6
                    If TypeOf Rows(r)(c) Is String Then row.CreateCell(c).SetCellValue(CStr(Rows(r)(c))) Else row.CreateCell(c).SetCellValue(CDbl(Rows(r)(c)))
                Next
            Next
            Using fs = File.Create(Xlsx)
                wb.Write(fs)
            End Using
        End Using
        Using t = Answer(), frm As New frmImportExcel(User)
            frm.Show()
            Application.DoEvents()
            ' Insurer 1's layout is used with this file.
            Ctl(Of ComboBox)(frm, "cbAssureur").SelectedValue = 1
            Ctl(Of TextBox)(frm, "txtNomDocument").Text = "Unique décembre"
            Ctl(Of TextBox)(frm, "txtPath").Text = Xlsx
            Ctl(Of Button)(frm, "btImport").PerformClick()
            ' The same layout without its fee column, whose header repeats another one.
            Using wb As New NPOI.XSSF.UserModel.XSSFWorkbook(Xlsx)
                ' Replacing the fee header with a second NOM ASSURE leaves no fee column, and that
                ' import is refused with the missing-column message.
                wb.GetSheetAt(0).GetRow(0).GetCell(4).SetCellValue("NOM ASSURE")
                Using fs = File.Create(Xlsx & "2.xlsx")
                    wb.Write(fs)
                End Using
            End Using
            Ctl(Of TextBox)(frm, "txtPath").Text = Xlsx & "2.xlsx"
            Ctl(Of Button)(frm, "btImport").PerformClick()
        End Using
        Assert.Equal({"Importation terminé", "Colonne manquante. Contacter Evroren"}, Seen)
        ' Single requires that only the first import wrote a row.
        Dim r0 = cn.GetDataTable("SELECT T.*, L.FileName, L.FKEmployer FROM ConciliationTable AS T JOIN ConciliationTableLog AS L ON L.PKConciliationTableLog = T.FKConciliationTableLog", False).Rows.Cast(Of DataRow).Single
        ' The premium 1200.5 is stored with two decimals, and the log holds the typed document
        ' name and employee 2.
        Assert.Equal({"AU-1", "Marie Roy", "2026-12-01", "1200.50", "150.06", "Unique décembre", "2"},
                     {r0("NoPolice"), r0("NomClient"), CDate(r0("DateEff")).ToString("yyyy-MM-dd"), r0("PrimeFacture").ToString, r0("MontantCommission").ToString, r0("FileName"), r0("FKEmployer").ToString})
        ' Intact: the rate header also names the commission, and the date is d/M/yyyy text.
        ' Economical: the report has a fee column.
        cn.ExecuteNonQueryDistant("INSERT INTO ConciliationAssureur (PKConciliationAssureur, NomAssu) VALUES (3, 'Economical')")
        ' Seen is cleared so only the next two imports' messages are compared.
        Seen.Clear()
        ' i is both the insurer chosen (2, then row 3 added above) and part of the file name.
        For i = 2 To 3
            Dim Ent = If(i = 2, {"NUMERO POLICE", "NOM ASSURE", "DATE DE PROD.", "PRIME", "COMMISSION", "TAUX COMMISSION"},
                                {"POLICE", "ASSURÉ", "DATE EFFECTIVE", "PRIME", "HONORAIRE", "MONTANT COMMISSION", "TAUX COMMISSION"})
            ' Each value lines up with the header in the same column.
            Dim Cel = If(i = 2, New Object() {"IN-1", "Jean Roy", "1/2/2026", 1000, 120, 12}, New Object() {"EC-1", "Luc Roy", "20261115", 800, 30, 96, 12})
            Using wb As New NPOI.XSSF.UserModel.XSSFWorkbook()
                Dim h = wb.CreateSheet("Feuil1").CreateRow(0), v = wb.GetSheetAt(0).CreateRow(1)
                For c = 0 To Ent.Length - 1
                    h.CreateCell(c).SetCellValue(Ent(c))
                    If TypeOf Cel(c) Is String Then v.CreateCell(c).SetCellValue(CStr(Cel(c))) Else v.CreateCell(c).SetCellValue(CDbl(Cel(c)))
                Next
                Using fs = File.Create(Xlsx & i & ".xlsx")
                    wb.Write(fs)
                End Using
            End Using
            Using t = Answer(), frm As New frmImportExcel(User)
                frm.Show()
                Application.DoEvents()
                Ctl(Of ComboBox)(frm, "cbAssureur").SelectedValue = i
                Ctl(Of TextBox)(frm, "txtPath").Text = Xlsx & i & ".xlsx"
                Ctl(Of Button)(frm, "btImport").PerformClick()
            End Using
        Next
        Assert.Equal({"Importation terminé", "Importation terminé"}, Seen)
        ' CONCAT_WS skips NULLs. Insurer 2's row shows only two values after its policy number, so
        ' its 120 is stored as the commission amount with rate 12 and no fee. Insurer 3's row
        ' gives fee 30, commission 96 and rate 12. The first import's AU-1 row is left out.
        Assert.Equal("IN-1|120.00|12.00 ; EC-1|30.00|96.00|12.00", Scalar("SELECT GROUP_CONCAT(CONCAT_WS('|', NoPolice, Honoraire, MontantCommission, TauxCommission) ORDER BY PKConciliationTable SEPARATOR ' ; ') FROM ConciliationTable WHERE NoPolice <> 'AU-1'"))
    End Sub

    <Fact>
    Public Sub ExportWritesDocumentsAndOpenTasksToFolder()
        Dim Export = Path.Combine(Db.Folder, "export")
        Directory.CreateDirectory(Export)
        ' Fiche 15 is added for the filing whose task stays open.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Clients (PKClient, FKFicheClient, Prenom, Nom) VALUES (4, 15, 'Luc', 'Suivi'); INSERT INTO FicheClient (PKFicheClient, FKClient, FKCabinet, FKModule, FKSucc) VALUES (15, 4, 1, 1, 1)")
        ' The form lives across several Answer scopes: one for the filing and one per export.
        Using frm As New frmTransfertSansPapier(User, New List(Of String) From {NewFile("10_1_police.txt"), NewFile("10_0_fiche.txt"), NewFile("suivi.txt")}, False)
            ' The last file filed to client 15 with a task left open.
            Using t = Answer()
                frm.Show()
                Application.DoEvents()
                ' The two numbered files filed themselves on load, so the filing here takes
                ' suivi.txt to fiche 15 with subtype 50.
                PickClient(frm, 15)
                Ctl(Of ComboBox)(frm, "cmbTaches").SelectedValue = 50
                Ctl(Of Button)(frm, "btGo").PerformClick()
            End Using
            ' fdbBrowser is reached as a non-public property and given the export folder as its
            ' selected path.
            CType(frm.GetType.GetProperty("fdbBrowser", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), FolderBrowserDialog).SelectedPath = Export
            ' The button is hidden in the designer: shown here as a developer would. Documents, then tasks.
            Ctl(Of Button)(frm, "btTrfInv").Visible = True
            ' Each answer is the index chosen in the export's list dialog: 0 for documents, 5 for
            ' tasks.
            For Each Kind In {"0", "5"}
                Using t = Answer(Kind)
                    Ctl(Of Button)(frm, "btTrfInv").PerformClick()
                End Using
            Next
        End Using
        ' Exported documents are named with a leading underscore before their original name.
        Assert.Equal("contenu de 10_1_police.txt", File.ReadAllText(Path.Combine(Export, "_10_1_police.txt")))
        Assert.Equal("contenu de 10_0_fiche.txt", File.ReadAllText(Path.Combine(Export, "_10_0_fiche.txt")))
        ' The open task, as a text file in its client's folder.
        Assert.Contains("Nouveau document sanspapier", File.ReadAllText(Directory.GetFiles(Path.Combine(Export, "15"), "Tache-Suivi-*.txt").Single))
    End Sub

End Class
