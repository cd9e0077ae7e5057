Imports System.Reflection
Imports System.Windows.Forms
Imports CydeVan

''' <summary>004's settings form, on a settings file of its own, as Main starts it.</summary>
Public Class CydeVanTests

    ''' <summary>Starts the form the way Main does, on the given settings file lines (Nothing: no file).</summary>
    Private Function Start(ByVal Lines() As String) As frmConfigCreator
        ' A failure inside the form fails the test instead of waiting in Mono's error dialog.
        RemoveHandler Application.ThreadException, AddressOf Rethrow
        AddHandler Application.ThreadException, AddressOf Rethrow
        mEvroren.g_SettingsFilePath = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString, "Settings.ini")
        If Lines IsNot Nothing Then
            Directory.CreateDirectory(Path.GetDirectoryName(mEvroren.g_SettingsFilePath))
            File.WriteAllLines(mEvroren.g_SettingsFilePath, Lines)
        End If
        mEvroren.g_Settings.Clear()
        mEvroren.g_LoadSettings(False, False)
        Dim frm As New frmConfigCreator
        frm.Show()
        Return frm
    End Function

    Private Shared Sub Rethrow(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception).Throw()
    End Sub

    Private Function Saved() As Dictionary(Of String, String)
        Return File.ReadAllLines(mEvroren.g_SettingsFilePath).ToDictionary(Function(l) l.Split("="c)(0), Function(l) l.Substring(l.IndexOf("="c) + 1))
    End Function

    ''' <summary>Runs Answer on the next modal window (message box or file dialog) from a timer, so nothing waits on a user.</summary>
    Private Sub OnModal(ByVal Answer As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim m = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                               If m Is Nothing Then Return
                               t.Stop()
                               Answer(m)
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Types a file name into the open file dialog and presses its Open button.</summary>
    Private Sub PickFile(ByVal Dialog As OpenFileDialog, ByVal FileName As String)
        ' Mono's dialog otherwise opens in the last folder it remembers (~/.mono/mwf_config), which may be gone.
        Dialog.InitialDirectory = Path.GetDirectoryName(FileName)
        OnModal(Sub(m)
                    Dim Field = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialog)
                    DirectCast(Field("fileNameComboBox"), ComboBox).Text = FileName
                    DirectCast(Field("openSaveButton"), Button).PerformClick()
                End Sub)
    End Sub

    Private Sub FillRequired(ByVal frm As frmConfigCreator)
        frm.txtBDIP.Text = "127.0.0.1;port=3308"
        frm.txtBDUserName.Text = "evroren"
        frm.txtBDUserPass.Text = "evroren"
        frm.txtBDName.Text = "t_cydevan"
        frm.txtUpdateIP.Text = "127.0.0.1;port=3308"
        frm.txtUpdateUser.Text = "evroren"
        frm.txtUpdateUserPass.Text = "evroren"
        frm.txtUpdateBDName.Text = "t_cydevan_update"
        frm.txtVelvovoLocation.Text = Path.GetTempPath()
    End Sub

    <Fact>
    Public Sub FirstRunWritesTheSettingsFile()
        Dim frm = Start(Nothing)
        Assert.False(frm.btVELVOVOOk.Enabled)
        FillRequired(frm)
        Assert.True(frm.btVELVOVOOk.Enabled)
        frm.btVELVOVOOk.PerformClick()

        Assert.True(frm.IsDisposed)
        Dim s = Saved()
        Assert.Equal("t_cydevan", s("DBName"))
        Assert.Equal("t_cydevan_update", s("ClientUpdateDbName"))
        Assert.Equal("False", s("NormalVelvovoIsLocal"))
    End Sub

    <Fact>
    Public Sub SecondStartShowsAndSavesAnEdit()
        ' An older file: no ScanStoragePath, no CQ keys.
        Dim frm = Start({"IP=127.0.0.1;port=3308", "DBUserName=evroren", "DBUserPass=evroren", "DBName=t_cydevan", "NormalVelvovoIsLocal=True",
                         "ClientUpdatePublicIP=127.0.0.1;port=3308", "ClientUpdatePublicUserName=evroren", "ClientUpdatePublicPass=evroren",
                         "ClientUpdateDbName=t_cydevan_update", "ClientUpdateInstallationFolder=/tmp"})
        Assert.Equal("t_cydevan", frm.txtBDName.Text)
        Assert.True(frm.chkRunOnClientMachine.Checked)
        frm.txtBDName.Text = "t_cydevan_2"
        frm.btVELVOVOOk.PerformClick()

        Dim s = Saved()
        Assert.Equal("t_cydevan_2", s("DBName"))
        Assert.Equal("127.0.0.1;port=3308", s("IP"))
        Assert.Equal("True", s("NormalVelvovoIsLocal"))
        Assert.Equal("", s("ScanStoragePath"))
    End Sub

    <Fact>
    Public Sub PickersFillTheirFields()
        Dim frm = Start(Nothing)
        ' Each program in a folder of its own, so the dialog has one file to show.
        Dim Editor = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName, "editeur.exe")
        Dim Mailer = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName, "courriel.exe")
        File.WriteAllText(Editor, "")
        File.WriteAllText(Mailer, "")
        PickFile(frm.ofdFileBrowser, Editor)
        frm.btnTraitementDeTexte.PerformClick()
        PickFile(frm.ofdFileBrowser, Mailer)
        frm.btnCourriel.PerformClick()
        Assert.Equal(Editor, frm.txtTraitementDeTexte.Text)
        Assert.Equal(Mailer, frm.txtCourriel.Text)

        FillRequired(frm)
        frm.btVELVOVOOk.PerformClick()
        Assert.Equal(Mailer, Saved()("ApplicationCourriel"))
    End Sub

    <Fact>
    Public Sub CloseRefusedWithFocusOnEmptyRequiredField()
        Dim frm = Start(Nothing)
        FillRequired(frm)
        frm.txtUpdateIP.Text = ""
        OnModal(Sub(m) m.Close())
        frm.Close()

        Assert.False(frm.IsDisposed)
        Assert.Same(frm.tpUpdate, frm.dtcConfigs.SelectedTab)
        Assert.Same(frm.txtUpdateIP, frm.ActiveControl)
        Assert.False(File.Exists(mEvroren.g_SettingsFilePath))

        frm.txtUpdateIP.Text = "127.0.0.1"
        frm.Close()
        Assert.True(frm.IsDisposed)
    End Sub
End Class
