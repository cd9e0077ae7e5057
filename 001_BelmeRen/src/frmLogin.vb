Imports Keys = System.Windows.Forms.Keys
Imports MySql.Data.MySqlClient

Public Class frmLogin
    ''' <summary>
    ''' Rows bound to cbCabinets, displayed by NomCourtFR and valued by ID; the constructor reads
    ''' only the row count to decide whether the picker is shown.
    ''' </summary>
    Private arrCabinets As cEvrorenDataTable
    Private m_LogUser As Boolean
    Private m_SaveUser As Boolean
    ''' <summary>
    ''' Failed-attempt counter starting at 1; AddTry compares it with MaxNumberOfTries, so the fifth
    ''' wrong attempt ends the dialog.
    ''' </summary>
    Private NumberOfTries As Integer = 1
    Private MaxNumberOfTries As Integer = 5
    Private m_TypeEmployer As String
    ''' <summary>
    ''' Set when the matched employee row has CurrentlyLoggedIn nonzero; LoadUser then releases
    ''' FicheClient rows still held by that employee.
    ''' </summary>
    Private HisCleanUser As Boolean = False
    ''' <summary>
    ''' Filled once in Load with keys 2 to 7, the keys Message looks up; Dictionary.Add would throw
    ''' on a second fill.
    ''' </summary>
    Private DictioMessage As New Generic.Dictionary(Of Integer, String)
    Private UserName As String
    Private Password As String
    Private user As cEmployee

    Private ForUserOverload As Boolean = False
    ''' <summary>
    ''' Set in Shown when a recent ClientLogin entry has already loaded the employee, so
    ''' CheckValidity skips the credential query.
    ''' </summary>
    Private userLoaded As Boolean = False
    ''' <summary>
    ''' Appended as-is after the TypeEmployer filter in every credential query, so it must start
    ''' with a connector such as AND.
    ''' </summary>
    Private WhereExtra As String

    ''' <summary>
    ''' Holds the loaded employee after a successful login and Nothing after Cancel_Click.
    ''' </summary>
    Public ReadOnly Property GetUser As cEmployee
        Get
            Return user
        End Get
    End Property

    ''' <summary>
    ''' Write last user connect to g setting after trasform it to Hash512 sha
    ''' </summary>
    ''' <param name="Cabinets">List of Cabinet to select</param>
    ''' <param name="TypeEmployer">Separated by ','</param>
    ''' <param name="SaveUser">Use g setting</param>
    ''' <param name="LogUser">Update Dernierconnexion CurrentlyLoggedIn EmployerLog Employer Hystory DB</param>
    ''' <param name="username">Disable display of <paramref name="Cabinets"/> and try to connec by autoLogin</param>
    ''' <param name="pasword">Disable display of <paramref name="Cabinets"/> and try to connec by autoLogin</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef Cabinets As cEvrorenDataTable, ByVal TypeEmployer As String, ByVal SaveUser As Boolean, Optional ByVal LogUser As Boolean = False, Optional ByVal username As String = "", Optional ByVal pasword As String = "", Optional forUserOverload As Boolean = False,
                   Optional LightVersion As Boolean = False, Optional ExtraWhere As String = "")
        WhereExtra = ExtraWhere
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_LogUser = LogUser
        m_SaveUser = SaveUser
        m_TypeEmployer = TypeEmployer
        arrCabinets = Cabinets
        ' The stored RememberMe setting is a "True"/"False" string (see CheckValidity) that is
        ' converted implicitly; the 1 or 0 result becomes the Boolean Checked value.
        chkRememberMe.Checked = If(g_Settings.ContainsKey("RememberMe") AndAlso g_Settings("RememberMe"), 1, 0)
        ' Any nonzero row count binds the combo; with zero rows it stays unbound.
        If arrCabinets.Rows.Count Then
            ' A single cabinet is still bound and selected at index 0, but the picker and its
            ' label are hidden because there is no choice to make.
            If arrCabinets.Rows.Count = 1 Then
                cbCabinets.Hide()
                lblCabinet.Hide()
                cbCabinets.DataSource = arrCabinets
                cbCabinets.DisplayMember = "NomCourtFR"
                cbCabinets.ValueMember = "ID"
                cbCabinets.SelectedIndex = 0
            Else
                cbCabinets.DataSource = arrCabinets
                cbCabinets.DisplayMember = "NomCourtFR"
                cbCabinets.ValueMember = "ID"
            End If

        End If

        If LightVersion Then
            ' The light variant shrinks the form to its minimum size and hides the update browser.
            Me.Size = Me.MinimumSize
            wbUpdate.Hide()
        End If
        UserName = username
        Password = pasword
        ForUserOverload = forUserOverload
        Dim currentversion As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()
        lblVersion.Text = "v. " & currentversion

    End Sub

    Private Sub frmLoginUserPass_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadDictionary()
        ' Shown runs after Load, so the dictionary is ready before Shown can trigger OK_Click.
        Me.wbUpdate.Navigate(String.Format("http://updates.example/quoi-de-neuf.php?CurrentVersion={0}", Application.ProductVersion))

    End Sub


    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' Empty fields only move focus; validation runs once both boxes hold text.
        If txtUser.Text.ToString = "" Then
            txtUser.Focus()
        ElseIf txtPassword.Text.ToString = "" Then
            txtPassword.Focus()
        Else
            ' The last user code is saved before validation, so a failed attempt still prefills it
            ' next time through Shown.
            If m_SaveUser AndAlso chkRememberMe.Checked Then g_Settings("DernierUtilisateur") = txtUser.Text
            Me.CheckValidity()
        End If

    End Sub

    Private Sub CheckValidity()

        ' Pre-authenticated path from Shown: LoadUser(Nothing) is valid here because userLoaded
        ' makes LoadUser skip LoadEmploye.
        If userLoaded Then
            LoadUser(Nothing)

            g_Settings_Save()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If
        Dim Cipher As String
        Dim PasswordChiffre As Boolean = False
        Dim req As String
        ' PasswordChiffre ends up True when the stored PwdIsCiphered flag is false; that case
        ' accepts either the hash or the typed text and then passes the hash on below.
        If G_DBConnection.GetDataScalar("SELECT PwdIsCiphered FROM Employers WHERE CodeUtil = '" & MySqlHelper.EscapeString(txtUser.Text) & "';") Then
            PasswordChiffre = False
        Else
            PasswordChiffre = True
        End If
        Dim Chiffrement As New Cryptographie(txtUser.Text)
        ' The helper is built with the user code and returns a Sha512 cipher of the typed
        ' password; BINARY in the queries makes the comparison case-sensitive.
        Cipher = Chiffrement.Cipher(txtPassword.Text, EncryptionType.Sha512)
        Dim DbTable As cEvrorenDataTable
        If PasswordChiffre Then
            DbTable = G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE CodeUtil = '" & MySqlHelper.EscapeString(txtUser.Text) & "' AND (BINARY Password = '" & Cipher & "' OR Password = '" & MySqlHelper.EscapeString(txtPassword.Text) & "') AND TypeEmployer IN ('" & m_TypeEmployer & "') " & WhereExtra & ";", False)
        ElseIf txtUser.Text = "U9X2K" Then
            DbTable = G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE CodeUtil = '" & MySqlHelper.EscapeString(txtUser.Text) & "' AND (BINARY Password = '" & Cipher & "') AND TypeEmployer IN ('" & m_TypeEmployer & "') " & WhereExtra & ";", False)
        Else
            DbTable = G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE CodeUtil = '" & MySqlHelper.EscapeString(txtUser.Text) & "' AND (BINARY Password = '" & Cipher & "') AND TypeEmployer IN ('" & m_TypeEmployer & "') " & WhereExtra & ";", False)
        End If


        If DbTable.Rows.Count > 0 Then
            Dim r As DataRow
            ' pwd2 is filled once, hashed by MySQL SHA2 from the typed password, the first time a
            ' matching row has it NULL.
            If IsDBNull(DbTable(0)("pwd2")) Then
                req = "UPDATE Employers SET pwd2 = SHA2('{0}',512) WHERE PKEmployer = {1}"
                G_DBConnection.ExecuteNonQueryDistant(String.Format(req, MySqlHelper.EscapeString(txtPassword.Text), DbTable(0)("PKEmployer")))

            End If
            r = DbTable.Rows(0)

            ' A row must be active and not locked by a VELVOVOLiteLoggedIn session before it is
            ' loaded; otherwise Message reports the reason.
            If CInt(r("EstActif")) Then
                If CInt(r("VELVOVOLiteLoggedIn")) = 0 Then
                    If CInt(r("CurrentlyLoggedIn")) Then HisCleanUser = True
                    g_Settings("RememberMe") = chkRememberMe.Checked.ToString
                    LoadUser(r)

                    user.LoginStatus = e_UserLoginStatus.OK
                    ' Order matters: with RememberMe unchecked and PasswordChiffre True, UserPass
                    ' is cleared at the Else branch and then set to Cipher again below.
                    If chkRememberMe.Checked Then
                        If PasswordChiffre Then
                            g_Settings("UserPass") = Cipher
                        End If
                    Else
                        g_Settings("UserPass") = String.Empty
                        ' RememberMe was just stored as the checkbox value, so AutoLogin here
                        ' receives "False".
                        g_Settings("AutoLogin") = g_Settings("RememberMe")
                    End If
                    If PasswordChiffre Then
                        g_Settings("UserPass") = Cipher
                        ' The hash is handed to ChangePassword and PasswordIsCipher is flagged in
                        ' settings.
                        user.ChangePassword(g_Settings("UserPass"))
                        g_Settings("PasswordIsCipher") = "1"
                    End If
                    g_Settings_Save()

                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    Message(e_UserLoginStatus.VelvovoLiteLogged)
                End If
            Else
                Message(e_UserLoginStatus.NotActive)
                PasswordChiffre = False

            End If
        Else
            Message(e_UserLoginStatus.WrongCredential)
            PasswordChiffre = False

            AddTry()
        End If
    End Sub

    ''' <summary>
    ''' Builds the employee from the row unless Shown already loaded it, then optionally records the
    ''' session.
    ''' </summary>
    Private Sub LoadUser(ByVal row As DataRow)
        If Not userLoaded Then
            user = New cEmployee
            user.LoadEmploye(row)
        End If

        If m_LogUser Then
            If HisCleanUser Then '(he didin't used X close to end his session)
                ' Releases client files still marked as opened by this employee from an earlier
                ' session.
                G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKEmployerOuvertPar = 0 WHERE FKEmployerOuvertPar = " & user.ID)
            End If
            ' Earlier active log rows are closed before inserting a new one, keeping at most one
            ' Actif = 1 row per employee.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE EmployerLog SET Actif = 0 WHERE Actif = 1 AND FKEmploye = " & user.ID.ToString)
            ' The value returned by Insert is kept as the session's EmployerLog; -1 marks that no
            ' log row was written.
            user.EmployerLog = G_DBConnection.Insert("EmployerLog", New ArrayList From {"FKEmploye", "Actif", "LogOuverture", "B2B2CPoste"}, New ArrayList From {user.ID, 1, G_DBConnection.GetCurrentDateTime.ToMysqlDateTimeString, user.GetPoste.ToString})
            G_DBConnection.Update("Employers", New Generic.Dictionary(Of String, Object) From {{"CurrentlyLoggedIn", True}, {"ModeConsultation", False}}, "PKEmployer = " & user.ID, False)
        Else
            user.EmployerLog = -1
        End If
    End Sub

    Private Sub AddTry()
        ' Trace: failures one to four raise the counter from 1 to 5; on the fifth, 5 < 5 is false,
        ' so ToMutchTries closes the form.
        If NumberOfTries < MaxNumberOfTries Then
            NumberOfTries += 1
        Else

            Me.Message(e_UserLoginStatus.ToMutchTries)

        End If


    End Sub

    Private Sub LoadDictionary()

        DictioMessage.Add(5, "Ouverture de session cancellé")
        DictioMessage.Add(2, "Votre compte a été désactivé")

        DictioMessage.Add(6, "Vous avez esseyer trop souvent de vous connecter." & vbCr & "Session terminé")
        DictioMessage.Add(3, "Cette combinaison Utilisateur/Mot de passe incorrect")
        DictioMessage.Add(4, "Cet Utilisateur a déjà une session en activité sur le logiciel. Vous serez redirigé vers la procédure de <<Clean User>> afin de pouvoir vous connecter à nouveau")

        DictioMessage.Add(7, "Votre compte est barré car vous êtes en mode VELVOVO Lite")

    End Sub

    ''' <summary>
    ''' Cases that call Cancel_Click end the dialog with Cancel and clear user; the other cases
    ''' leave the form open for another try.
    ''' </summary>
    Private Sub Message(loginType As e_UserLoginStatus)
        Select Case loginType

            Case e_UserLoginStatus.CancelledLongin
                MessageBox.Show(DictioMessage(5), "Fermeture", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cancel_Click(Nothing, Nothing)

            Case e_UserLoginStatus.NotActive
                MessageBox.Show(DictioMessage(2), "Inactif", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtPassword.Text = ""
                txtUser.Focus()


            Case e_UserLoginStatus.ToMutchTries
                MessageBox.Show(DictioMessage(6), "Trop d'essei", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Cancel_Click(Nothing, Nothing)

            Case e_UserLoginStatus.WrongCredential
                MessageBox.Show(DictioMessage(3), "Incorrect", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtPassword.Text = ""
                txtPassword.Focus()

            ' Only shows the message; the form stays open.
            Case e_UserLoginStatus.AlreadyLoggedIn
                MessageBox.Show(DictioMessage(4), "Session Active", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Case e_UserLoginStatus.VelvovoLiteLogged
                MessageBox.Show(DictioMessage(7), "Connection impossible", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Cancel_Click(Nothing, Nothing)

        End Select
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Clearing user makes GetUser return Nothing to a caller checking after a cancel.
        user = Nothing
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LoginUserPass_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Priority for prefilling: last saved user first, then the constructor's username and
        ' password only for boxes still empty.
        If g_Settings.ContainsKey("DernierUtilisateur") Then
            txtUser.Text = g_Settings("DernierUtilisateur")
        End If
        If txtUser.Text.IsNullOrEmpty Then txtUser.Text = UserName
        If txtPassword.Text.IsNullOrEmpty Then txtPassword.Text = Password

        chkRememberMe.Checked = If(g_Settings.ContainsKey("RememberMe") AndAlso g_Settings("RememberMe"), 1, 0)
        txtPassword.Focus()
        Dim AutoLogin As Boolean = False 'AutoLogin ne veut pas dire que l'utilisateur était déjà connecté mais plutôt que l'utilisateur avait checker se souvenir de moi en se connectant manuellement et que le windows sera définitivement verrouillé par intervalle de temps
        ' AndAlso binds tighter than Or; with AutoLogin False this runs only when both constructor
        ' credentials are non-empty.
        If AutoLogin Or Not UserName.IsNullOrEmpty AndAlso Not Password.IsNullOrEmpty Then
            ' Employees of type Normal get the password box cleared and must type it; other types
            ' are submitted straight away.
            If G_DBConnection.GetDataScalar("SELECT TypeEmployer FROM Employers WHERE CodeUtil = '" & MySqlHelper.EscapeString(UserName) & "'").ToString = "Normal" Then
                txtPassword.Text = String.Empty
            Else
                If AutoLogin Then txtPassword.Text = g_Settings("UserPass")
                OK_Click(Me, New EventArgs)
            End If
        End If

        ' When the form is not opened for an override, a local ClientLogin entry less than 30
        ' minutes old lets the login skip typing.
        If Not ForUserOverload Then
            If G_DBConnection.TableExistLocale("ClientLogin") Then
                ' The newest UserID with LoginDate between now minus 30 minutes and now is taken;
                ' an entry 31 minutes old is ignored.
                Dim ID As Object = G_DBConnection.GetDataScalarLocal("SELECT UserID FROM ClientLogin WHERE LoginDate >= '" & DateTime.Now.AddMinutes(-30).ToMysqlDateTimeString & "' AND LoginDate <= '" & DateTime.Now.ToMysqlDateTimeString & "' ORDER BY LoginDate DESC")
                If ID IsNot Nothing Then
                    user = New cEmployee()
                    user.LoadEmploye(Integer.Parse(ID.ToString))
                    txtUser.Text = user.CodeUtil
                    ' The stored password fills the box only so OK_Click's non-empty check passes;
                    ' CheckValidity then takes the userLoaded path without comparing it.
                    txtPassword.Text = G_DBConnection.GetDataScalar("SELECT Password FROM Employers WHERE EstActif AND PKEmployer = " & user.ID, "").ToString
                    If Not txtPassword.Text.IsNullOrEmpty Then
                        userLoaded = True
                        user.LoginStatus = e_UserLoginStatus.OK
                        OK_Click(Me, New EventArgs)
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub txtPassword_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key press stops Enter from reaching the text box before the form
            ' submits.
            e.SuppressKeyPress = True
            OK_Click(Nothing, Nothing)
        End If
    End Sub

End Class
