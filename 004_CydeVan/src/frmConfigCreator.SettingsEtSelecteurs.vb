' Sets up and runs a settings editor form that shows entries from the shared store g_Settings in
' text boxes and check boxes, tracks edits, and writes them back. Missing keys are first filled
' with defaults (CompleteSettings, or GenerateGSettings for a store that lacks them), and then
' AssignData and AssingDateDebug copy values into the controls. Edits never go straight to the
' store: the TextChanged and CheckedChanged handlers mirror each control into DictioValue, keyed
' by control Name. Only the Ok buttons copy DictioValue into g_Settings through UpdateSettings and
' then save, while Cancel simply closes the form.
Imports BelmeRen
Imports System.IO

Partial Public Class frmConfigCreator
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the main, lite and client-update fields from g_Settings. Every key read here must
    ''' already exist, which CompleteSettings provides, and only CQMain is guarded. Each Text
    ''' assignment that changes a value raises TextChanged, which also records that value in
    ''' DictioValue.
    ''' </summary>
    Private Sub AssignData()

        txtBDIP.Text = mDeltek.g_Settings("IP")
        txtBDUserName.Text = mDeltek.g_Settings("DBUserName")
        txtBDUserPass.Text = mDeltek.g_Settings("DBUserPass")
        txtBDName.Text = mDeltek.g_Settings("DBName")
        ' Boolean.Parse accepts only "True" or "False" (case-insensitive, surrounding spaces
        ' ignored), so any other stored text throws a FormatException here. The Boolean False
        ' default from CompleteSettings becomes "False" on implicit conversion, and the check box
        ' handler stores exactly these two strings.
        chkRunOnClientMachine.Checked = Boolean.Parse(mDeltek.g_Settings("NormalVelvovoIsLocal"))
        txtCQExe.Text = mDeltek.g_Settings("CQIntegration")
        txtCQPath.Text = mDeltek.g_Settings("CQIntegrationEnt")
        ' CQMain is the one key CompleteSettings does not add, so a store that has never been
        ' saved through UpdateSettings may lack it. The field then keeps its designer text.
        If mDeltek.g_Settings.ContainsKey("CQMain") Then txtCQMain.Text = mDeltek.g_Settings("CQMain")
        txtPWExe.Text = mDeltek.g_Settings("PolicyWorkPath")
        txtEntrepotScan.Text = mDeltek.g_Settings("ScanStoragePath")
        txtTraitementDeTexte.Text = mDeltek.g_Settings("TraitementTexte")
        txtCourriel.Text = mDeltek.g_Settings("ApplicationCourriel")

        txtLiteBDName.Text = mDeltek.g_Settings("VELVOVOLiteDBName")
        txtLiteBDPass.Text = mDeltek.g_Settings("VELVOVOLiteDBUserPass")
        txtLiteBDUser.Text = mDeltek.g_Settings("VELVOVOLiteDBUserName")
        txtLiteIP.Text = mDeltek.g_Settings("VELVOVOLiteIP")

        txtUpdateBDName.Text = mDeltek.g_Settings("ClientUpdateDbName")
        txtVelvovoLocation.Text = mDeltek.g_Settings("ClientUpdateInstallationFolder")
        txtUpdateIP.Text = mDeltek.g_Settings("ClientUpdatePublicIP")
        txtUpdateUser.Text = mDeltek.g_Settings("ClientUpdatePublicUserName")
        txtUpdateUserPass.Text = mDeltek.g_Settings("ClientUpdatePublicPass")
    End Sub

    ''' <summary>
    ''' Loads the repository, SSH and updater-generator fields. The UpdaterGenerator, CompiledFolder
    ''' and UpdatingFolder keys are not among those CompleteSettings adds, so the store must already
    ''' hold them before this runs.
    ''' </summary>
    Private Sub AssingDateDebug()
        txtSQLIP.Text = mDeltek.g_Settings("RepositoryMysqlIP")
        txtSQLUser.Text = mDeltek.g_Settings("RepositoryMysqlUserName")
        txtSQLUserPass.Text = mDeltek.g_Settings("RepositoryMySqlPassWord")
        txtSQLBDName.Text = mDeltek.g_Settings("RepositoryMysqlDatabaseName")
        txtSSHIP.Text = mDeltek.g_Settings("RepositorySSHIp")
        txtSSHPort.Text = mDeltek.g_Settings("RepositorySSHPort")
        txtSSHUserName.Text = mDeltek.g_Settings("RepositorySSHUserName")
        txtSSHUserPass.Text = mDeltek.g_Settings("RepositorySSHPasswords")
        txtSSHForwardIP.Text = mDeltek.g_Settings("RepositorySSHFowardIP")
        txtSSHForwardPort.Text = mDeltek.g_Settings("RepositorySSHFowardPort")

        txtUpdateGenIP.Text = mDeltek.g_Settings("UpdaterGeneratorIP")
        txtUpdateGenUserName.Text = mDeltek.g_Settings("UpdaterGeneratorDBUserName")
        txtUpdateGenUserPass.Text = mDeltek.g_Settings("UpdaterGeneratorDBUserPass")
        txtUpdateGenBDName.Text = mDeltek.g_Settings("UpdaterGeneratorDBName")
        txtFichierLocation.Text = mDeltek.g_Settings("CompiledFolder")
        txtZipLocation.Text = mDeltek.g_Settings("UpdatingFolder")
    End Sub

    ''' <summary>
    ''' Disables all three tab-level Cancel buttons together, which leaves Ok as the only button
    ''' that closes the form.
    ''' </summary>
    Private Sub DissabledCancel()
        btVELVOVOAnnuler.Enabled = False
        btLiteAnnuler.Enabled = False
        btUpdateAnnuler.Enabled = False
    End Sub

    ''' <summary>
    ''' Adds a default only for each key that is absent, so existing values are never overwritten
    ''' and repeated calls are harmless. AssignData depends on this having run first.
    ''' </summary>
    Private Sub CompleteSettings()

        If Not mDeltek.g_Settings.ContainsKey("IP") Then mDeltek.g_Settings.Add("IP", "")
        If Not mDeltek.g_Settings.ContainsKey("DBUserName") Then mDeltek.g_Settings.Add("DBUserName", "")
        If Not mDeltek.g_Settings.ContainsKey("DBUserPass") Then mDeltek.g_Settings.Add("DBUserPass", "")
        If Not mDeltek.g_Settings.ContainsKey("DBName") Then mDeltek.g_Settings.Add("DBName", "")
        ' Stored as a Boolean rather than a string. AssignData's Boolean.Parse still accepts it
        ' because the value converts to "False".
        If Not mDeltek.g_Settings.ContainsKey("NormalVelvovoIsLocal") Then mDeltek.g_Settings.Add("NormalVelvovoIsLocal", False)
        If Not mDeltek.g_Settings.ContainsKey("CQIntegration") Then mDeltek.g_Settings.Add("CQIntegration", "")
        ' The default is the intermediate temp folder with "CQ\" appended. For example, if that
        ' folder is "C:\Temp\", the default becomes "C:\Temp\CQ\". The folder value therefore
        ' needs a trailing separator.
        If Not mDeltek.g_Settings.ContainsKey("CQIntegrationEnt") Then mDeltek.g_Settings.Add("CQIntegrationEnt", mDeltek.g_FolderIntermediaireTemp + "CQ\")
        If Not mDeltek.g_Settings.ContainsKey("PolicyWorkPath") Then mDeltek.g_Settings.Add("PolicyWorkPath", "")
        If Not mDeltek.g_Settings.ContainsKey("ScanStoragePath") Then mDeltek.g_Settings.Add("ScanStoragePath", "")
        If Not mDeltek.g_Settings.ContainsKey("TraitementTexte") Then mDeltek.g_Settings.Add("TraitementTexte", "")
        ' When the key is missing, the fixed mail client path is used only if that file exists on
        ' this machine, and an empty string is stored otherwise. An existing value, even an empty
        ' one, is left as it is.
        If Not mDeltek.g_Settings.ContainsKey("ApplicationCourriel") Then
            If File.Exists("C:\Program Files (x86)\Windows Live\Mail\wlmail.exe") Then
                mDeltek.g_Settings.Add("ApplicationCourriel", "C:\Program Files (x86)\Windows Live\Mail\wlmail.exe")
            Else
                mDeltek.g_Settings.Add("ApplicationCourriel", "")
            End If
        End If
        If Not mDeltek.g_Settings.ContainsKey("VELVOVOLiteDBName") Then mDeltek.g_Settings.Add("VELVOVOLiteDBName", "")
        If Not mDeltek.g_Settings.ContainsKey("VELVOVOLiteDBUserPass") Then mDeltek.g_Settings.Add("VELVOVOLiteDBUserPass", "")
        If Not mDeltek.g_Settings.ContainsKey("VELVOVOLiteDBUserName") Then mDeltek.g_Settings.Add("VELVOVOLiteDBUserName", "")
        If Not mDeltek.g_Settings.ContainsKey("VELVOVOLiteIP") Then mDeltek.g_Settings.Add("VELVOVOLiteIP", "")
        If Not mDeltek.g_Settings.ContainsKey("VELVOVOLite") Then mDeltek.g_Settings.Add("VELVOVOLite", "0")
        If Not mDeltek.g_Settings.ContainsKey("CurrentDBName") Then mDeltek.g_Settings.Add("CurrentDBName", "")
        If Not mDeltek.g_Settings.ContainsKey("CurrentDBUserPass") Then mDeltek.g_Settings.Add("CurrentDBUserPass", "")
        If Not mDeltek.g_Settings.ContainsKey("CurrentDBUserName") Then mDeltek.g_Settings.Add("CurrentDBUserName", "")
        If Not mDeltek.g_Settings.ContainsKey("CurrentIP") Then mDeltek.g_Settings.Add("CurrentIP", "")
        If Not mDeltek.g_Settings.ContainsKey("ClientUpdateDbName") Then mDeltek.g_Settings.Add("ClientUpdateDbName", "")
        If Not mDeltek.g_Settings.ContainsKey("ClientUpdateInstallationFolder") Then mDeltek.g_Settings.Add("ClientUpdateInstallationFolder", "")
        If Not mDeltek.g_Settings.ContainsKey("ClientUpdatePublicIP") Then mDeltek.g_Settings.Add("ClientUpdatePublicIP", "")
        If Not mDeltek.g_Settings.ContainsKey("ClientUpdatePublicUserName") Then mDeltek.g_Settings.Add("ClientUpdatePublicUserName", "")
        If Not mDeltek.g_Settings.ContainsKey("ClientUpdatePublicPass") Then mDeltek.g_Settings.Add("ClientUpdatePublicPass", "")

        ' These repository and SSH defaults are loaded into the debug fields by AssingDateDebug.
        ' UpdateSettings writes them back only while the SSH tab is present.
        If Not mDeltek.g_Settings.ContainsKey("RepositoryMysqlIP") Then mDeltek.g_Settings.Add("RepositoryMysqlIP", "127.0.0.1;port=")
        If Not mDeltek.g_Settings.ContainsKey("RepositoryMysqlUserName") Then mDeltek.g_Settings.Add("RepositoryMysqlUserName", "repouser")
        If Not mDeltek.g_Settings.ContainsKey("RepositoryMySqlPassWord") Then mDeltek.g_Settings.Add("RepositoryMySqlPassWord", "<mysql-password>")
        If Not mDeltek.g_Settings.ContainsKey("RepositoryMysqlDatabaseName") Then mDeltek.g_Settings.Add("RepositoryMysqlDatabaseName", "DeltekRepository")
        If Not mDeltek.g_Settings.ContainsKey("RepositorySSHIp") Then mDeltek.g_Settings.Add("RepositorySSHIp", "repository.example")
        If Not mDeltek.g_Settings.ContainsKey("RepositorySSHUserName") Then mDeltek.g_Settings.Add("RepositorySSHUserName", "repouser")
        If Not mDeltek.g_Settings.ContainsKey("RepositorySSHPasswords") Then mDeltek.g_Settings.Add("RepositorySSHPasswords", "<ssh-password>")
        If Not mDeltek.g_Settings.ContainsKey("RepositorySSHPort") Then mDeltek.g_Settings.Add("RepositorySSHPort", "22")
        If Not mDeltek.g_Settings.ContainsKey("RepositorySSHForwardLocalPort") Then mDeltek.g_Settings.Add("RepositorySSHForwardLocalPort", "3306")
        If Not mDeltek.g_Settings.ContainsKey("RepositorySSHFowardIP") Then mDeltek.g_Settings.Add("RepositorySSHFowardIP", "192.168.111.85")
        If Not mDeltek.g_Settings.ContainsKey("RepositorySSHFowardPort") Then mDeltek.g_Settings.Add("RepositorySSHFowardPort", "3306")

    End Sub

    ''' <summary>
    ''' Seeds one DictioValue entry per control that UpdateSettings reads outside the SSH block. A
    ''' field whose text never changes raises no TextChanged, so without this seed it would have no
    ''' entry to read back.
    ''' </summary>
    Private Sub GenerateDictionary()
        DictioValue.Add(txtBDIP.Name, "")
        DictioValue.Add(txtBDName.Name, "")
        DictioValue.Add(txtBDUserName.Name, "")
        DictioValue.Add(txtBDUserPass.Name, "")
        ' The seed is the same "False" string the check box handler writes, so the setting
        ' round-trips through Boolean.Parse.
        DictioValue.Add(chkRunOnClientMachine.Name, "False")
        DictioValue.Add(txtCQExe.Name, "")
        DictioValue.Add(txtCQPath.Name, "")
        DictioValue.Add(txtCQMain.Name, "")
        DictioValue.Add(txtEntrepotScan.Name, "")
        DictioValue.Add(txtTraitementDeTexte.Name, "")
        DictioValue.Add(txtLiteBDName.Name, "")
        DictioValue.Add(txtLiteBDPass.Name, "")
        DictioValue.Add(txtLiteBDUser.Name, "")
        DictioValue.Add(txtLiteIP.Name, "")
        DictioValue.Add(txtPWExe.Name, "")
        DictioValue.Add(txtUpdateBDName.Name, "")
        DictioValue.Add(txtVelvovoLocation.Name, "")
        DictioValue.Add(txtUpdateIP.Name, "")
        DictioValue.Add(txtUpdateUser.Name, "")
        DictioValue.Add(txtUpdateUserPass.Name, "")
        DictioValue.Add(txtCourriel.Name, "")
    End Sub

    ''' <summary>
    ''' Binds each label's BackColor to the BackColor of the tab page that holds it. Changing a
    ''' page's colour then recolours its labels without touching each one.
    ''' </summary>
    Private Sub SetDatabindings()
        ' Labels on the main tab follow tpVELVOVO.
        lblBDIP.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblBDName.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblCQExe.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblCQPath.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblDBUserName.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblDBUserPass.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblPWExe.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblRunOnClientMachine.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")
        lblTraitementDeTexte.DataBindings.Add("BackColor", tpVELVOVO, "Backcolor")

        ' Labels on the lite tab follow tpLite, and those below follow tpUpdate.
        lblLiteBDName.DataBindings.Add("BackColor", tpLite, "Backcolor")
        lblLiteBDUser.DataBindings.Add("BackColor", tpLite, "Backcolor")
        lblLiteBDUserPass.DataBindings.Add("BackColor", tpLite, "Backcolor")
        lblLiteIP.DataBindings.Add("BackColor", tpLite, "Backcolor")

        lblUpdateBDName.DataBindings.Add("BackColor", tpUpdate, "Backcolor")
        lblUpdateIP.DataBindings.Add("BackColor", tpUpdate, "Backcolor")
        lblUpdatePath.DataBindings.Add("BackColor", tpUpdate, "Backcolor")
        lblUpdateUser.DataBindings.Add("BackColor", tpUpdate, "Backcolor")
        lblUpdateUserPass.DataBindings.Add("BackColor", tpUpdate, "Backcolor")
    End Sub

    ''' <summary>
    ''' Unlike CompleteSettings, nothing here checks for existing keys before each Add, so this is
    ''' meant for filling a store that does not yet hold them. It also adds login keys (last user,
    ''' RememberMe, AutoLogin) that CompleteSettings never supplies.
    ''' </summary>
    Private Sub GenerateGSettings()
        mDeltek.g_Settings.Add("Version", "1.6.71.13254")
        mDeltek.g_Settings.Add("DernierUtilisateur", "")
        mDeltek.g_Settings.Add("UserPass", "")
        mDeltek.g_Settings.Add("RememberMe", "1")
        mDeltek.g_Settings.Add("AutoLogin", "0")
        ' The store receives a Boolean here and a number for "VELVOVOLite", whereas CompleteSettings
        ' adds "VELVOVOLite" as the string "0".
        mDeltek.g_Settings.Add("NormalVelvovoIsLocal", False)
        mDeltek.g_Settings.Add("IP", "")
        mDeltek.g_Settings.Add("DBUserName", "")
        mDeltek.g_Settings.Add("DBUserPass", "")
        mDeltek.g_Settings.Add("DBName", "")
        mDeltek.g_Settings.Add("CQIntegration", "")
        mDeltek.g_Settings.Add("CQIntegrationEnt", "")
        mDeltek.g_Settings.Add("PolicyWorkPath", "")
        mDeltek.g_Settings.Add("ScanStoragePath", "")
        mDeltek.g_Settings.Add("TraitementTexte", "")
        mDeltek.g_Settings.Add("ApplicationCourriel", "")
        mDeltek.g_Settings.Add("VELVOVOLiteIP", "")
        mDeltek.g_Settings.Add("VELVOVOLiteDBUserName", "")
        mDeltek.g_Settings.Add("VELVOVOLiteDBUserPass", "")
        mDeltek.g_Settings.Add("VELVOVOLiteDBName", "")
        mDeltek.g_Settings.Add("VELVOVOLite", 0)
        mDeltek.g_Settings.Add("CurrentIP", "")
        mDeltek.g_Settings.Add("CurrentDBUserName", "")
        mDeltek.g_Settings.Add("CurrentDBUserPass", "")
        mDeltek.g_Settings.Add("CurrentDBName", "")
        mDeltek.g_Settings.Add("ClientUpdatePublicIP", "")
        mDeltek.g_Settings.Add("ClientUpdatePublicUserName", "")
        mDeltek.g_Settings.Add("ClientUpdatePublicPass", "")
        mDeltek.g_Settings.Add("ClientUpdateDbName", "")
        mDeltek.g_Settings.Add("ClientUpdateInstallationFolder", "")
    End Sub

#Region "CQ"
    ''' <summary>
    ''' Opens the file dialog at the current path when the field has text, or with no file name when
    ''' it is blank. This pre-fill and read-back pattern is repeated by each file-browse button
    ''' below.
    ''' </summary>
    Private Sub btCQexe_Click(sender As System.Object, e As System.EventArgs) Handles btCQexe.Click
        If txtCQExe.Text.Trim <> "" Then
            ofdFileBrowser.FileName = txtCQExe.Text.Trim
        Else
            ofdFileBrowser.FileName = ""
        End If

        ' The dialog result is not checked, so the field takes whatever FileName holds after the
        ' dialog closes, whether the user confirmed or cancelled.
        ofdFileBrowser.ShowDialog()

        ' Writing the field raises TextChanged, which updates DictioValue and re-evaluates the Ok
        ' buttons.
        txtCQExe.Text = ofdFileBrowser.FileName

    End Sub

    Private Sub btPWExe_Click(sender As System.Object, e As System.EventArgs) Handles btPWExe.Click
        If txtPWExe.Text.Trim <> "" Then
            ofdFileBrowser.FileName = txtPWExe.Text.Trim
        Else
            ofdFileBrowser.FileName = ""
        End If

        ofdFileBrowser.ShowDialog()

        txtPWExe.Text = ofdFileBrowser.FileName
    End Sub

    Private Sub btnTraitementDeTexte_Click(sender As System.Object, e As System.EventArgs) Handles btnTraitementDeTexte.Click
        If txtTraitementDeTexte.Text.Trim <> "" Then
            ofdFileBrowser.FileName = txtTraitementDeTexte.Text.Trim
        Else
            ofdFileBrowser.FileName = ""
        End If

        ofdFileBrowser.ShowDialog()

        txtTraitementDeTexte.Text = ofdFileBrowser.FileName
    End Sub

    Private Sub btnCourriel_Click(sender As System.Object, e As System.EventArgs) Handles btnCourriel.Click
        If txtCourriel.Text.Trim <> "" Then
            ofdFileBrowser.FileName = txtCourriel.Text.Trim
        Else
            ofdFileBrowser.FileName = ""
        End If

        ofdFileBrowser.ShowDialog()

        txtCourriel.Text = ofdFileBrowser.FileName
    End Sub

    ''' <summary>
    ''' This is the folder variant of the pattern: SelectedPath is pre-filled and copied back the
    ''' same way, and the folder-browse buttons below follow it.
    ''' </summary>
    Private Sub btCQPath_Click(sender As System.Object, e As System.EventArgs) Handles btCQPath.Click
        If txtCQPath.Text.Trim <> "" Then
            ' The emptiness test trims the text, but the untrimmed text is what goes to
            ' SelectedPath.
            fbdBrowser.SelectedPath = txtCQPath.Text
        Else
            fbdBrowser.SelectedPath = ""
        End If

        fbdBrowser.ShowDialog()

        txtCQPath.Text = fbdBrowser.SelectedPath
    End Sub

    Private Sub btCQMain_Click(sender As System.Object, e As System.EventArgs) Handles btCQMain.Click
        If txtCQMain.Text.Trim <> "" Then
            ofdFileBrowser.FileName = txtCQMain.Text.Trim
        Else
            ofdFileBrowser.FileName = ""
        End If

        ofdFileBrowser.ShowDialog()

        txtCQMain.Text = ofdFileBrowser.FileName
    End Sub
