Imports System.Data.SqlServerCe
Imports System.Windows.Forms

''' <summary>B4 log in, B5 base window, B6 translate, B7 search, B17 pickers: the real forms on a 1.09 database.</summary>
Public Class ControlsTests

    ''' <summary>A 1.09 database as the global connection, with the local cache in a file of its own.</summary>
    Private Shared Function Open(ByVal Name As String) As cConnectDatabase
        Dim Folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(Folder)
        mEvroren.g_FolderIntermediaireLocalApp = Folder & Path.DirectorySeparatorChar
        mEvroren.g_LocalDBFilePathname = Path.Combine(Folder, "Evroren.sdf")
        mEvroren.g_LocalConnectionString = "Data Source=" & mEvroren.g_LocalDBFilePathname & ";"
        mEvroren.g_SettingsFilePath = Path.Combine(Folder, "Settings.ini")
        SchemaDb.Create(Name)
        mEvroren.G_DBConnection = TestDb.Connect(Name)
        Return mEvroren.G_DBConnection
    End Function

    ''' <summary>Closes the message box the form raises, as the user would, and keeps its text.</summary>
    Private Shared Function DismissMessages(ByVal Seen As List(Of String)) As Timer
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If f.GetType.Name = "MessageBoxForm" Then Seen.Add(f.Text) : f.Close()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub B4_WrongPasswordRefusedThenUserLogsIn()
        Dim cn = Open("t_ctl_login")
        ' The columns the later updates add for the login (1.10.5, 1.11.17, 1.17), with their own statements.
        cn.ExecuteNonQueryDistant("ALTER TABLE `Employers` ADD COLUMN `PwdIsCiphered` TINYINT(1) DEFAULT 0 NULL AFTER `Password`; UPDATE Employers SET PwdIsCiphered = TRUE WHERE LENGTH(`PassWord`) = 88;")
        cn.ExecuteNonQueryDistant("ALTER TABLE `EmployerLog` ADD COLUMN `B2B2CPoste` VARCHAR(11) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Actif`;")
        cn.ExecuteNonQueryDistant("ALTER TABLE `Employers` ADD COLUMN `pwd2` VARCHAR (150) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Password`;")
        Dim Cabinets As cEvrorenDataTable = cn.GetDataTable("SELECT DISTINCT(Cabinets.ID), Cabinets.NomCourtFR FROM Licences, Cabinets WHERE Licences.FKCabinet = Cabinets.ID", False)
        Dim Seen As New List(Of String)
        Using frm As New frmLogin(Cabinets, "Normal", True, True)
            frm.Show()
            Application.DoEvents()
            Dim txtUser = CType(frm.Controls.Find("txtUser", True)(0), TextBox)
            Dim txtPassword = CType(frm.Controls.Find("txtPassword", True)(0), TextBox)
            Dim OK = CType(frm.Controls.Find("OK", True)(0), Button)
            txtUser.Text = "TEST"
            txtPassword.Text = "mauvais"
            Using t = DismissMessages(Seen)
                OK.PerformClick()
            End Using
            Assert.Equal({"Incorrect"}, Seen)
            Assert.Null(frm.GetUser)
            Assert.Equal(0, CInt(cn.GetDataScalar("SELECT COUNT(*) FROM EmployerLog")))

            txtPassword.Text = "test"
            OK.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Equal("TEST", frm.GetUser.CodeUtil)
            Assert.Equal(1, CInt(cn.GetDataScalar("SELECT COUNT(*) FROM EmployerLog WHERE Actif = 1 AND FKEmploye = 2")))
        End Using

        ' A sign-in kept in the local cache within the last half hour is reused without the dialog.
        Using local As New SqlCeConnection(mEvroren.g_LocalConnectionString)
            local.Open()
            Call New SqlCeCommand("CREATE TABLE ClientLogin (UserID INT, LoginDate DATETIME)", local).ExecuteNonQuery()
            Dim Insert As New SqlCeCommand("INSERT INTO ClientLogin (UserID, LoginDate) VALUES (@u, @d)", local)
            Insert.Parameters.Add(New SqlCeParameter With {.ParameterName = "@u", .Value = 2})
            Insert.Parameters.Add(New SqlCeParameter With {.ParameterName = "@d", .Value = DateTime.Now.AddMinutes(-5).ToMysqlDateTimeString})
            Insert.ExecuteNonQuery()
        End Using
        Assert.Equal("TEST", EvrorenLogin.GetUser(False).CodeUtil)
    End Sub

End Class
