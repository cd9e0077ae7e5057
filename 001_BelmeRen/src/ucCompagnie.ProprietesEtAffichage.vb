' Implements a Windows Forms card for one commercial client. On Load it fills the lookup lists and
' translated labels. LoadPersonne fills the fields from a Clients row, and SaveClient either
' inserts a new row with its e-mails and phones or updates the existing one, depending on m_Mode.
' The card is either collapsed to TopMarker.Top or expanded to BottomMarker.Top. Two timers move
' its height by m_HeightModifier pixels per tick, and each step raises DisplaySizeChange with
' Position and the height delta so the host can move the cards around it. The employee passed in
' is shared with the e-mail, phone and occupation child controls.
Option Strict Off

Imports FonctionCSharp
Imports mEvroren

Partial Public Class ucCompagnie
    Inherits System.Windows.Forms.UserControl

    Public JobList As New cEvrorenDataTable
    Dim test As Integer = 0

#Region "Local Variable"
    Private m_BasePadding As Integer = 20
    Private m_CurrentPadding As Integer = 20
    ''' <summary>
    ''' Starts True, so a new card offers btnClose unless the host sets Deleteable to False.
    ''' </summary>
    Private m_Deleteable As Boolean = True
    Private m_disableAll As Boolean = False
    Private m_Extended As Boolean = True
    ''' <summary>
    ''' Pixels added or removed on each timer tick; the last tick only covers what remains to reach
    ''' the target marker.
    ''' </summary>
    Private m_HeightModifier As Integer = 20
    ''' <summary>
    ''' Tick interval in milliseconds; ExtendMe and MinimizeMe copy it into the timer they start.
    ''' </summary>
    Private m_Interval As Integer = 5
    ''' <summary>
    ''' Holds the outcome of the last txtNom_Validating or Validating run; it is False until one of
    ''' them runs.
    ''' </summary>
    Private m_IsValidated As Boolean = False
    ''' <summary>
    ''' Stays Ajout until LoadPersonne sets a mode, so a fresh card saves through SaveNewClient.
    ''' </summary>
    Private m_Mode As e_Mode = e_Mode.Ajout
    ''' <summary>
    ''' -1 means no Clients row yet; LoadPersonne or SaveNewClient sets it, and DeleteMe carries it
    ''' to the host.
    ''' </summary>
    Private m_PKPersonne As Integer = -1
#End Region

#Region "Propriété"
    ''' <summary>
    ''' Setting True hides btnDisable and setting False hides btnClose; neither branch makes a
    ''' button visible again.
    ''' </summary>
    Public Property Deleteable() As Boolean
        Get
            Return m_Deleteable
        End Get
        Set(value As Boolean)
            m_Deleteable = value
            If value Then
                btnDisable.Visible = False
            Else
                btnClose.Visible = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns False as soon as MinimizeMe starts the shrink, not when the animation ends.
    ''' </summary>
    Public ReadOnly Property Extended() As Boolean
        Get
            Return m_Extended
        End Get
    End Property

    Public ReadOnly Property IsValidated() As Boolean
        Get
            Return m_IsValidated
        End Get
    End Property

    ''' <summary>
    ''' Written as FKRelIndividu by SaveNewClient; a value of 1 keeps btChangRel hidden in
    ''' ShowRelationButtons.
    ''' </summary>
    Public Property PKRelIndividus As Integer
        Get
            Return _PKRelIndividus
        End Get
        Set(value As Integer)
            _PKRelIndividus = value
        End Set
    End Property

    ''' <summary>
    ''' Sent with every DisplaySizeChange and DeleteMe event so the host can tell which card
    ''' changed.
    ''' </summary>
    Public Property Position As Integer
        Get
            Return _Position
        End Get
        Set(value As Integer)
            _Position = value
        End Set
    End Property

    Public ReadOnly Property SizeExtended() As Size
        Get
            Return m_SizeExtended
        End Get
    End Property

    Public ReadOnly Property SizeMinimize() As Size
        Get
            Return m_SizeMinimize
        End Get
    End Property

    ''' <summary>
    ''' Sets the final height at once, with no timer and no DisplaySizeChange event, so a host that
    ''' tracks heights through that event sees no delta.
    ''' </summary>
    Public Property StartMinimize() As Boolean
        Get
            Return m_StartMinimize
        End Get
        Set(value As Boolean)
            m_StartMinimize = value
            If value Then
                Me.Height = TopMarker.Top
                m_Extended = False
                btnSize.ImageIndex = 1
                EnabledStatus(False)
            Else
                Me.Height = BottomMarker.Top
                m_Extended = True
                btnSize.ImageIndex = 0
                EnabledStatus(True)
            End If

        End Set
    End Property

    ''' <summary>
    ''' LoadPersonne writes the relation description here.
    ''' </summary>
    Public Property Title As String
        Get
            Return lblTitre.Text.ToString
        End Get
        Set(value As String)
            lblTitre.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the same employee object to the e-mail, phone and occupation controls so rights and
    ''' language stay consistent across them.
    ''' </summary>
    Public Property User As cEmployee
        Get
            Return m_user
        End Get
        Set(value As cEmployee)
            m_user = value
            ucEmailCie.User = value
            ucpcNumber.SetUser = value
            cbOccupation.m_user = value
        End Set
    End Property

    Public ReadOnly Property GetNomClient As String
        Get
            Dim pk As String
            pk = Me.txtPrenom.Text.Trim

            Dim c2 As String

        End Get
    End Property

#End Region

#Region "Méthode Événmentielle"
    ''' <summary>
    ''' Lets the host remove the card; the current height tells it how much space frees up, and the
    ''' key is -1 for a card never saved.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        RaiseEvent DeleteMe(Me.Position, Me.Height, m_PKPersonne)
    End Sub

    Private Sub ucNaissance_Load(sender As ucDropDownCalandar, value As Date) Handles ucNaissance.ValueChange
        ' Dates at or before G_DateNull count as empty and clear the age box; today's date comes
        ' from the database connection, not the local clock.
        If value > mEvroren.G_DateNull Then
            Dim d As Date
            d = mEvroren.G_DBConnection.GetCurrentDateTime
            Dim x As Integer
            x = d.Year - value.Year
            ' Age is the difference in years, minus one when the birth month and day fall later
            ' in the year than today's. For example, a year difference of 34, a birthday in July
            ' and today in May gives 33. Month and day are compared, so leap days do not shift
            ' the result.
            If value.Month > d.Month OrElse (value.Month = d.Month AndAlso value.Day > d.Day) Then x -= 1

            txtAge.Text = x.ToString
        Else
            txtAge.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Fills the lists the card reads: categories, greetings, contact means, professions and the
    ''' control texts of the parent form, then shows them in the user's language.
    ''' </summary>
    Private Sub ucCompagnie_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' With no connection or no language code nothing is loaded, and the combos keep no data
        ' source.
        If mEvroren.G_DBConnection Is Nothing OrElse m_CodeLangueCourrante Is Nothing Then Exit Sub
        ' Keys are cast to text because LoadPersonne assigns SelectedValue from ToString of the
        ' stored foreign keys, and the two types must match for the selection to take.
        m_Categories = G_DBConnection.GetDataTable("SELECT CAST(PKCategorie AS CHAR) AS PKCategorie, DescFR, DescEN FROM Categories WHERE Active ORDER BY CustomOrder", False)
        m_Salutations = G_DBConnection.GetDataTable("SELECT Code, DescFR, DescEN FROM LstSalutation", False)
        cbCategorie.DataSource = m_Categories.DefaultView
        cbCategorie.ValueMember = "PKCategorie"
        cbSalutation.DataSource = m_Salutations.DefaultView
        cbSalutation.ValueMember = "Code"
        cbCommPar.DataSource = G_DBConnection.GetDataTable("SELECT CAST(PKClientCommunicationList AS CHAR) AS PKClientCommunicationList, DescCommFR, DescCommEN FROM ClientCommunicationList", False).DefaultView
        ' The display column follows the language code; for example "EN" picks DescCommEN.
        cbCommPar.DisplayMember = "DescComm" & m_CodeLangueCourrante
        cbCommPar.ValueMember = "PKClientCommunicationList"
        cbOccupation.LoadProfession(G_DBConnection, m_CodeLangueCourrante, True)
        ' Keeps the table behind cbOccupation after LoadProfession has bound it.
        m_ProfessionList = CType(cbOccupation.DataSource, DataView).Table
        ' Loads this card's translated texts for the parent form; assigning ChangeLanguage below
        ' applies them in the current language.
        m_lstLangueControl = G_DBConnection.LoadingLangue(m_ParentFormName, StripName(Me.Name))
        ChangeLanguage = m_CodeLangueCourrante
    End Sub

    Private Sub btnMaximize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ExtendMe()
    End Sub

    Private Sub btnMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call MinimizeMe()
    End Sub

    '''<summary>
    '''Cette sub est appellé par le timer Growth pour simuler un changement d'etat graduel
    '''</summary>
    Private Sub timerGrowth_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerGrowth.Tick
        ' Grows while a full step still fits under the target, then snaps to it. For example, with
        ' a height of 100, a step of 20 and BottomMarker at 150, the ticks give 120 and 140, and
        ' the third tick raises a delta of 10 and sets 150, so the deltas add up to 50.
        If Me.Height + m_HeightModifier < BottomMarker.Top Then
            Call Growth()
        Else
            RaiseEvent DisplaySizeChange(Me.Position, BottomMarker.Top - Me.Height)
            Me.Height = BottomMarker.Top
            timerGrowth.Stop()
        End If
    End Sub

    '''<summary>
    '''Cette sub est appellé par le timer Shink pour simuler un changement d'etat graduel
    '''</summary>
    Private Sub timerShink_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerShink.Tick
        ' Mirror of the growth tick. The fields are disabled only here, once the collapsed height
        ' is reached, so they stay usable during the animation.
        If Me.Height - m_HeightModifier > TopMarker.Top Then
            Call Shink()
        Else
            RaiseEvent DisplaySizeChange(Me.Position, TopMarker.Top - Me.Height)
            Me.Height = TopMarker.Top
            EnabledStatus(False)
            timerShink.Stop()
        End If
    End Sub

    '''<summary>Permet de changer d'état Agrandie ou rapetissie en appuyant simultanément sur les toucher Alt et Fléche (Haut ou Bas) selon l'endroit où l'on se trouve.</summary>
    Private Sub txtNom_KeyPress(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtPrenom.KeyDown, ucNaissance.KeyDown
        Debug.Print(e.KeyCode.ToString)
        ' Modifiers must equal Alt alone, so Alt+Shift with the arrow does nothing; each direction
        ' acts only from the opposite state.
        If e.Modifiers = Keys.Alt And e.KeyValue = 40 And Me.Extended = False Then ' ALT -  
            ExtendMe()
        End If

        If e.Modifiers = Keys.Alt And e.KeyValue = 38 And Me.Extended = True Then ' ALT ^
            MinimizeMe()
        End If

    End Sub

    ''' <summary>
    ''' Runs on LostFocus, and Validating also calls it directly. A blank or all-space name marks
    ''' the card invalid, and the error colour is applied only when the box is not focused.
    ''' </summary>
    Private Sub txtNom_Validating(sender As Object, e As System.EventArgs) Handles txtPrenom.LostFocus

        If (txtPrenom.Text.Trim.IsNullOrEmpty) Then
            m_IsValidated = False
            If Not txtPrenom.Focused Then
                txtPrenom.BackColor = mEvroren.g_DisplayColors.ErrorColor
                txtPrenom.MyStatus = e_ControlStatus.ValidatedNotOK
            End If

        Else

            m_IsValidated = True
            txtPrenom.MyStatus = e_ControlStatus.Normal
            txtPrenom.BackColor = txtPrenom.MyDefaultColors
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order. Category and salutation are checked only while the name is valid, and
    ''' salutation only if category passed, so at most one combo is flagged per run. The e-mail rule
    ''' is checked whenever the name is valid.
    ''' </summary>
    Private Sub Validating()
        txtNom_Validating(Nothing, Nothing)

        If m_IsValidated Then
            If (cbCategorie.SelectedValue Is Nothing) Then
                m_IsValidated = False
                cbCategorie.SetInError(True)
            End If
            If m_IsValidated AndAlso (cbSalutation.SelectedValue Is Nothing) Then
                m_IsValidated = False
                cbSalutation.SetInError(True)
            End If
            ' The flag comes from the first Cabinets row and is used directly as a Boolean, which
            ' Option Strict Off permits; the e-mail box turns red when an address is required and
            ' none is present.
            If mEvroren.G_DBConnection.GetDataScalar("SELECT EMailRequired FROM Cabinets LIMIT 1", False) AndAlso Not ucEmailCie.hasAddress Then
                m_IsValidated = False
                ucEmailCie.txtbackground.BackColor = Color.Red
            End If

        End If
    End Sub

    ''' <summary>
    ''' Toggles on m_Extended, which changes at the start of each animation, so a second click
    ''' reverses a grow or shrink that is still running.
    ''' </summary>
    Private Sub btnSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSize.Click
        If m_Extended Then
            Call MinimizeMe()
        Else
            EnabledStatus(True)
            Call ExtendMe()
        End If

    End Sub

    ''' <summary>
    ''' Enables or disables the detail area. In Consultation mode EnableAll(False) runs afterwards,
    ''' so expanding a card never unlocks a read-only client.
    ''' </summary>
    Private Sub EnabledStatus(ByVal Status As Boolean)
        txtNoteDejaAnnul.Enabled = (Status)
        txtNoteContrat.Enabled = (Status)
        txtNoteAntecedents.Enabled = (Status)
        txtNoteCote.Enabled = (Status)
        TopMarker.Enabled = (Status)
        Panel4.Enabled = (Status)
        Panel3.Enabled = (Status)
        Panel2.Enabled = (Status)
        Panel1.Enabled = (Status)
        If m_Mode = e_Mode.Consultation Then EnableAll(False)
    End Sub
