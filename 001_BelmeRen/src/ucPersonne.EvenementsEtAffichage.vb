Imports System.Windows.Forms
Imports BelmeRen.Windows

Partial Public Class ucPersonne
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The host receives this card itself, passed by reference, and only when the Copy address
    ''' button is clicked inside one of the two parent forms named in btCopyAdress_Click.
    ''' </summary>
    Public Delegate Sub ChangeToAddPrincEventHandler(ByRef sender As ucPersonne)
    ''' <summary>
    ''' For Extend, HeightModifier is the whole growth still to come, BottomMarker.Top minus the
    ''' current height, while each timer tick later reports its own step through DisplaySizeChange.
    ''' </summary>
    Public Delegate Sub ExtendEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    ''' <summary>
    ''' For Minimize, HeightModifier is TopMarker.Top minus the current height, so it is zero or
    ''' negative for a card that is taller than its collapsed size.
    ''' </summary>
    Public Delegate Sub MinimizeEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    ''' <summary>
    ''' Raised on every timer tick with that tick's signed step: positive while growing, negative
    ''' while shrinking.
    ''' </summary>
    Public Delegate Sub DisplaySizeChangeEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    ''' <summary>
    ''' Carries the card's Position and its current Height, so the host can close the gap the card
    ''' leaves, and the client key m_PKPersonne.
    ''' </summary>
    Public Delegate Sub DeleteMeEventHandler(ByVal Position As Integer, ByVal Height As Integer, ByVal PkClient As Integer)

    ''' <summary>
    ''' Both events pass on the phone number from the child phone control unchanged.
    ''' </summary>
    Public Delegate Sub SMSClickEventHandler(ByVal PhoneNumber As String)
    Public Delegate Sub C2CClickEventHandler(ByVal PhoneNumber As String)

#Region "MiniMize/Extend"
    Private Sub ucbtDown_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucbtDown.MouseClick
        ExtendMe()
    End Sub

    Private Sub ucbtUp_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucbtUp.MouseClick
        MinimizeMe()
    End Sub
#End Region

    ''' <summary>
    ''' Choosing a value in one of these four lists clears that list's error flag, if it had one, so
    ''' a marked field stops being flagged once the user corrects it.
    ''' </summary>
    Private Sub selectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSexe.SelectedIndexChanged, cbCategorie.SelectedIndexChanged, cbSalutation.SelectedIndexChanged, cbStatus.SelectedIndexChanged
        If TypeOf (sender) Is EvrorenCombobox AndAlso CType(sender, EvrorenCombobox).HisInError Then
            CType(sender, EvrorenCombobox).SetInError(False)
        End If
    End Sub

    Private Sub btCopyAdress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCopyAdress.Click
        Dim mParent As Form = Me.ParentForm
        ' The event is raised only when the parent form's full type name is one of these two; any
        ' other host form gets nothing.
        If mParent.GetType.ToString = "Intermediare.frmClientPersonnel" Or mParent.GetType.ToString = "Intermediare.frmClientCommercial" Then
            RaiseEvent ChangeToAddPrinc(Me)
        End If
    End Sub

    Private Sub btChangRel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btChangRel.Click
        ' Relation 1 and the current relation are left out, so the list holds only other choices.
        Dim DTRelation As DataTable = mEvroren.G_DBConnection.GetDataTable("SELECT PKRelIndividu, DescFR, DescEN FROM LstRelationIndividu WHERE Active AND PKRelIndividu <> 1 AND PKRelIndividu <> " & PKRelIndividus, False)

        If DTRelation.Rows.Count > 0 Then
            ' The display column name is built from the user's language code, so that code must
            ' match one of the selected Desc columns.
            Using frmDropDown As New frmPopupDropDown(m_user, GetTraduction("CustomStringChangeRelation", m_ParentFormName, m_user.LangueCourrante), DTRelation, "Desc" & m_user.CodeLangueCourrante, "PKRelIndividu", GetTraduction("CustomStringChangeRelation", m_ParentFormName, m_user.LangueCourrante))
            If frmDropDown.ShowDialog() = DialogResult.OK Then
                ' The new relation is kept only in PKRelIndividus and the title label; nothing in
                ' this handler writes it to the database.
                PKRelIndividus = CInt(frmDropDown.cboList.SelectedValue)
                ' The title is read from the chosen row's language column, the same column the
                ' drop-down displays.
                Title = DirectCast(frmDropDown.cboList.SelectedItem, DataRowView).Row("Desc" & m_user.CodeLangueCourrante).ToString
            Else
                Exit Sub
            End If
            End Using
        Else
            ' With no other relation available, a message is shown and the relation and title stay
            ' unchanged.
            MsgBox(GetTraduction("CustomStringAucuneRelation", m_ParentFormName, m_user.LangueCourrante))
            Exit Sub
        End If
    End Sub

    Private Sub btChangeTypeClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeTypeClient.Click

        ' The client type is changed only after the user answers Yes to the confirmation.
        If cMessageBox.Show(GetTraduction("CustomStringSureDeChangerType", m_ParentFormName, m_user.LangueCourrante), MessageBoxButtons.YesNo, m_user.LangueCourrante) = Windows.Forms.DialogResult.Yes Then
            ' The client row is matched on m_PKPersonne. The yellow back colour follows the update
            ' call.
            mEvroren.G_DBConnection.Update("Clients", New Collections.Generic.Dictionary(Of String, String) From {{"TypeClient", "Commercial"}}, "PKClient = " & m_PKPersonne, False)
            btChangeTypeClient.BackColor = Color.Yellow
        End If
    End Sub

    ''' <summary>
    ''' Requests from the child phone control go to the host with the number unchanged.
    ''' </summary>
    Private Sub ucpcNumber_CallNumber(ByVal Number As String) Handles ucpcNumber.CallNumber
        RaiseEvent C2CClick(Number)
    End Sub

    Private Sub ucpcNumber_ShowSMSConvo(ByVal Number As String) Handles ucpcNumber.ShowSMSConvo
        RaiseEvent SMSClick(Number)
    End Sub

    ''' <summary>
    ''' PKRelIndividus is read by btChangRel_Click to leave the current relation out of the list,
    ''' and by LoadPersonne to decide whether the relation button is shown.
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
    ''' Position is not used for layout here; it is echoed in every Extend, Minimize,
    ''' DisplaySizeChange and DeleteMe event so the host knows which card raised it.
    ''' </summary>
    Public Property Position As Integer
        Get
            Return _Position
        End Get
        Set(value As Integer)
            _Position = value
        End Set
    End Property

    ''' <summary>
    ''' The title has no field of its own: it lives in the lblTitre label.
    ''' </summary>
    Public Property Title As String
        Get
            Return lblTitre.Text
        End Get
        Set(value As String)
            lblTitre.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The user is passed on to the e-mail, phone and occupation child controls before the control
    ''' texts are translated. The timer step is 5 ms and each tick moves the height by 20 pixels,
    ''' and the card starts in the extended state.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, ByVal ParentFormName As String, ByVal Name As String)
        InitializeComponent()
        Me.Name = Name
        m_user = user
        m_ParentFormName = ParentFormName
        ' The language code is cached here and used by the Load lists, while btChangRel_Click and
        ' LoadPersonne read m_user.CodeLangueCourrante when they run.
        m_CodeLangueCourrante = m_user.CodeLangueCourrante
        m_Interval = 5
        m_HeightModifier = 20
        m_Extended = True
        ucEmailClient.User = user
        ucpcNumber.SetUser = user
        cbOccupation.m_user = user
        mEvroren.GetTraduction(Me, mEvroren.StripName(Me.Name), ParentFormName, New List(Of String))
    End Sub

    ''' <summary>
    ''' Fills the lists the card reads: categories, greetings, statuses, sexes, contact means,
    ''' professions and the control texts of the parent form.
    ''' </summary>
    Private Sub ucPersonne_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Without a connection or a user, the lists stay unbound and the later SelectedValue
        ' assignments find nothing to match.
        If G_DBConnection Is Nothing OrElse m_user Is Nothing Then Exit Sub
        Dim sDesc As String = "Desc" & m_CodeLangueCourrante
        ' The key columns are cast to CHAR so that the value members are strings, matching
        ' LoadPersonne, which sets SelectedValue from ToString.
        m_Categories = G_DBConnection.GetDataTable("SELECT CAST(PKCategorie AS CHAR) AS PKCategorie, DescFR, DescEN FROM Categories WHERE Active ORDER BY CustomOrder", False)
        m_Salutations = G_DBConnection.GetDataTable("SELECT Code, DescFR, DescEN FROM LstSalutation", False)
        m_Statuts = G_DBConnection.GetDataTable("SELECT Code, DescFR, DescEN FROM LstStatut ORDER BY CustomOrdre", False)
        m_SexeList = G_DBConnection.GetDataTable("SELECT Code, DescFR, DescEN FROM EvrorenPublic.CodeNonCSIO WHERE Groupe = 'Sexe'", False)
        ' Each entry holds the combo box, its table and its value column; all five share the
        ' language display column sDesc.
        For Each Item In {New Object() {cbCategorie, m_Categories, "PKCategorie"}, New Object() {cbSalutation, m_Salutations, "Code"}, New Object() {cbStatus, m_Statuts, "Code"}, New Object() {cbSexe, m_SexeList, "Code"},
                          New Object() {cbCommPar, G_DBConnection.GetDataTable("SELECT CAST(PKClientCommunicationList AS CHAR) AS PKClientCommunicationList, DescFR, DescEN FROM ClientCommunicationList", False), "PKClientCommunicationList"}}
            CType(Item(0), EvrorenCombobox).DataSource = CType(Item(1), DataTable).DefaultView
            CType(Item(0), EvrorenCombobox).DisplayMember = sDesc
            CType(Item(0), EvrorenCombobox).ValueMember = Item(2).ToString
        Next
        cbOccupation.LoadProfession(G_DBConnection, m_CodeLangueCourrante, True)
        m_lstLangueControl = G_DBConnection.LoadingLangue(m_ParentFormName, StripName(Me.Name))
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' The host decides what to do with the card; this handler only raises the event.
        RaiseEvent DeleteMe(Me.Position, Me.Height, m_PKPersonne)
    End Sub

    Private Sub ExtendMe()
        ' The opposite timer is stopped before this one starts, so a grow and a shrink never run
        ' at the same time; MinimizeMe does the same in reverse.
        ucbtDown.Visible = False
        ucbtUp.Visible = True
        timerGrowth.Interval = m_Interval
        timerShink.Stop()
        timerGrowth.Start()
        m_Extended = True
        RaiseEvent Extend(Me.Position, BottomMarker.Top - Me.Height)
    End Sub

    Private Sub MinimizeMe()
        ucbtDown.Visible = True
        ucbtUp.Visible = False
        timerShink.Interval = m_Interval
        timerGrowth.Stop()
        timerShink.Start()
        m_Extended = False
        RaiseEvent Minimize(Me.Position, TopMarker.Top - Me.Height)
    End Sub

    Private Sub timerGrowth_Tick(sender As Object, e As EventArgs) Handles timerGrowth.Tick
        ' The step is capped by the remaining distance: with a height of 290, BottomMarker.Top at
        ' 300 and a step of 20, Delta is 10 and the height ends at exactly 300, which then stops
        ' the timer.
        Dim Delta As Integer = Math.Min(m_HeightModifier, BottomMarker.Top - Me.Height)
        Me.Height += Delta
        RaiseEvent DisplaySizeChange(Me.Position, Delta)
        If Me.Height >= BottomMarker.Top Then timerGrowth.Stop()
    End Sub

    Private Sub timerShink_Tick(sender As Object, e As EventArgs) Handles timerShink.Tick
        ' Mirror of the growth step: with a height of 70 and TopMarker.Top at 60, Delta is 10 and
        ' the event reports -10.
        Dim Delta As Integer = Math.Min(m_HeightModifier, Me.Height - TopMarker.Top)
        Me.Height -= Delta
        RaiseEvent DisplaySizeChange(Me.Position, -Delta)
        If Me.Height <= TopMarker.Top Then timerShink.Stop()
    End Sub

    ''' <summary>
    ''' Loads the person PkPersonne from Clients into the card, with its e-mails and phone numbers.
    ''' The host sets PKRelIndividus first, as for ucCompagnie.
    ''' </summary>
    Public Sub LoadPersonne(PkPersonne As Integer, Mode As e_Mode)
        ' m_Mode is kept for SaveClient, which saves only in Edition mode.
        m_PKPersonne = PkPersonne
        m_Mode = Mode
        ' The key must exist in Clients, because Rows(0) throws when the query returns no row.
        m_data = G_DBConnection.GetDataTable("SELECT * FROM Clients WHERE PKClient = " & PkPersonne.ToString, False)
        Dim r As DataRow = m_data.Rows(0)
        txtNom.Text = r("Nom").ToString
        txtPrenom.Text = r("Prenom").ToString
        txtNomSalut.Text = r("NomSalut").ToString
        txtEnvoiAtt.Text = r("AttDe").ToString
        txtPermisConduite.Text = r("PermisConduire").ToString
        cbEmployeur.Text = r("Employeur").ToString
        cbOccupation.Text = r("Occupation").ToString
        txtRemarque.Text = r("Remarque").ToString
        txtWebSite.Text = r("SiteWeb").ToString
        txtAdresse.APP = r("App").ToString
        txtAdresse.Rue = r("Rue").ToString
        txtAdresse.Ville = r("Ville").ToString
        txtAdresse.CPPostal = r("CodePostal").ToString
        txtAdresse.Province = r("Province").ToString
        ' Each value is a string, so it selects an item only if it equals the list's string value
        ' member; an unmatched code leaves that list without a selection.
        cbSalutation.SelectedValue = r("CodeSalut").ToString
        cbStatus.SelectedValue = r("CodeStatut").ToString
        cbSexe.SelectedValue = r("Sexe").ToString
        cbCategorie.SelectedValue = r("FKCategorie").ToString
        cbCommPar.SelectedValue = r("FKClientCommunicationList").ToString
        ' These three columns must hold values that CBool can convert; a null value throws.
        chkShowInFact.Checked = CBool(r("ShowRemarqueInFacture"))
        chkShowInSearch.Checked = CBool(r("ShowInSearch"))
        chkSameAdd.Checked = CBool(r("SameAsPrinc"))
        ' Each entry holds a column prefix, its note box and its Yes, No and Unknown buttons. For
        ' "Annule", the note comes from AnnuleNote and the choice from Annule. Any value other
        ' than Y or N, empty included, selects Unknown.
        For Each Trio In {New Object() {"PermisPerdu", txtPermisPerdu, radYesPermisPerdu, RadNoPermisPerdu, radUnknownPermisPerdu}, New Object() {"Antecedents", txtNoteAntecedents, radYesAntecedents, radNoAntecedents, radUnknownAntecedents},
                          New Object() {"Contrat", txtNoteContrat, radYesContrat, radNoContrat, radUnknownContrat}, New Object() {"Consentement", txtNoteCote, radYesCote, radNoCote, radUnknownCote},
                          New Object() {"Annule", txtNoteDejaAnnul, radYesDejaAnnul, radNoDejaAnnul, radUnknownDejaAnnul}, New Object() {"Fallite", txtFallite, rbYesFallite, rbNonFallite, rbUnknownFallite},
                          New Object() {"PropoCons", txtPropoCons, rbYesPropoCons, rbNonPropoCons, rbUnknownPropoCons}}
            CType(Trio(1), EvrorenTextbox).Text = r(Trio(0).ToString & "Note").ToString
            Select Case r(Trio(0).ToString).ToString
                Case "Y" : CType(Trio(2), RadioButton).Checked = True
                Case "N" : CType(Trio(3), RadioButton).Checked = True
                Case Else : CType(Trio(4), RadioButton).Checked = True
            End Select
        Next
        ucNaissance.Value = EvrorenCDate(r("DateNaissance"))
        ucddDepuisLe.Value = EvrorenCDate(r("DateDepuisLe"))
        ' The client key is set on each child control before its load call, which uses it.
        ucEmailClient.Client = m_PKPersonne
        ucEmailClient.LoadEmailMain()
        ucpcNumber.SetClient = m_PKPersonne
        ' The phone numbers can be edited in every mode except Consultation.
        ucpcNumber.IsInEditMode = (Mode <> e_Mode.Consultation)
        ucpcNumber.LoadPhoneForm()
        ' This code only ever makes the two buttons visible, and it does so only outside Ajout and
        ' Duplicata and for users with the ChangeRelIndividu right; otherwise they keep their
        ' previous visibility.
        If Not (Mode = e_Mode.Ajout Or Mode = e_Mode.Duplicata) AndAlso m_user.DoesHeHasThisAdminRights("D_Gestion--ChangeRelIndividu", -1, -1) Then
            btChangRel.Visible = (PKRelIndividus <> 1)
            btChangeTypeClient.Visible = True
        End If
        ' The title comes from the row's stored FKRelIndividu, not from PKRelIndividus, so it
        ' shows the saved relation even when the host set a different PKRelIndividus beforehand.
        Title = G_DBConnection.GetDataScalar("SELECT Desc" & m_user.CodeLangueCourrante & " FROM LstRelationIndividu WHERE PKRelIndividu = " & r("FKRelIndividu").ToString).ToString()
    End Sub

    ''' <summary>
    ''' Edition writes the changed columns (UpdateClient) and returns the key; other modes save
    ''' nothing and return -1.
    ''' </summary>
    Public Function SaveClient(FicheClient As Integer) As Integer
        ' UpdateClient receives the client file number; the return value is the person's key when
        ' saved and -1 when nothing was saved.
        If m_Mode = e_Mode.Edition Then
            UpdateClient(FicheClient)
            Return m_PKPersonne
        End If
        Return -1
    End Function

End Class
