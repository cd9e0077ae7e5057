Imports FonctionCSharp

Partial Public Class ucPhoneDisplay
    Inherits System.Windows.Forms.UserControl

    Private Language As String
    Private PKClient As Integer
    Private PhoneRow As DataRow
    Private m_FKPhoneNumber As Integer
    Private NewClient As Boolean = False
    Private IsChecked As Boolean = False

    ''' <summary>
    ''' Focus is judged by the child controls, because they take focus and the user control does
    ''' not.
    ''' </summary>
    Public Overrides ReadOnly Property Focused As Boolean
        Get
            Return hasFocus()
        End Get
    End Property

    Public Event NewMainDecided(ByRef FKPhoneNumber As Integer)
    Public Event AsFocus(ByRef PhoneDisplay As ucPhoneDisplay)
    Public Event PhoneChanged(ByVal Number As String, ByVal Type As String, ByVal Poste As String, ByVal CanCall As Boolean, ByVal CanSMS As Boolean)
    Public Event NoMoreFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event SMSButtonPress(ByVal Number As String)
    Public Event C2CButtonPress(ByVal Number As String)
    Public WriteOnly Property ChangeMain() As Integer
        Set(ByVal value As Integer)
            ' Unsaved controls all hold 0, so a value of 0 leaves every unsaved control that is
            ' checked still checked.
            If value <> m_FKPhoneNumber Then rbMain.Checked = False
        End Set
    End Property
    Public WriteOnly Property ChangeLanguage() As String
        Set(ByVal value As String)
            Language = value
            ' DisplayMember must name a column of PhoneNumberType, so the language must be FR or
            ' EN to match DescFR or DescEN.
            cbTypePhone.DisplayMember = "Desc" & Language
        End Set
    End Property
    Public WriteOnly Property FKClient() As Integer
        Set(ByVal value As Integer)
            PKClient = value
        End Set
    End Property
    Public ReadOnly Property isMain() As Boolean
        Get
            Return rbMain.Checked
        End Get
    End Property
    Public ReadOnly Property GetPKPhone() As Integer
        Get
            Return m_FKPhoneNumber
        End Get
    End Property
    Public WriteOnly Property SetPKPhone() As Integer
        Set(ByVal AttributeValue As Integer)
            m_FKPhoneNumber = AttributeValue
        End Set
    End Property

    ''' <summary>
    ''' This re-runs the text handler to refresh both buttons and, for the main number, send
    ''' PhoneChanged.
    ''' </summary>
    Public Sub RaiseNumberChange()
        txtPhone_TextChanged(Nothing, Nothing)
    End Sub

    Public Sub Save()
        Dim dictionnary As New Dictionary(Of String, Object)

        If CanBeSaved() = True Then

            ' si le text est au format Valide pour un numéro, 
            ' on enlève tout caractère hormis les chiffres, le +(pour le code international) et la x (renvoie un poste)
            Dim ValuetoSave As String
            If txtPhone.Text.IsValidPhoneNumber Then
                ValuetoSave = txtPhone.Text.PhoneNumber
            Else
                ValuetoSave = txtPhone.Text.NumberOnly
            End If

            ' The stored number keeps the normalized value, while NumberFormated keeps the display form.
            dictionnary.Add("Number", ValuetoSave)
            dictionnary.Add("NumberFormated", txtPhone.Text.Trim.FormatedPhoneNumber)
            ' A type must be selected, since SelectedValue is converted with ToString.
            dictionnary.Add("FKPhoneNumberType", cbTypePhone.SelectedValue.ToString)
            dictionnary.Add("Main", rbMain.Checked)
            dictionnary.Add("Poste", txtPoste.Text.Trim)
        End If

        ' The dictionary has five entries when CanBeSaved passed and none otherwise, so this only
        ' inserts after a successful check.
        If dictionnary.Count > 1 Then
            dictionnary.Add("FKClient", PKClient.ToString)
            ' m_FKPhoneNumber now holds the new row's key, but PhoneRow is not replaced. Later
            ' comparisons still use the row loaded at construction.
            m_FKPhoneNumber = mEvroren.G_DBConnection.Insert("PhoneNumber", dictionnary)
        End If

        ' The old record is retired only when it still belongs to this client and differs from the
        ' screen. When the client changed, a new row is inserted for the new client and the old
        ' one stays active.
        If PhoneRow IsNot Nothing AndAlso (CInt(PhoneRow.Item("FKClient")) = PKClient And AsModification()) Then
            Dim Col As New Dictionary(Of String, String)
            Col.Add("Actif", "0")
            Col.Add("DeactivatedDate", mEvroren.G_DBConnection.GetCurrentDateTime().ToMysqlDateTimeString)

            G_DBConnection.Update("PhoneNumber", Col, " PKPhoneNumber = " & CInt(PhoneRow.Item("PKPhoneNumber")).ToString, False)
        End If

        Return
    End Sub

    Public Function GetNumber() As String
        Dim Number As String = String.Empty
        If Not txtPhone.Text.NumberOnly.IsNullOrEmpty Then
            Number = txtPhone.Text.NumberOnly

        End If

        Return Number

    End Function

    Public Sub New(ByRef rowInfo As DataRow, ByRef FKClient As Integer, ByRef Langue As String, Optional ByVal HisFirst As Boolean = False)

        PhoneRow = rowInfo
        ' The row must carry PKPhoneNumber. A new number starts at 0.
        If rowInfo IsNot Nothing Then m_FKPhoneNumber = CInt(rowInfo.Item("PKPhoneNumber"))

        PKClient = FKClient
        Language = Langue

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If HisFirst Then
            ' NewMainDecided and PhoneChanged raised from here reach no subscriber, since none can
            ' be attached before the constructor returns.
            rbMain.Checked = True
            IsChecked = True
        End If

    End Sub

    '---------------------------------------------------------
    ' Name: ucPhoneDisplay_Load
    ' Aim: Initialise le type de contact
    '---------------------------------------------------------
    Private Sub ucPhoneDisplay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtTypePhone As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("SELECT PKPhoneNumberType, DescFR, DescEN, IsFax, IsMobile FROM PhoneNumberType", False)
        cbTypePhone.DataSource = dtTypePhone
        cbTypePhone.DisplayMember = "Desc" & Language
        cbTypePhone.ValueMember = "PKPhoneNumberType"
        ' The text is filled only after the type list is bound, because TextChanged runs
        ' VerifActiveButton, which reads the selected type row. Calling RaiseNumberChange before
        ' Load has no row to read.
        If PhoneRow IsNot Nothing Then
            ' Only a read-only display of at least 10 characters is formatted. An editable field
            ' keeps the raw value the user will edit.
            If txtPhone.ReadOnly = True AndAlso PhoneRow.Item("Number").ToString.Length >= 10 Then
                txtPhone.Text = PhoneRow.Item("Number").ToString.FormatedPhoneNumber
            Else
                txtPhone.Text = PhoneRow.Item("Number").ToString
            End If

            txtPoste.Text = PhoneRow.Item("Poste").ToString
            ' Setting the type after the text raises SelectedValueChanged again, so the buttons
            ' are recalculated for the stored type.
            cbTypePhone.SelectedValue = PhoneRow.Item("FKPhoneNumberType")
            rbMain.Checked = CBool(PhoneRow.Item("Main"))
            If rbMain.Checked Then IsChecked = True
            If Not PhoneRow.Item("ConvertValue").ToString.IsNullOrEmpty Then
                ttOriginal.SetToolTip(txtPhone, PhoneRow.Item("ConvertValue").ToString)
            Else
                ttOriginal.SetToolTip(txtPhone, PhoneRow.Item("Number").ToString.FormatedPhoneNumber)
            End If
        End If

    End Sub

    Private Sub rbMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMain.Click
        If txtPhone.ReadOnly Then
            Dim rb As EvrorenRadioButton = CType(sender, EvrorenRadioButton)
            ' In read-only mode a click puts the radio back to IsChecked. IsChecked is set from
            ' HisFirst or the loaded row, so the user cannot change the main number there.
            rb.Checked = IsChecked
        End If
    End Sub

    '---------------------------------------------------------
    ' Name: GotFocus
    ' Aim: On d éssine un carré rouge autour
    '---------------------------------------------------------
    Private Sub ucPhoneDisplay_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMain.GotFocus, cbTypePhone.GotFocus, txtPhone.GotFocus, txtPoste.GotFocus, btClick2CallTel.GotFocus, btSMSTel.GotFocus
        Me.BorderStyle = BorderStyle.FixedSingle
        RaiseEvent AsFocus(Me)
    End Sub

    Private Sub txtPhone_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPhone.KeyDown
        ' Only Ctrl+C with no other modifier copies, and it copies the digits without the display
        ' formatting.
        If e.KeyCode = Keys.C AndAlso e.Modifiers = Keys.Control AndAlso txtPhone.ReadOnly Then
            My.Computer.Clipboard.SetText(txtPhone.Text.NumberOnly)
        End If
    End Sub

    '---------------------------------------------------------
    ' Name: ucPhoneDisplay_LostFocus
    ' Aim: Enlève le carré rouge
    '---------------------------------------------------------
    Private Sub ucPhoneDisplay_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMain.LostFocus, cbTypePhone.LostFocus, txtPhone.LostFocus, txtPoste.LostFocus, btClick2CallTel.LostFocus, btSMSTel.LostFocus
        Me.BorderStyle = BorderStyle.None

        ' NoMoreFocus is raised only when none of the six child controls reports focus.
        If hasFocus() = False Then RaiseEvent NoMoreFocus(sender, e)
    End Sub

    '---------------------------------------------------------
    ' Name: hasFocus
    ' Aim: Retourne true si l'objet a le focus
    '---------------------------------------------------------
    Private Function hasFocus() As Boolean
        Dim Focused As Boolean = False

        If txtPhone.Focused = True Or cbTypePhone.Focused = True Or rbMain.Focused = True Or txtPoste.Focused = True Or
        btClick2CallTel.Focused = True Or btSMSTel.Focused = True Then
            Focused = True
        End If

        Return Focused
    End Function

    Private Sub rbMain_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMain.CheckedChanged
        ' on ne raise NewMainDecided que si les boutons changent d'états hors c'était juste un affichage
        If txtPhone.ReadOnly = False AndAlso rbMain.Checked Then

            ' The key is 0 for a number not yet saved.
            RaiseEvent NewMainDecided(m_FKPhoneNumber)

            If rbMain.Checked Then RaiseEvent PhoneChanged(txtPhone.Text.PhoneNumber, cbTypePhone.Text & ": ", IIf(txtPoste.Text.IsNullOrEmpty, "", " #" & txtPoste.Text.Trim).ToString, btClick2CallTel.Enabled, btSMSTel.Enabled)
        End If


    End Sub

    '---------------------------------------------------------
    ' Name: CanBeSaved
    ' Aim: Permet ne savoir si oui ou non l'user a des choses à sauvegarder
    '---------------------------------------------------------
    Private Function CanBeSaved() As Boolean
        ' * Si c'est une modification on enregistre que s'il y a un changement
        ' * Si c'est un nouvel enregistrement on sauvegarde seuelemtn s'il n'est pas vide
        Dim boolOK As Boolean = False

        ' An empty or invalid number is never inserted, even when an existing row changed.
        If StringExtension.IsValidPhoneNumber(txtPhone.Text.Trim) Then

            If PhoneRow Is Nothing Then
                boolOK = True
            ElseIf AsModification() Then
                boolOK = True
            End If
        End If
        Return boolOK

    End Function

    '---------------------------------------------------------
    ' Name: AsModification
    ' Aim: Vérifie si on a une modif
    '---------------------------------------------------------
    Private Function AsModification() As Boolean
        Dim AsModif As Boolean = False

        ' The stored number is compared with the PhoneNumber form of the text, so formatting alone
        ' is not a change.
        If PhoneRow Is Nothing = False AndAlso
            (PhoneRow.Item("Number").ToString.Trim <> txtPhone.Text.PhoneNumber Or
        PhoneRow.Item("FKPhoneNumberType").ToString.Trim <> cbTypePhone.SelectedValue.ToString Or
            CBool(PhoneRow.Item("Main")) <> rbMain.Checked Or
            CInt(PhoneRow.Item("FKClient")) <> PKClient Or
            PhoneRow.Item("Poste").ToString <> txtPoste.Text.Trim) Then

            AsModif = True
        End If


        Return AsModif
    End Function

    '---------------------------------------------------------
    ' Name: cbTypePhone_SelectedValueChanged
    ' Aim: Met à jour les boutons et signale le changement si c'est le numéro principal
    '---------------------------------------------------------
    Private Sub cbTypePhone_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTypePhone.SelectedValueChanged
        VerifActiveButton()
        If rbMain.Checked Then RaiseEvent PhoneChanged(txtPhone.Text.PhoneNumber, cbTypePhone.Text & ": ", IIf(txtPoste.Text.IsNullOrEmpty, "", " #" & txtPoste.Text.Trim).ToString, btClick2CallTel.Enabled, btSMSTel.Enabled)

    End Sub

    Private Sub btSMSTel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSMSTel.Click
        RaiseEvent SMSButtonPress(txtPhone.Text.PhoneNumber)
    End Sub

    '---------------------------------------------------------
    ' Name: btClick2CallTel_Click
    ' Aim: On envoit le numero de tel au logiciel principal
    '---------------------------------------------------------
    Private Sub btClick2CallTel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClick2CallTel.Click

        RaiseEvent C2CButtonPress(txtPhone.Text.PhoneNumber)

    End Sub

    '---------------------------------------------------------
    ' Name: txtPhone__TextChanged
    ' Aim: Si Il y a deja un rb sélectionne on raise un changement
    '---------------------------------------------------------
    Private Sub txtPhone_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPhone.TextChanged

        VerifActiveButton()

        Dim ValuetoSave As String
        If txtPhone.Text.IsValidPhoneNumber Then
            ValuetoSave = txtPhone.Text.PhoneNumber
        Else
            ' An invalid number is passed as typed, so the main display still shows what the user
            ' is entering.
            ValuetoSave = txtPhone.Text
        End If

        If rbMain.Checked Then RaiseEvent PhoneChanged(ValuetoSave, cbTypePhone.Text & ": ", IIf(txtPoste.Text.IsNullOrEmpty, "", " #" & txtPoste.Text.Trim).ToString, btClick2CallTel.Enabled, btSMSTel.Enabled)

    End Sub

    Private Sub txtPoste_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPoste.TextChanged
        If rbMain.Checked Then RaiseEvent PhoneChanged(txtPhone.Text.PhoneNumber, cbTypePhone.Text & ": ", IIf(txtPoste.Text.IsNullOrEmpty, "", " #" & txtPoste.Text.Trim).ToString, btClick2CallTel.Enabled, btSMSTel.Enabled)
    End Sub


    Private Sub VerifActiveButton()
        CheckIfSMS()
        CheckIfCallable()
    End Sub

    '---------------------------------------------------------
    ' Name: CheckIfSMS
    ' Aim: Vérifie si il y a correspondancde SMS ou non avec la table PhoneNumberType
    '---------------------------------------------------------
    Private Sub CheckIfSMS()

        ' SMS needs a mobile type, a valid number and the SMS licence, all three.
        If CBool(CType(cbTypePhone.SelectedItem, DataRowView).Item("IsMobile")) Then
            btSMSTel.Enabled = txtPhone.Text.IsValidPhoneNumber And mEvroren.g_Licence.HasAccessToSMS
        Else
            btSMSTel.Enabled = False
        End If

    End Sub

    '---------------------------------------------------------
    ' Name: CheckIfCallable
    ' Aim: vérifie si le num de tel est appelable ou non selon le poste de l'utilisateur
    '---------------------------------------------------------
    Private Sub CheckIfCallable()

        ' Or evaluates both sides, so the ParentForm cast runs even for a fax type. The control
        ' must sit on a EvrorenForm before any type or text change, or this line fails. A user
        ' extension that converts to 0 disables click-to-call.
        If CBool(CType(cbTypePhone.SelectedItem, DataRowView).Item("IsFax")) Or mEvroren.EvrorenCInt(CType(ParentForm, EvrorenForm).m_user.GetPoste, 0) = 0 Then
            btClick2CallTel.Enabled = False
        Else
            btClick2CallTel.Enabled = txtPhone.Text.IsValidPhoneNumber
        End If

    End Sub

End Class