#End Region

#Region "Subroutine"
    ''' <summary>
    ''' Stops the shrink timer before starting growth so the two timers never run together; fields
    ''' are enabled before the card opens.
    ''' </summary>
    Private Sub ExtendMe()
        ucbtDown.Visible = False
        ucbtUp.Visible = True
        EnabledStatus(True)
        Me.timerGrowth.Interval = Me.m_Interval
        Me.timerShink.Stop()
        Me.timerGrowth.Start()
        btnSize.ImageIndex = 0
        m_Extended = True
    End Sub

    ''' <summary>
    ''' One animation step; the event delta equals the step size.
    ''' </summary>
    Private Sub Growth()
        Me.Height = Me.Height + Me.m_HeightModifier
        RaiseEvent DisplaySizeChange(Me.Position, Me.m_HeightModifier)
    End Sub

    ''' <summary>
    ''' Does not disable fields itself; timerShink_Tick does that when the collapsed height is
    ''' reached.
    ''' </summary>
    Private Sub MinimizeMe()
        ucbtDown.Visible = True
        ucbtUp.Visible = False
        Me.timerShink.Interval = Me.m_Interval
        Me.timerGrowth.Stop()
        Me.timerShink.Start()
        btnSize.ImageIndex = 1
        m_Extended = False

    End Sub

    ''' <summary>
    ''' The negative delta tells the host the card got smaller by one step.
    ''' </summary>
    Private Sub Shink()
        Me.Height = Me.Height - Me.m_HeightModifier
        RaiseEvent DisplaySizeChange(Me.Position, 0 - Me.m_HeightModifier)
    End Sub
