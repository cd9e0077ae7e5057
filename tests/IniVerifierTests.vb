Imports System.Windows.Forms
Imports IniVerifierUpdater

''' <summary>frmNewIni and IniVerifier.UpdateIni over EvrorenPublic.ChangementIni.</summary>
Public Class IniVerifierTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards. Capturing the path
    ''' here and restoring it in Dispose undoes the temporary path each test sets.
    ''' </summary>
    Private ReadOnly SavedPath As String = mEvroren.g_SettingsFilePath

    Public Sub Dispose() Implements IDisposable.Dispose
        mEvroren.g_SettingsFilePath = SavedPath
    End Sub

    ''' <summary>A control of the form by its designer name.</summary>
    Private Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal Name As String) As T
        ' Controls(Name) searches only the form's direct children, so this helper finds only
        ' controls placed directly on the form.
        Return CType(frm.Controls(Name), T)
    End Function

    ''' <summary>Opens frmNewIni and selects BDName; returns the form.</summary>
    Private Shared Function OpenOn(ByVal BDName As String) As frmNewIni
        Dim frm As New frmNewIni
        frm.Show()
        Dim cb = Ctl(Of ComboBox)(frm, "cbName")
        ' FindStringExact returns -1 when the name is not listed, which leaves nothing selected.
        ' Later reads of the text boxes would then not show the saved entry.
        cb.SelectedIndex = cb.FindStringExact(BDName)
        Return frm
    End Function

    ''' <summary>A fresh database, its settings in a temporary file, and no ChangementIni row for it.</summary>
    Private Shared Function Prepare(ByVal Name As String) As cConnectDatabase
        Dim cn = SchemaDb.Create(Name)
        ' The file sits in a GUID folder that is never created here. NoRowOrNoServerLeavesSettings
        ' relies on that to show nothing was written.
        mEvroren.g_SettingsFilePath = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString, "Settings.ini")
        ' Removes ChangementIni rows left by earlier runs, which UpdateIni would otherwise apply
        ' to this database.
        cn.ExecuteNonQueryDistant("DELETE FROM EvrorenPublic.ChangementIni WHERE BDName = '" & Name & "'")
        Return cn
    End Function

    <Fact>
    Public Sub NewEntrySavedReopenedDecryptedChanged()
        Dim cn = Prepare("t_ini_p1")
        Dim frm As New frmNewIni
        frm.Show()
        Ctl(Of Button)(frm, "btAddNew").PerformClick()
        Ctl(Of TextBox)(frm, "txtBDName").Text = "t_ini_p1"
        ' The values contain a semicolon, a quote and a backslash. They must come back unchanged
        ' after being saved and reopened.
        Ctl(Of TextBox)(frm, "txtIP").Text = "10.0.0.5;port=3308"
        Ctl(Of TextBox)(frm, "txtUser").Text = "util'p1"
        Ctl(Of TextBox)(frm, "txtPwd").Text = "secret\p1"
        Ctl(Of Button)(frm, "btSave").PerformClick()
        frm.Close()
        ' Saving a new entry from the form writes no ChangementIni row.
        Assert.Null(cn.GetDataScalar("SELECT BDName FROM EvrorenPublic.ChangementIni WHERE BDUser = 'util''p1'"))

        frm = OpenOn("t_ini_p1")
        Assert.Equal("10.0.0.5;port=3308", Ctl(Of TextBox)(frm, "txtIP").Text)
        Assert.Equal("util'p1", Ctl(Of TextBox)(frm, "txtUser").Text)
        Assert.Equal("secret\p1", Ctl(Of TextBox)(frm, "txtPwd").Text)
        ' An emptied user name must be saved as empty rather than keeping the old value.
        Ctl(Of TextBox)(frm, "txtUser").Text = ""
        Ctl(Of TextBox)(frm, "txtPwd").Text = "autre"
        Ctl(Of Button)(frm, "btSave").PerformClick()
        frm.Close()

        frm = OpenOn("t_ini_p1")
        Assert.Equal("", Ctl(Of TextBox)(frm, "txtUser").Text)
        Assert.Equal("autre", Ctl(Of TextBox)(frm, "txtPwd").Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub UpdateIniMovesSettingsToSavedDetails_NullLeavesValue()
        Dim cn = Prepare("t_ini_p2")
        Dim ID = cn.Insert("EvrorenPublic.ChangementIni", New Dictionary(Of String, String) From {{"BDName", "t_ini_p2"}, {"BDIP", "localhost;port=3308"}})
        ' Only BDUser is encrypted with AES, keyed by the SHA2 of this row's cipher key. The
        ' password column stays NULL.
        cn.ExecuteNonQueryDistant(String.Format("UPDATE EvrorenPublic.ChangementIni SET BDUser = AES_ENCRYPT('nouveau',SHA2('{0}',512)) WHERE PKChangementIni = {1}",
                                                EvrorenForm.getCipheringKey(ID), ID))

        IniVerifier.UpdateIni()

        ' Clears the in-memory settings and reloads them from the file, so the assertions see what
        ' UpdateIni wrote, not what it left in memory.
        mEvroren.g_Settings.Clear()
        mEvroren.g_LoadSettings(True, False)
        Assert.Equal("localhost;port=3308", mEvroren.g_Settings("CurrentIP"))
        Assert.Equal("localhost;port=3308", mEvroren.g_Settings("IP"))
        Assert.Equal("nouveau", mEvroren.g_Settings("CurrentDBUserName"))
        Assert.Equal("nouveau", mEvroren.g_Settings("DBUserName"))
        ' A NULL password in ChangementIni leaves the current password as it was and adds no
        ' DBUserPass key.
        Assert.Equal(TestDb.Password, mEvroren.g_Settings("CurrentDBUserPass"))
        Assert.False(mEvroren.g_Settings.ContainsKey("DBUserPass"))
    End Sub

    <Fact>
    Public Sub NoRowOrNoServerLeavesSettings()
        Prepare("t_ini_norow")
        ' Runs with no ChangementIni row for the database.
        IniVerifier.UpdateIni()
        ' Points the current IP at port 1, where no server answers, so the second UpdateIni cannot
        ' connect.
        mEvroren.g_Settings("CurrentIP") = "127.0.0.1;port=1"
        IniVerifier.UpdateIni()
        ' Neither call wrote the settings file, and the user name loaded for the test stays.
        Assert.False(File.Exists(mEvroren.g_SettingsFilePath))
        Assert.Equal(TestDb.User, mEvroren.g_Settings("CurrentDBUserName"))
    End Sub
End Class
