Imports FonctionCSharp

Public Class frmPhoneClient

    ''' <summary>
    ''' Liste des contrôles permettant la gestion d'un numéro de téléphone
    ''' </summary>
    Dim lstDisplay As New List(Of ucPhoneDisplay)
    Dim lstRemoved As New List(Of ucPhoneDisplay)

    Public Event PhoneChange(ByVal Number As String, ByVal PhoneType As String, ByVal Poste As String, ByVal CanCall As Boolean, ByVal CanSMS As Boolean)
    Public Event CallNumber(ByVal Number As String)
    Public Event StartSMSChat(ByVal Number As String)
    ''' <summary>
    ''' Indique au gestionnaire d'événement que la tâche se termine et que le focus n'est plus utile
    ''' </summary>
    Public Event NoMoreFocused()
    ' Track the curent display depending on the corporation and the side
    Dim m_FKClient As Integer
    Dim m_FKFace As Integer = 0
    ' Define if process is added or modified
    Dim m_FaceType As e_TypeFace = e_TypeFace.Aucun


    ''' <summary>
    ''' Vertical position of the next row. A value of 0 means no row is placed yet.
    ''' </summary>
    Dim CurrentTop As Integer = 0

    Dim LastSelectedPhone As ucPhoneDisplay

    Dim MainPhone As ucPhoneDisplay
    ''' <summary>
    ''' Hauteur minimal du formulaire
    ''' </summary>
    Dim minHeight As Integer = 80
    ''' <summary>
    ''' Sert pour le primary key de la table PhoneNumber (l'identifiant distant n'étant pas créé facilement sans SQL)
    ''' </summary>
    Dim fakeFKPhone As Integer = -1

    Dim CanEdit As Boolean = False
    ''' <summary>
    ''' Détermine si on peut éditer les numéros de téléphones
    ''' </summary>
    Public WriteOnly Property IsEditable() As Boolean
        Set(value As Boolean)
            CanEdit = value
            btnAdd.Visible = value
            btnRemove.Visible = value
            For Each display In lstDisplay
                display.txtPhone.ReadOnly = Not value
                display.txtPoste.ReadOnly = Not value
                display.cbTypePhone.Read_Only = Not value
            Next
        End Set
    End Property
    ''' <summary>
    ''' on lui donne le ID du poste occupé
    ''' </summary>
    Public WriteOnly Property SetFKFace() As Integer
        Set(value As Integer)
            m_FKFace = value
        End Set
    End Property
    ''' <summary>
    ''' on lui donne le type du poste occupé
    ''' </summary>
    Public WriteOnly Property SetTypeFace() As e_TypeFace
        Set(value As e_TypeFace)
            m_FaceType = value
        End Set
    End Property
    ''' <summary>
    ''' Permet de connaître les numéro de téléphone 
    ''' qui vont être enregistrés une fois l'enregistrement fait
    ''' </summary>
    Public Function listOfNumber() As List(Of String)
        Dim liste As New List(Of String)
        For Each display In lstDisplay
            liste.Add(display.GetNumber)
        Next
        ' Empty entries from blank rows are left out of the list.
        liste.RemoveAll(Function(str) String.IsNullOrEmpty(str))
        Return liste
    End Function

    ''' <summary>
    ''' Récupère tous les numéros de téléphones associes à une entreprise
    ''' </summary>
    Public Sub LoadNumbers()
        Dim strQuery = "SELECT PKPhoneNumber, Number, FKPhoneNumberType, Main, FKClient, Poste, IFNULL(ConvertValue,'') AS ConvertValue" & vbCrLf & _
                "FROM PhoneNumber" & vbCrLf & _
                "WHERE Actif = 1" & vbCrLf & _
                "  {0}" & vbCrLf & _
                "ORDER BY Main DESC"
        Dim strFilter As String = String.Concat("AND FKClient = ", m_FKClient)

        Dim DataTable = G_DBConnection.GetDataTable(String.Format(strQuery, strFilter), False)
        For Each Row As DataRow In DataTable.Rows
            AddRow(Row)
        Next
        SetLogParameter()
    End Sub
    ''' <summary>
    ''' On sauvegarde les données non encore sauvegardées
    ''' </summary>
    Public Sub SavePhone()
        For Each item As ucPhoneDisplay In lstDisplay
            item.Save()
        Next
        ' Each row is saved before the active flags are reset, so the flags match lstDisplay at
        ' the moment of saving.
        UpdateClientBD()
    End Sub

    ''' <summary>
    ''' permett d'ajouter un numéro à la suite de la validation d'une nouvelle entreprise
    ''' </summary>
    Public Sub AddNumber(ByVal PKClient As Integer)
        ' The new client key is assigned before each save.
        For Each item As ucPhoneDisplay In lstDisplay
            item.FKClient = PKClient
            item.Save()
        Next
    End Sub
    Public Sub LoadMainNumber()
        If Not MainPhone Is Nothing Then
            MainPhone.RaiseNumberChange()
        Else
            ' No main number: the host gets "Aucun" and both actions disabled.
            RaiseEvent PhoneChange("Aucun", "", "", False, False)
        End If

    End Sub
    ''' <summary>
    ''' Mise à jour du fkclient dans tout les controles enfant
    ''' </summary>
    ''' <param name="newPKClient"></param>
    Public Sub updateNewClient(ByVal newPKClient As Integer)
        For Each disp As ucPhoneDisplay In lstDisplay
            disp.FKClient = newPKClient
        Next
    End Sub
    Public Sub SwitchClient(ByVal newPKClient As Integer)
        ' Does nothing while no positive client key is set, so rows of a client not yet saved are
        ' kept.
        If m_FKClient > 0 Then
            m_FKClient = newPKClient
            ClearNumbers()
            LoadNumbers()
        End If

    End Sub

    ''' <summary>
    ''' Permet de sélectionner les numéros déjà associés à une entreprise
    ''' </summary>
    ''' <param name="user">Utilisé pour afficher le numéro de téléphone associés aux ERP (Convert)</param>
    ''' <param name="FKClient">Entreprise à laquelle appartiennent les numéros de téléphones</param>
    Public Sub New(ByRef user As cEmployee, ByRef FKClient As Integer)

        ' Cet appel est requis par le concepteur.
        m_user = user
        m_FKClient = FKClient
        InitializeComponent()
        ' Bindings need the labels that InitializeComponent creates, so this call must come after
        ' it.
        databind()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
    ''' <summary>
    ''' Enlève tous les numéros de téléphones de la vue
    ''' </summary>
    Private Sub ClearNumbers()
        ' The cast requires the panel to hold only ucPhoneDisplay controls.
        For Each c As ucPhoneDisplay In pnlPhoneDisplay.Controls
            RemoveHandler c.NewMainDecided, AddressOf MainChanged
            RemoveHandler c.AsFocus, AddressOf focusedChanged
            RemoveHandler c.PhoneChanged, AddressOf PhoneTextChange
            RemoveHandler c.NoMoreFocus, AddressOf btnAdd_LostFocus
        Next
        ' Removal goes by index because removing inside a For Each over the same collection would
        ' fail.
        While pnlPhoneDisplay.Controls.Count > 0
            Dim ctl As Control = pnlPhoneDisplay.Controls(0)
            pnlPhoneDisplay.Controls.RemoveAt(0)
            ctl.Dispose()
        End While
        MainPhone = Nothing
        lstDisplay.Clear()
        AdjustFormSize()
        ' With the list just cleared, this only resets CurrentTop to 0, so the next added row
        ' becomes main.
        RepositionUC()

    End Sub


    ''' <summary>
    ''' Met à jour le numéro de l'entreprise pour tous les contrôles
    ''' </summary>
    Private Sub UpdateClient()

        If lstDisplay.Count > 0 Then

            For Each item As ucPhoneDisplay In lstDisplay
                item.FKClient = m_FKClient
            Next
        End If

    End Sub

    Private Sub databind()
        lblNumero.DataBindings.Add("BackColor", Me, "BackColor")
        lblMain.DataBindings.Add("BackColor", Me, "BackColor")
        lblType.DataBindings.Add("BackColor", Me, "BackColor")
        lblPoste.DataBindings.Add("BackColor", Me, "BackColor")
        pnlPhoneDisplay.DataBindings.Add("BackColor", Me, "BackColor")

    End Sub

    Private Sub frmPhone_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadNumbers()
    End Sub
    ''' <summary>
    ''' Créer une nouvelle ligne de téléphone en y associant un numéro déjà existant
    ''' </summary>
    ''' <param name="PhoneRow">Provient de la table du même nom. N'est pas créé si le contrôle est vide.</param>
    Private Sub AddRow(Optional ByRef PhoneRow As DataRow = Nothing)

        pnlPhoneDisplay.SuspendLayout()
        ' Locations in an auto-scrolled panel are relative to the scrolled view. Scrolling back to
        ' the top keeps CurrentTop in the panel's own coordinates.
        pnlPhoneDisplay.VerticalScroll.Value = 0

        Dim Main As Boolean = False
        ' The first row placed while CurrentTop is 0 becomes the main one. LoadNumbers orders by
        ' Main DESC, so the stored main number is loaded first.
        If CurrentTop = 0 Then
            Main = True
        End If

        Dim newDisplay As New ucPhoneDisplay(PhoneRow, m_FKClient, m_user.CodeLangueCourrante, Main)
        newDisplay.BackColor = Me.BackColor
        ' Leaves room for the vertical scroll bar so a row still fits once the panel starts
        ' scrolling.
        newDisplay.Width = pnlPhoneDisplay.Width - SystemInformation.VerticalScrollBarWidth

        newDisplay.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        AddHandler newDisplay.NewMainDecided, AddressOf MainChanged
        AddHandler newDisplay.AsFocus, AddressOf focusedChanged
        AddHandler newDisplay.PhoneChanged, AddressOf PhoneTextChange
        AddHandler newDisplay.SMSButtonPress, AddressOf SMSClick
        AddHandler newDisplay.C2CButtonPress, AddressOf C2CClick
        AddHandler newDisplay.NoMoreFocus, AddressOf btnAdd_LostFocus
        lstDisplay.Add(newDisplay)
        newDisplay.Location = New Point(0, CurrentTop)
        CurrentTop += newDisplay.Height
        ' Read-only state is set when a row is created, and again on the loaded rows by IsEditable.
        newDisplay.txtPhone.ReadOnly = Not CanEdit
        newDisplay.txtPoste.ReadOnly = Not CanEdit
        newDisplay.cbTypePhone.Read_Only = Not CanEdit
        pnlPhoneDisplay.Controls.Add(newDisplay)
        If Main = True Then
            MainPhone = newDisplay
        End If
        AdjustFormSize()
        If PhoneRow Is Nothing Then
            ' Rows not read from the table get negative keys: -1, then -2, and so on. They can
            ' never match a database key, and GetPKPhone > 0 tells loaded rows from new ones.
            newDisplay.SetPKPhone = fakeFKPhone
            fakeFKPhone -= 1
        End If
        pnlPhoneDisplay.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Permet d'afficher le prochain numéro de téléphone à la suite du autre après qu'un numéro a été supprimé
    ''' </summary>
    Private Sub RepositionUC()
        CurrentTop = 0
        For Each item As ucPhoneDisplay In lstDisplay
            item.Location = New Point(0, CurrentTop)
            CurrentTop += item.Height
            pnlPhoneDisplay.Controls.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' Ajuste la vue en fonction du nombre de numéro disponible
    ''' </summary>
    Private Sub AdjustFormSize()
        ' The minimum height holds the header and the first row. Rows 1 to 10 each add their
        ' height, and from row 11 on the panel scrolls. For example, 15 rows of 25 give 80 + 10 *
        ' 25 = 330.
        Dim ActualHeigth As Integer = minHeight, heighOfElement As Integer = 0
        For i As Integer = 0 To lstDisplay.Count - 1
            If i > 0 And i < 11 Then
                If heighOfElement = 0 Then
                    heighOfElement = lstDisplay(i).Height
                End If
                ActualHeigth += lstDisplay(i).Height
            ElseIf i = 11 Then
                Exit For
            End If

        Next
        Me.Height = ActualHeigth
    End Sub

    Private Sub MainChanged(ByRef FKPhone As Integer)
        For Each display In lstDisplay
            ' Every row receives the new main key, and MainPhone follows the row whose key
            ' matches.
            display.ChangeMain = FKPhone
            If display.GetPKPhone = FKPhone Then
                MainPhone = display
            End If
        Next

    End Sub

    Private Sub UpdateClientBD()
        Dim SQLQueryPhone = "FKClient = " & m_FKClient
        ' Every number of the client is first set inactive. The next statement turns back on only
        ' the keys still listed, so removed rows end with Actif = 0.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE PhoneNumber SET Actif = 0 WHERE " & SQLQueryPhone)

        ' With an empty list the second update is skipped, because an empty IN () is not valid
        ' SQL. Every number of the client then stays inactive.
        If lstDisplay.Any Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE PhoneNumber SET Actif = 1 WHERE " & SQLQueryPhone & " AND PKPhoneNumber IN (" _
                                                  & String.Join(",", lstDisplay.Select(Function(item) item.GetPKPhone.ToString).ToList) _
                                                  & ")")
        End If
    End Sub

    Private Function HasMain() As Boolean
        Dim Result As Boolean = False
        For Each item As ucPhoneDisplay In lstDisplay
            If item.isMain Then
                Return True
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Permet d'initialiser la table de log
    ''' </summary>
    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Private Sub frmPhone_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        For Each item As ucPhoneDisplay In lstDisplay
            RemoveHandler item.NewMainDecided, AddressOf MainChanged
            RemoveHandler item.AsFocus, AddressOf focusedChanged
            RemoveHandler item.PhoneChanged, AddressOf PhoneTextChange
            item.Dispose()
        Next
        For Each item As ucPhoneDisplay In lstRemoved
            RemoveHandler item.NewMainDecided, AddressOf MainChanged
            RemoveHandler item.AsFocus, AddressOf focusedChanged
            RemoveHandler item.PhoneChanged, AddressOf PhoneTextChange
            item.Dispose()
        Next
        RemoveHandler btClose.LostFocus, AddressOf btClose_LostFocus
    End Sub

    Private Sub focusedChanged(ByRef PhoneDisplay As ucPhoneDisplay)
        LastSelectedPhone = PhoneDisplay
    End Sub

    Private Sub btnRemove_Load(sender As Object, e As EventArgs) Handles btnRemove.MouseClick
        If Not LastSelectedPhone Is Nothing Then
            ' Only rows loaded from the database are kept for disposal on closing. New rows with
            ' negative keys are disposed once removed.
            If LastSelectedPhone.GetPKPhone > 0 Then
                lstRemoved.Add(LastSelectedPhone)
            End If
            lstDisplay.Remove(LastSelectedPhone)

            ' Removing the main number clears the host's display.
            If LastSelectedPhone.isMain Then
                If MainPhone Is LastSelectedPhone Then MainPhone = Nothing
                RaiseEvent PhoneChange("", "", "", False, False)
            End If
            pnlPhoneDisplay.Controls.Remove(LastSelectedPhone)
            RemoveHandler LastSelectedPhone.NewMainDecided, AddressOf MainChanged
            RemoveHandler LastSelectedPhone.AsFocus, AddressOf focusedChanged
            RemoveHandler LastSelectedPhone.PhoneChanged, AddressOf PhoneTextChange
            RemoveHandler LastSelectedPhone.NoMoreFocus, AddressOf btnAdd_LostFocus
            If LastSelectedPhone.GetPKPhone <= 0 Then LastSelectedPhone.Dispose()
            LastSelectedPhone = Nothing
            AdjustFormSize()
            RepositionUC()
        End If
    End Sub

    Private Sub btnAdd_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.LostFocus, btnRemove.LostFocus
        Dim hasFocus As Boolean = False
        For Each item As ucPhoneDisplay In lstDisplay
            If item.Focused Then
                hasFocus = True
                Exit For
            End If
        Next
        If btClose.Focused Then hasFocus = True
        If btnAdd.Focused Then hasFocus = True

        If Not hasFocus Then RaiseEvent NoMoreFocused()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.MouseClick
        AddRow()
        ' The row just added is always the last one in lstDisplay.
        lstDisplay(lstDisplay.Count - 1).cbTypePhone.Focus()
    End Sub


    Private Sub btClose_LostFocus(sender As Object, e As EventArgs) Handles btClose.LostFocus
        RaiseEvent NoMoreFocused()
    End Sub

    Private Sub btClose_MouseClick(sender As Object, e As MouseEventArgs) Handles btClose.MouseClick
        ' The handler is detached while focus moves to btnAdd, so that move does not raise
        ' NoMoreFocused. It is then raised once explicitly.
        RemoveHandler btClose.LostFocus, AddressOf btClose_LostFocus
        btnAdd.Focus()
        AddHandler btClose.LostFocus, AddressOf btClose_LostFocus
        btClose_LostFocus(Nothing, Nothing)
    End Sub

    Private Sub PhoneTextChange(ByVal PhoneText As String, ByVal Type As String, ByVal Poste As String, ByVal CanCall As Boolean, ByVal CanSMS As Boolean)
        RaiseEvent PhoneChange(PhoneText, Type, Poste, CanCall, CanSMS)
    End Sub

    Private Sub C2CClick(ByVal PhoneNumber As String)
        RaiseEvent CallNumber(PhoneNumber)
    End Sub

    Private Sub SMSClick(ByVal PhoneNumber As String)
        RaiseEvent StartSMSChat(PhoneNumber)
    End Sub

End Class