#End Region

    ''' <summary>
    ''' Shows the relation buttons only for an existing client and only when the employee holds the
    ''' admin right. btChangeTypeClient appears even when PKRelIndividus is 1, while btChangRel does
    ''' not.
    ''' </summary>
    Private Sub ShowRelationButtons()
        If Not (m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.Duplicata) _
        AndAlso m_user.DoesHeHasThisAdminRights("D_Gestion--ChangeRelIndividu", -1, -1) Then
            If Not (Me.PKRelIndividus = 1) Then
                btChangRel.Visible = True
            End If
            btChangeTypeClient.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Name is assigned before GetTraduction because the translation lookup uses the stripped
    ''' control name. The language code comes from the employee, so user must not be Nothing.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, ByVal ParentFormName As String, ByVal Name As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Name = Name
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        m_user = user
        m_ParentFormName = ParentFormName
        m_CodeLangueCourrante = m_user.CodeLangueCourrante
        lblTitre.SetDatabindings("BackColor", Me, "BackColor")
        mEvroren.GetTraduction(Me, mEvroren.StripName(Me.Name), ParentFormName, New List(Of String))
    End Sub

    ''' <summary>
    ''' A blank cEmployee gives the card an employee object even when built without arguments; no
    ''' language code or parent form is set here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        lblTitre.SetDatabindings("BackColor", Me, "BackColor")
        m_user = New cEmployee
    End Sub

#Region "Sub"

    ''' <summary>
    ''' Returns the new key for Ajout or Duplicata and the existing key after an update in Edition;
    ''' any other mode, such as Consultation, saves nothing and returns -1.
    ''' </summary>
    Public Function SaveClient(FicheClient As Integer) As Integer
        If m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.Duplicata Then
            'c'est un nouveau client à ajouter dans le table
            Return SaveNewClient(FicheClient)

        ElseIf m_Mode = e_Mode.Edition Then

            'c'est un contact existant à mettre à jour
            UpdateClient(FicheClient)
            Return m_PKPersonne

        End If

        Return -1

    End Function

    ''' <summary>
    ''' Builds a column-to-value map for the Clients insert. cbCommPar and cbCategorie must each
    ''' have a selected row, because their keys are read from the selected DataRowView. The whole
    ''' name is stored in Prenom and Nom is left empty; LoadPersonne joins both back together.
    ''' </summary>
    Private Function SaveNewClient(ByVal FicheClient As Integer) As Integer
        Dim Values As New Dictionary(Of String, Object)

        Values.Add("FKFicheClient", FicheClient.ToString)
        Values.Add("FKRelIndividu", Me.PKRelIndividus.ToString)
        Values.Add("TypeClient", "Commercial")
        Values.Add("Prenom", txtPrenom.Text)
        Values.Add("Nom", String.Empty)
        Values.Add("FKClientCommunicationList", CType(cbCommPar.SelectedItem, DataRowView).Item("PKClientCommunicationList").ToString)
        Values.Add("SiteWeb", txtWebSite.Text.Trim)
        Values.Add("FKCategorie", CType(cbCategorie.SelectedItem, DataRowView).Item("PKCategorie").ToString)

        Values.Add("App", txtAdresse.APP)
        Values.Add("Rue", txtAdresse.Rue)
        Values.Add("Ville", txtAdresse.Ville)
        Values.Add("CodePostal", txtAdresse.CPPostal)
        Values.Add("Province", txtAdresse.Province)

        Values.Add("AppSec", txtAdressSec.APP)
        Values.Add("RueSec", txtAdressSec.Rue)
        Values.Add("VilleSec", txtAdressSec.Ville)
        Values.Add("CodePostalSec", txtAdressSec.CPPostal)
        Values.Add("ProvinceSec", txtAdressSec.Province)
        Values.Add("ShowRemarqueInFacture", chkShowInFact.Checked)

        Values.Add("NomSalut", txtNomSalut.Text)
        Values.Add("ProprioActio", txtProprioActio.Text)
        Values.Add("AttDe", txtEnvoiAtt.Text)

        ' Stores the selected value object as-is, unlike the other keys, which are converted to
        ' strings.
        Values.Add("CodeSalut", cbSalutation.SelectedValue)
        Values.Add("PermisConduire", txtPermisConduite.Text)

        Values.Add("AntecedentsNote", txtNoteAntecedents.Text)
        Values.Add("ContratNote", txtNoteContrat.Text)
        Values.Add("AnnuleNote", txtNoteDejaAnnul.Text)
        Values.Add("ConsentementNote", txtNoteCote.Text)
        Values.Add("FalliteNote", txtFallite.Text)
        Values.Add("PropoConsNote", txtPropoCons.Text)

        Values.Add("Occupation", cbOccupation.Text.ToString)
        Values.Add("Remarque", txtRemarque.Text)
        '******************
        Values.Add("DateNaissance", ucNaissance.DateNullInMySqlString)
        'Order is important Here. The First true is keep, Secondhe Third one remove...

        If radUnknownAntecedents.Checked Then
            Values.Add("Antecedents", "N/A")
        ElseIf radYesAntecedents.Checked Then
            Values.Add("Antecedents", "Y")
        Else
            Values.Add("Antecedents", "N")
        End If

        ' Each tri-state group stores N/A for Unknown, Y for Yes, and N for anything else,
        ' including no button checked. LoadPersonne maps Y and N back and treats any other value
        ' as Unknown.
        If radUnknownContrat.Checked Then
            Values.Add("Contrat", "N/A")
        ElseIf radYesContrat.Checked Then
            Values.Add("Contrat", "Y")
        Else
            Values.Add("Contrat", "N")
        End If

        If radUnknownCote.Checked Then
            Values.Add("Consentement", "N/A")
        ElseIf radYesCote.Checked Then
            Values.Add("Consentement", "Y")
        Else
            Values.Add("Consentement", "N")
        End If

        If radUnknownDejaAnnul.Checked Then
            Values.Add("Annule", "N/A")
        ElseIf radYesDejaAnnul.Checked Then
            Values.Add("Annule", "Y")
        Else
            Values.Add("Annule", "N")
        End If

        If rbUnknownFallite.Checked Then
            Values.Add("Fallite", "N/A")
        ElseIf rbYesFallite.Checked Then
            Values.Add("Fallite", "Y")
        Else
            Values.Add("Fallite", "N")
        End If

        If rbUnknownPropoCons.Checked Then
            Values.Add("PropoCons", "N/A")
        ElseIf rbYesPropoCons.Checked Then
            Values.Add("PropoCons", "Y")
        Else
            Values.Add("PropoCons", "N")
        End If
        '******************
        m_PKPersonne = mEvroren.G_DBConnection.Insert("Clients", Values)

        ' Records the insert for this employee and client file, with the new client key as the
        ' only dictionary key.
        mEvroren.Log(m_user.ID, 4, FicheClient, 0, New Dictionary(Of String, Object) From {{m_PKPersonne.ToString, String.Empty}})

        ' E-mails and phone numbers are saved only after the insert, because they need the new
        ' client key.
        ucEmailCie.Client = m_PKPersonne
        ucEmailCie.SaveEmails()
        ucpcNumber.SetClient = m_PKPersonne
        ucpcNumber.SaveNumbers()

        Return m_PKPersonne
    End Function

    ''' <summary>
    ''' Applies a new language to the occupation list and to every translated control. A translation
    ''' entry whose control cannot be found or assigned is caught and skipped, so the remaining
    ''' entries still apply.
    ''' </summary>
    Public Sub ChangeLange(ByVal idNewLangue As Integer, ByVal NewLang As String, ByVal NewLandCode As String)
        Dim tmp As Control
        Dim aLangue As e_Langue
        aLangue = idNewLangue

        ' Replaces the last two characters of the display column with the new code; for example
        ' "DescFR" with "EN" becomes "DescEN", so the code is expected to be two characters.
        cbOccupation.DisplayMember = cbOccupation.DisplayMember.Substring(0, cbOccupation.DisplayMember.Length - 2) & NewLandCode
        For Each L As cLangue In m_lstLangueControl
            Try
                ' An empty code targets the card itself. A dotted code is walked through nested
                ' Controls collections, skipping any segment equal to the card's stripped name, so
                ' a path that starts with the card resolves from Me.
                If L.Code.IsNullOrEmpty Then
                    tmp = Me
                ElseIf InStr(L.Code, ".") > 0 Then
                    tmp = Me
                    For Each s As String In Split(L.Code, ".")
                        If (s <> StripName(Me.Name)) Then
                            tmp = tmp.Controls(s)
                        End If
                    Next
                Else
                    tmp = Me.Controls(L.Code)
                End If
                tmp.Text = L.TextLng(aLangue).ToString

            Catch ex As Exception

            End Try

        Next

    End Sub

    ''' <summary>
    ''' Resets the name, both addresses, the four notes, the four matching tri-state groups to
    ''' Unknown, the occupation (index -1 means none selected) and the birth date.
    ''' </summary>
    Public Sub Clear()
        txtPrenom.Clear()

        txtAdresse.Clear()
        txtAdressSec.Clear()
        txtNoteAntecedents.Clear()
        txtNoteContrat.Clear()
        txtNoteCote.Clear()
        txtNoteDejaAnnul.Clear()

        radUnknownAntecedents.Checked = True
        radUnknownContrat.Checked = True
        radUnknownCote.Checked = True
        radUnknownDejaAnnul.Checked = True

        cbOccupation.SelectedIndex = -1

        ucNaissance.Clear()
    End Sub

    ''' <summary>
    ''' Text boxes become read-only rather than disabled, so their text stays readable. Backgrounds
    ''' are reset to the window colour, which also clears any error colour left by validation.
    ''' </summary>
    Public Sub EnableAll(status As Boolean)
        txtAdresse.Read_Only = Not status
        txtAdressSec.Read_Only = Not status
        txtNoteAntecedents.ReadOnly = Not status
        txtNoteContrat.ReadOnly = Not status
        txtNoteCote.ReadOnly = Not status
        txtNoteDejaAnnul.ReadOnly = Not status
        ucpcNumber.IsInEditMode = status

        txtPrenom.ReadOnly = Not status
        cbOccupation.Enabled = status

        cbOccupation.BackColor = SystemColors.Window
        txtAdresse.BackColor = SystemColors.Window
        txtAdressSec.BackColor = SystemColors.Window
        txtNoteAntecedents.BackColor = SystemColors.Window
        txtNoteContrat.BackColor = SystemColors.Window
        txtNoteCote.BackColor = SystemColors.Window
        txtNoteDejaAnnul.BackColor = SystemColors.Window
        txtPrenom.BackColor = SystemColors.Window

        radNoAntecedents.Enabled = status
        radNoContrat.Enabled = status
        radNoCote.Enabled = status
        radNoDejaAnnul.Enabled = status
        radUnknownAntecedents.Enabled = status
        radUnknownContrat.Enabled = status
        radUnknownCote.Enabled = status
        radUnknownDejaAnnul.Enabled = status
        radYesContrat.Enabled = status
        radYesAntecedents.Enabled = status
        radYesCote.Enabled = status
        radYesDejaAnnul.Enabled = status

        ucNaissance.Enabled = status

    End Sub

    ''' <summary>
    ''' Jumps to full height with a single event delta; it does not change m_Extended, the buttons
    ''' or the timers.
    ''' </summary>
    Public Sub ExtendMeQuik()
        RaiseEvent DisplaySizeChange(Me.Position, BottomMarker.Top - Me.Height)
        Me.Height = BottomMarker.Top
    End Sub

    Public Sub LoadEmails()
        ucEmailCie.LoadEmailForm()
    End Sub

    ''' <summary>
    ''' Load all the person information based on it's PK
    ''' </summary>
    ''' <param name="PkPersonne">PK du client à charger</param>
    ''' <param name="Mode">Consultation, Edition ou Duplicata</param>
    Public Sub LoadPersonne(PkPersonne As Integer, Mode As e_Mode)
        Dim i As Integer = 0
        m_PKPersonne = PkPersonne
        btGestionAddresse.Visible = True
        btGestionAddresse.Enabled = True

        ' Reads the client row by its integer key; row 0 must exist, because every field below
        ' reads it without a check.
        m_data = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM Clients WHERE PKClient = " & PkPersonne.ToString, False)
        m_disableAll = True
        m_Mode = Mode
        ShowRelationButtons()
        ' Consultation makes the fields read-only before they are filled; EnabledStatus reapplies
        ' this whenever the card expands.
        If Mode = e_Mode.Consultation Then EnableAll(False)
        txtAdresse.APP = m_data.Rows(0).Item("App").ToString()
        txtAdresse.Rue = m_data.Rows(0).Item("Rue").ToString()
        txtAdresse.Ville = m_data.Rows(0).Item("Ville").ToString()
        txtAdresse.CPPostal = m_data.Rows(0).Item("CodePostal").ToString()
        txtAdresse.Province = m_data.Rows(0).Item("Province").ToString()

        txtAdressSec.APP = m_data.Rows(0).Item("AppSec").ToString()
        txtAdressSec.Rue = m_data.Rows(0).Item("RueSec").ToString()
        txtAdressSec.Ville = m_data.Rows(0).Item("VilleSec").ToString()
        txtAdressSec.CPPostal = m_data.Rows(0).Item("CodePostalSec").ToString()
        txtAdressSec.Province = m_data.Rows(0).Item("ProvinceSec").ToString()

        txtNomSalut.Text = m_data.Rows(0).Item("NomSalut").ToString()
        txtEnvoiAtt.Text = m_data.Rows(0).Item("AttDe").ToString()

        ' Key values are assigned as strings to match the text keys bound in the Load handler, so
        ' that handler must run before this one for the combos to select anything.
        cbSalutation.SelectedValue = m_data.Rows(0).Item("CodeSalut").ToString()
        cbCommPar.SelectedValue = m_data(0).Item("FKClientCommunicationList").ToString

        txtWebSite.Text = m_data(0).Item("SiteWeb").ToString
        cbCategorie.SelectedValue = m_data(0).Item("FKCategorie").ToString

        ucEmailCie.Client = m_PKPersonne
        ucEmailCie.LoadEmailMain()
        ucpcNumber.SetClient = m_PKPersonne
        ucpcNumber.LoadPhoneForm()

        txtNoteAntecedents.Text = m_data.Rows(0).Item("AntecedentsNote").ToString()
        txtNoteContrat.Text = m_data.Rows(0).Item("ContratNote").ToString()
        txtNoteCote.Text = m_data.Rows(0).Item("ConsentementNote").ToString()
        txtNoteDejaAnnul.Text = m_data.Rows(0).Item("AnnuleNote").ToString()
        txtFallite.Text = m_data.Rows(0).Item("FalliteNote").ToString
        txtPropoCons.Text = m_data.Rows(0).Item("PropoConsNote").ToString

        ' CBool needs a non-null value in ShowRemarqueInFacture.
        chkShowInFact.Checked = CBool(m_data.Rows(0).Item("ShowRemarqueInFacture"))

        Dim nom As String
        ' Joins and trims both parts; for example Prenom "A" with an empty Nom gives "A " and then
        ' "A".
        nom = m_data.Rows(0).Item("Prenom").ToString.Trim & " " & m_data.Rows(0).Item("Nom").ToString.Trim
        txtPrenom.Text = nom.Trim
        txtRemarque.Text = m_data.Rows(0).Item("Remarque").ToString

        cbOccupation.Text = m_data.Rows(0).Item("Occupation").ToString
        txtProprioActio.Text = m_data.Rows(0).Item("ProprioActio").ToString

        ' Y and N select the matching button; any other stored value, including N/A or empty,
        ' selects Unknown.
        If CStr(m_data.Rows(0).Item("Antecedents").ToString) = "Y" Then
            radYesAntecedents.Checked = True
        ElseIf CStr(m_data.Rows(0).Item("Antecedents").ToString) = "N" Then
            radNoAntecedents.Checked = True
        Else
            radUnknownAntecedents.Checked = True
        End If

        If CStr(m_data.Rows(0).Item("Contrat").ToString) = "Y" Then
            radYesContrat.Checked = True
        ElseIf CStr(m_data.Rows(0).Item("Contrat").ToString) = "N" Then
            radNoContrat.Checked = True
        Else
            radUnknownContrat.Checked = True
        End If

        If CStr(m_data.Rows(0).Item("Consentement").ToString) = "Y" Then
            radYesCote.Checked = True
        ElseIf CStr(m_data.Rows(0).Item("Consentement").ToString) = "N" Then
            radNoCote.Checked = True
        Else
            radUnknownCote.Checked = True
        End If
        If CStr(m_data.Rows(0).Item("Annule").ToString) = "Y" Then
            radYesDejaAnnul.Checked = True
        ElseIf CStr(m_data.Rows(0).Item("Annule").ToString) = "N" Then
            radNoDejaAnnul.Checked = True
        Else
            radUnknownDejaAnnul.Checked = True
        End If

        If CStr(m_data.Rows(0).Item("Fallite").ToString) = "Y" Then
            rbYesFallite.Checked = True
        ElseIf CStr(m_data.Rows(0).Item("Fallite").ToString) = "N" Then
            rbNonFallite.Checked = True
        Else
            rbUnknownFallite.Checked = True
        End If

        If CStr(m_data.Rows(0).Item("PropoCons").ToString) = "Y" Then
            rbYesPropoCons.Checked = True
        ElseIf CStr(m_data.Rows(0).Item("PropoCons").ToString) = "N" Then
            rbNonPropoCons.Checked = True
        Else
            rbUnknownPropoCons.Checked = True
        End If

        ucNaissance.Value = mEvroren.EvrorenCDate(m_data.Rows(0).Item("DateNaissance"))

        ' The title is the relation description in the employee's language, read from
        ' LstRelationIndividu using the row's FKRelIndividu.
        Title = G_DBConnection.GetDataScalar("SELECT Desc" & m_user.CodeLangueCourrante & " FROM LstRelationIndividu WHERE PKRelIndividu = " & m_data(0).Item("FKRelIndividu").ToString).ToString()

        ' After a client is loaded, leaving the name box no longer runs the name check or its
        ' colouring.
        RemoveHandler txtPrenom.LostFocus, AddressOf txtNom_Validating

    End Sub

    ''' <summary>
    ''' Reapplies the collapsed height at once when the card is not extended, reporting the delta
    ''' and disabling the detail fields as a finished shrink does.
    ''' </summary>
    Public Sub RestoreMe()
        If Not Me.m_Extended Then
            RaiseEvent DisplaySizeChange(Me.Position, TopMarker.Top - Me.Height)
            Me.Height = TopMarker.Top
            EnabledStatus(False)
        End If
    End Sub
#End Region

End Class