#End Region


    Private Sub btVelvovoLocation_Click(sender As System.Object, e As System.EventArgs) Handles btVelvovoLocation.Click
        If txtVelvovoLocation.Text.Trim <> "" Then
            fbdBrowser.SelectedPath = txtVelvovoLocation.Text
        Else
            fbdBrowser.SelectedPath = ""
        End If

        fbdBrowser.ShowDialog()

        txtVelvovoLocation.Text = fbdBrowser.SelectedPath
    End Sub

    Private Sub btFileLocation_Click(sender As System.Object, e As System.EventArgs) Handles btFileLocation.Click
        If txtFichierLocation.Text.Trim <> "" Then
            fbdBrowser.SelectedPath = txtFichierLocation.Text
        Else
            fbdBrowser.SelectedPath = ""
        End If

        fbdBrowser.ShowDialog()

        txtFichierLocation.Text = fbdBrowser.SelectedPath
    End Sub

    Private Sub btZipLocation_Click(sender As System.Object, e As System.EventArgs) Handles btZipLocation.Click
        If txtZipLocation.Text.Trim <> "" Then
            fbdBrowser.SelectedPath = txtZipLocation.Text
        Else
            fbdBrowser.SelectedPath = ""
        End If

        fbdBrowser.ShowDialog()

        txtZipLocation.Text = fbdBrowser.SelectedPath
    End Sub

    Private Sub btnEntrepotScan_Click(sender As Object, e As EventArgs) Handles btnEntrepotScan.Click
        If txtEntrepotScan.Text.Trim <> "" Then
            fbdBrowser.SelectedPath = txtEntrepotScan.Text
        Else
            fbdBrowser.SelectedPath = ""
        End If

        fbdBrowser.ShowDialog()

        txtEntrepotScan.Text = fbdBrowser.SelectedPath
    End Sub

    ''' <summary>
    ''' Copies the edited values from DictioValue back into g_Settings under the setting names
    ''' AssignData read. This is the only place edits reach the store, so it must run before
    ''' g_Settings_Save.
    ''' </summary>
    Private Sub UpdateSettings()
        mDeltek.g_Settings("IP") = DictioValue(txtBDIP.Name)
        mDeltek.g_Settings("DBUserName") = DictioValue(txtBDUserName.Name)
        mDeltek.g_Settings("DBUserPass") = DictioValue(txtBDUserPass.Name)
        mDeltek.g_Settings("DBName") = DictioValue(txtBDName.Name)
        ' DictioValue holds "False" from GenerateDictionary until CheckedChanged fires; setting
        ' Checked to the value it already has in AssignData does not raise the event.
        mDeltek.g_Settings("NormalVelvovoIsLocal") = DictioValue(chkRunOnClientMachine.Name)
        mDeltek.g_Settings("CQIntegration") = DictioValue(txtCQExe.Name)
        mDeltek.g_Settings("CQIntegrationEnt") = DictioValue(txtCQPath.Name)
        ' CQMain is written back here even though AssignData loads it only when the key exists.
        mDeltek.g_Settings("CQMain") = DictioValue(txtCQMain.Name)
        mDeltek.g_Settings("PolicyWorkPath") = DictioValue(txtPWExe.Name)
        mDeltek.g_Settings("ScanStoragePath") = DictioValue(txtEntrepotScan.Name)
        mDeltek.g_Settings("TraitementTexte") = DictioValue(txtTraitementDeTexte.Name)
        mDeltek.g_Settings("ApplicationCourriel") = DictioValue(txtCourriel.Name)

        mDeltek.g_Settings("VELVOVOLiteIP") = DictioValue(txtLiteIP.Name)
        mDeltek.g_Settings("VELVOVOLiteDBUserName") = DictioValue(txtLiteBDUser.Name)
        mDeltek.g_Settings("VELVOVOLiteDBUserPass") = DictioValue(txtLiteBDPass.Name)
        mDeltek.g_Settings("VELVOVOLiteDBName") = DictioValue(txtLiteBDName.Name)

        mDeltek.g_Settings("ClientUpdatePublicIP") = DictioValue(txtUpdateIP.Name)
        mDeltek.g_Settings("ClientUpdatePublicUserName") = DictioValue(txtUpdateUser.Name)
        mDeltek.g_Settings("ClientUpdatePublicPass") = DictioValue(txtUpdateUserPass.Name)
        mDeltek.g_Settings("ClientUpdateDbName") = DictioValue(txtUpdateBDName.Name)
        mDeltek.g_Settings("ClientUpdateInstallationFolder") = DictioValue(txtVelvovoLocation.Name)

        ' SSH values are written only when the SSH page exists and is still in the tab control. If
        ' the page has been removed, the stored SSH settings stay as loaded and the SSH
        ' DictioValue keys, which GenerateDictionary does not seed, are never read.
        If tpSSH IsNot Nothing Then
            If dtcConfigs.TabPages.Contains(tpSSH) Then
                mDeltek.g_Settings("RepositorySSHIp") = DictioValue(txtSSHIP.Name)
                mDeltek.g_Settings("RepositorySSHPort") = DictioValue(txtSSHPort.Name)
                mDeltek.g_Settings("RepositorySSHUserName") = DictioValue(txtSSHUserName.Name)
                mDeltek.g_Settings("RepositorySSHPasswords") = DictioValue(txtSSHUserPass.Name)
                mDeltek.g_Settings("RepositorySSHFowardIP") = DictioValue(txtSSHForwardIP.Name)
                mDeltek.g_Settings("RepositorySSHFowardPort") = DictioValue(txtSSHForwardPort.Name)
            End If

        End If
    End Sub

#Region "Bouttons"
    ''' <summary>
    ''' The three tab-level Ok buttons always share one enabled state, so saving is possible from
    ''' any tab or from none.
    ''' </summary>
    Private Sub SetEnableOk(ByVal enable As Boolean)
        btVELVOVOOk.Enabled = enable
        btLiteOk.Enabled = enable
        btUpdateOk.Enabled = enable
    End Sub

    ''' <summary>
    ''' True when every field GiveFocus checks holds text.
    ''' </summary>
    Private Function RequiredFilled() As Boolean
        ' Lite, CQ and path fields are optional here. For example, if every listed field is filled
        ' except txtUpdateUser, which holds only spaces, Trim yields "" and the result is False.
        Return {txtBDIP, txtBDUserName, txtBDUserPass, txtBDName, txtUpdateBDName, txtUpdateIP, txtVelvovoLocation, txtUpdateUser, txtUpdateUserPass}.All(Function(t) t.Text.Trim <> "")
    End Function

    ''' <summary>
    ''' One handler serves every text field on the form, including the debug fields that
    ''' UpdateSettings never reads back.
    ''' </summary>
    Private Sub txtBDIP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBDIP.TextChanged, txtBDName.TextChanged, txtBDUserName.TextChanged, txtBDUserPass.TextChanged, txtCQExe.TextChanged, txtCQPath.TextChanged, txtVelvovoLocation.TextChanged, txtLiteBDName.TextChanged, txtLiteBDPass.TextChanged, txtLiteBDUser.TextChanged, txtLiteIP.TextChanged, txtPWExe.TextChanged, txtSQLBDName.TextChanged, txtSQLIP.TextChanged, txtSQLUser.TextChanged, txtSQLUserPass.TextChanged, txtSSHIP.TextChanged, txtSSHUserName.TextChanged, txtSSHUserPass.TextChanged, txtUpdateBDName.TextChanged, txtUpdateIP.TextChanged, txtUpdateUser.TextChanged, txtUpdateUserPass.TextChanged, txtCourriel.TextChanged, txtFichierLocation.TextChanged, txtUpdateGenBDName.TextChanged, txtUpdateGenIP.TextChanged, txtUpdateGenUserName.TextChanged, txtUpdateGenUserPass.TextChanged, txtZipLocation.TextChanged, txtSSHForwardIP.TextChanged, txtSSHForwardPort.TextChanged, txtSSHPort.TextChanged, txtEntrepotScan.TextChanged, txtCQMain.TextChanged, txtTraitementDeTexte.TextChanged
        ' Every control wired to this handler must be an EvrorenTextbox, or the cast fails. The
        ' control Name is the DictioValue key that UpdateSettings reads, so a renamed control
        ' breaks the mapping.
        DictioValue(DirectCast(sender, EvrorenTextbox).Name) = DirectCast(sender, EvrorenTextbox).Text
        ' Required fields are re-checked on every keystroke, so clearing any of the nine fields
        ' disables all three Ok buttons at once.
        SetEnableOk(RequiredFilled())
    End Sub

    ''' <summary>
    ''' Mirrors the check box into DictioValue as a string, so UpdateSettings stores text rather
    ''' than a Boolean.
    ''' </summary>
    Private Sub chkRunOnClientMachine_CheckedChanged(sender As Object, e As EventArgs) Handles chkRunOnClientMachine.CheckedChanged
        Dim chk As EvrorenCheckBox = sender
        ' Only the exact strings "True" and "False" are written, both of which Boolean.Parse in
        ' AssignData accepts on the next load.
        DictioValue(chk.Name) = IIf(chk.Checked = True, "True", "False")
    End Sub

    ''' <summary>
    ''' Closes without calling UpdateSettings or saving, so every edit held in DictioValue is
    ''' discarded and g_Settings keeps the values it had when the form opened.
    ''' </summary>
    Private Sub btVELVOVOAnnuler_Click(sender As System.Object, e As System.EventArgs) Handles btVELVOVOAnnuler.Click, btLiteAnnuler.Click, btUpdateAnnuler.Click
        Close()
    End Sub

    ''' <summary>
    ''' Shared by all three Ok buttons, and it saves fields from every tab, not just the tab whose
    ''' button was pressed.
    ''' </summary>
    Private Sub btVELVOVOOk_Click(sender As System.Object, e As System.EventArgs) Handles btVELVOVOOk.Click, btLiteOk.Click, btUpdateOk.Click
        ' UpdateSettings must come before the save, because g_Settings holds the old values until
        ' then. Close comes last so that the save has finished before the form goes away.
        UpdateSettings()
        mDeltek.g_Settings_Save()
        Close()
    End Sub
#End Region


End Class
