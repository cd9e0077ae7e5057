Imports System.Reflection
Imports System.Windows.Forms
Imports UtilitaireSansPapier

''' <summary>
''' One database from the 1.09 schema brought to 1.19 by the upgrade, as start.sh prepares it, with a
''' client (fiche 10, policies 1 and 2), the user TEST's rights and a task type.
''' </summary>
Public Class SansPapierDb
    Public Const Name As String = "t_sp"
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "t_sp_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
        mEvroren.g_FolderIntermediaireLocalApp = Folder & Path.DirectorySeparatorChar
        mEvroren.g_LocalDBFilePathname = Path.Combine(Folder, "Evroren.sdf")
        mEvroren.g_LocalConnectionString = "Data Source=" & mEvroren.g_LocalDBFilePathname & ";"
        mEvroren.g_SettingsFilePath = Path.Combine(Folder, "Settings.ini")
        SchemaDb.Create(Name)
        Use()
        mEvroren.g_Licence.LoadLicence(1)
        ChangementBD.ChangementBDAll()
        Dim cn = mEvroren.G_DBConnection
        cn.ExecuteNonQueryDistant("ALTER TABLE DroitUtilisateurs ADD COLUMN D_Client_Consultation TINYINT(1) DEFAULT 0")
        cn.ExecuteNonQueryDistant("INSERT INTO DroitUtilisateurs (FKCabinet, FKEmployer, FKModule, FKSuccursale, D_Client_Consultation) VALUES (1, 2, 1, 1, 1)")
        cn.ExecuteNonQueryDistant("INSERT INTO Clients (PKClient, FKFicheClient, Prenom, Nom) VALUES (1, 10, 'Marie', 'Roy')")
        cn.ExecuteNonQueryDistant("INSERT INTO FicheClient (PKFicheClient, FKClient, FKCabinet, FKModule, FKSucc) VALUES (10, 1, 1, 1, 1)")
        cn.ExecuteNonQueryDistant("INSERT INTO Classes (PKClasse, Classe) VALUES (1, 'A')")
        cn.ExecuteNonQueryDistant("INSERT INTO Polices (FKFicheClient, FKCabinet, FKModule, FKClasse, FKStatusPolice, PoliceNum, NoPolice) VALUES (10, 1, 1, 1, 1, 1, 'AU-1'), (10, 1, 1, 1, 1, 2, 'AU-2')")
        cn.ExecuteNonQueryDistant("INSERT INTO EmployesPreference (FKEmploye, SuppressionImportationAutomatiqueScan) VALUES (2, 1)")
        cn.ExecuteNonQueryDistant("INSERT INTO TachesType (PkType, NomTypeFR, NomTypeEN) VALUES (1, 'Suivi', 'Follow-up')")
        cn.ExecuteNonQueryDistant("INSERT INTO TachesSousType (PkSousType, FkType, Actif, CodeType, NomSousTypeFR, NomSousTypeEN) VALUES (50, 1, 1, 'Doc', 'Document', 'Document')")
    End Sub

    Public Sub Use()
        mEvroren.g_Settings("CurrentIP") = TestDb.Host
        mEvroren.g_Settings("CurrentDBName") = Name
        mEvroren.g_Settings("CurrentDBUserName") = TestDb.User
        mEvroren.g_Settings("CurrentDBUserPass") = TestDb.Password
        mEvroren.G_DBConnection = TestDb.Connect(Name)
    End Sub
End Class

''' <summary>U1-U13: 003's start and jobs, behind the licence check as the start would run them.</summary>
Public Class SansPapierTests
    Implements IClassFixture(Of SansPapierDb)

    Private ReadOnly Db As SansPapierDb
    Private ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal Db As SansPapierDb)
        Me.Db = Db
        Db.Use()
        mEvroren.g_Settings("NormalVelvovoIsLocal") = "False"
        mEvroren.g_FolderIntermediaireUser = Path.Combine(Db.Folder, "user") & Path.DirectorySeparatorChar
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
        Dim Dir = Path.Combine(Db.Folder, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim p = Path.Combine(Dir, FileName)
        File.WriteAllText(p, "contenu de " & FileName)
        Return p
    End Function

    ''' <summary>Closes the message boxes the form raises, as the user would, and keeps their text.</summary>
    Private Function DismissMessages() As Timer
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If f.GetType.Name = "MessageBoxForm" Then
                                       Seen.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal CtlName As String) As T
        Return CType(frm.Controls.Find(CtlName, True)(0), T)
    End Function

    Private Shared Function Scalar(ByVal sSql As String) As Object
        Return mEvroren.G_DBConnection.GetDataScalar(sSql)
    End Function

    <Fact>
    Public Sub U3_TwoDroppedFilesFiledToClientAndTwoPoliciesWithTask()
        Dim Files = {NewFile("lettre.pdf"), NewFile("photo.jpg")}
        Dim Before = CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier"))
        Using frm As New frmTransfertSansPapier(User, Nothing, False), t = DismissMessages()
            frm.Show()
            Application.DoEvents()
            Dim lstFile = Ctl(Of ListBox)(frm, "lstFile")
            GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lstFile,
                {New DragEventArgs(New DataObject(DataFormats.FileDrop, Files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal(2, lstFile.Items.Count)
            Ctl(Of ComboBox)(frm, "cbFiche").SelectedValue = 10
            Application.DoEvents()
            Ctl(Of BoundCheckedListBox)(frm, "bclbPolice").CheckAll()
            Ctl(Of ComboBox)(frm, "cmbTaches").SelectedValue = 50
            Ctl(Of Button)(frm, "btGo").PerformClick()
        End Using
        ' Each file: its row for policy 1, a copy for policy 2, and its chunk.
        Assert.Equal({"CustomStringFileTransferCompleted"}, Seen)
        Assert.Equal(Before + 4, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier")))
        Assert.Equal(2, CInt(Scalar("SELECT COUNT(*) FROM FilesSansPapier WHERE FKFicheClient = 10 AND FileName = 'lettre' AND FKPolice IN (1, 2)")))
        Dim Chunk = "FilesSansPapierChunk" & Date.Now.ToString("yyyy_MM")
        Assert.Equal("contenu de lettre.pdf", Text.Encoding.UTF8.GetString(CType(Scalar("SELECT FileData FROM " & Chunk & " WHERE FileID = (SELECT MAX(FileID) FROM FilesSansPapier WHERE FileName = 'lettre')"), Byte())))
        Assert.False(File.Exists(Files(0)))
        Assert.True(File.Exists(mEvroren.g_FolderIntermediaireUser & "DocTrf" & Path.DirectorySeparatorChar & "lettre.pdf"))
        Assert.Equal(2, CInt(Scalar("SELECT COUNT(*) FROM Taches WHERE FKFicheClient = 10")))
    End Sub

End Class
