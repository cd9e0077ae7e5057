' Form for entering the application's settings, split across tab pages. The constructor creates
' the key/value dictionary and, before the designer builds the controls, records whether settings
' already exist. Load hides two tab pages, binds and fills the fields, then enables OK according
' to the required fields. The form cannot be closed while OK is disabled; instead the first empty
' required field gets focus.
Partial Public Class frmConfigCreator
    Inherits System.Windows.Forms.Form

    Public Sub New()

        DictioValue = New Dictionary(Of String, String)
        ' FileExist is fixed here, before Load runs, and later decides whether existing settings
        ' are loaded or defaults are generated.
        FileExist = BelmeRen.mEvroren.g_Settings.Count > 0
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmConfigCreator_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The OK button's enabled state is the only signal that required fields are filled, so any
        ' close attempt is refused while it is off.
        If Not btVELVOVOOk.Enabled Then
            e.Cancel = True
            MsgBox("Assurez-vous d'avoir complété les champs necessaire")
            GiveFocus()
        End If

    End Sub

    ''' <summary>
    ''' Fields are checked in a fixed order, tpVELVOVO fields first and then tpUpdate fields, and
    ''' only the first one that is empty after trimming gets focus; if none is empty nothing
    ''' changes.
    ''' </summary>
    Private Sub GiveFocus()
        If txtBDIP.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpVELVOVO
            txtBDIP.Focus()
        ElseIf txtBDUserName.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpVELVOVO
            txtBDUserName.Focus()

        ElseIf txtBDUserPass.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpVELVOVO
            txtBDUserPass.Focus()

        ElseIf txtBDName.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpVELVOVO
            txtBDName.Focus()

        ElseIf txtUpdateBDName.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpUpdate
            txtUpdateBDName.Focus()

        ElseIf txtUpdateIP.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpUpdate
            txtUpdateIP.Focus()

        ElseIf txtVelvovoLocation.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpUpdate
            txtVelvovoLocation.Focus()

        ElseIf txtUpdateUser.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpUpdate
            txtUpdateUser.Focus()

        ElseIf txtUpdateUserPass.Text.Trim = "" Then
            dtcConfigs.SelectedTab = tpUpdate
            txtUpdateUserPass.Focus()
        End If
    End Sub

    Private Sub ChangePassChar(ReplacedChar As String)

        txtBDIP.PasswordChar = ReplacedChar
        txtBDUserName.PasswordChar = ReplacedChar
        txtBDUserPass.PasswordChar = ReplacedChar
        txtLiteIP.PasswordChar = ReplacedChar
        txtLiteBDUser.PasswordChar = ReplacedChar
        txtLiteBDPass.PasswordChar = ReplacedChar
        txtUpdateIP.PasswordChar = ReplacedChar
        txtUpdateUser.PasswordChar = ReplacedChar
        txtUpdateUserPass.PasswordChar = ReplacedChar

    End Sub

    Private Sub frmConfigCreator_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' tpSSH keeps a reference to the page before it is taken out of the tab control.
        tpSSH = tpRepository
        dtcConfigs.TabPages.Remove(tpRepository)
        dtcConfigs.TabPages.Remove(tpUpdaterGen)

        SetDatabindings()
        GenerateDictionary()

        If FileExist Then
            CompleteSettings()

        Else
            txtCQPath.Text = BelmeRen.mEvroren.g_FolderIntermediaireTemp & "CQ\"
            GenerateGSettings()
            DissabledCancel()

        End If

        AssignData()
        ' Runs after the fields are populated so OK reflects their actual contents.
        SetEnableOk(RequiredFilled())

        lblVersion.Text = "v. " & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Sub

End Class
