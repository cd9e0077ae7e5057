Public Class ucEmailDisplay
#Region "Declaration des Variables"

#End Region
#Region "Declaration des propriétés"
    Private Language As String
#End Region

#Region "Déclaration des variables privees"
    Private PKClient As Integer
    Dim eMailRow As DataRow
    Dim m_FKEMail As Integer
    ' <summary>
    ' <param>Confirmation Nouveau Client</param>
    ' </summary>
    Private NewClient As Boolean = False
#End Region

#Region "Déclaration des Events"
    Event NewMainDecided(ByRef FKeMail As Integer)
    Event AsFocus(ByRef eMailDisplay As ucEmailDisplay)
    Event eMailChanged(ByVal eMail As List(Of String), Type As List(Of String))
    Event NoMoreFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Retourne VRAI Si l'un des controles contenu dans le UCEmail à le focus
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Focused As Boolean
        Get
            ' This is true only while one of the child controls has focus, not the user control
            ' itself.
            Return hasFocus()
        End Get
    End Property
#End Region

#Region "Déclaration des propriétés"
    ' <summary>
    ' <param>Est-ce que l'eMail est le PRINCIPAL</param>
    ' </summary>
    Public WriteOnly Property ChangeMain As Integer
        Set(newfKeMail As Integer)
            ' Radio buttons in separate user controls are not grouped by Windows Forms. The parent
            ' must react to NewMainDecided and pass the new main key here to uncheck every other
            ' entry. This setter only ever unchecks.
            If newfKeMail <> m_FKEMail Then
                Me.rbMain.Checked = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Definie le langage à attribuer au eMail
    ''' </summary>
    ''' <value>Langage à Attribuer</value>
    ''' <remarks></remarks>
    Public WriteOnly Property ChangeLanguage As String
        Set(value As String)
            Language = value
            ' Language must match a column suffix of eMailType, for example "FR" gives "DescFR".
            Me.cbTypeEmail.DisplayMember = "Desc" + Language
        End Set
    End Property

    ''' <summary>
    ''' Definie le FK du client auquel est lié le eMail
    ''' </summary>
    ''' <value>PK du client auquel le eMail est lié</value>
    ''' <remarks></remarks>
    Public WriteOnly Property FKClient As Integer
        Set(value As Integer)
            PKClient = value
        End Set
    End Property

    ''' <summary>
    ''' Determine si le eMail est principal. RETURN :  TRUE si principal, FALSE sinon
    ''' </summary>
    ''' <value>N/A</value>
    ''' <returns>RETURN!! : Boolean </returns>
    ''' <remarks>Mettre à Jour toutes autres action</remarks>
    Public ReadOnly Property isMain As Boolean
        Get
            Return Me.rbMain.Checked
        End Get
    End Property

    ''' <summary>
    ''' Permet de récupérer le PK de le eMail
    ''' </summary>
    ''' <value>N/A</value>
    ''' <returns>RETURN!! : le PK du eMail </returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetPKeMail As Integer
        Get
            Return m_FKEMail
        End Get
    End Property

    ''' <summary>
    ''' Permet d'attribuer le PK à le eMail
    ''' </summary>
    ''' <value>PK à attribuer</value>
    ''' <returns>RETURN!! : le PK du eMail </returns>
    ''' <remarks></remarks>
    Public WriteOnly Property SetPKeMail As Integer
        Set(value As Integer)
            m_FKEMail = value
        End Set
    End Property
#End Region

    Public Sub New(ByRef rowInfo As DataRow, ByRef FKClient As Integer, ByRef Langue As String, Optional ByVal HisFirst As Boolean = False)

        Me.eMailRow = rowInfo
        If rowInfo IsNot Nothing Then m_FKEMail = CInt(rowInfo("PKeMail"))
        Me.PKClient = FKClient
        Me.Language = Langue
        InitializeComponent()
        ' Setting Checked here raises NewMainDecided and eMailChanged while the constructor is
        ' still running, before any caller can have subscribed, so those events reach no one.
        If HisFirst Then Me.rbMain.Checked = True

    End Sub

#Region "Gestion des controles"

    Private Sub ucEmailDisplay_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim tableType As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT PKeMailType,DescFR,DescEN FROM eMailType", False)

        ' The data source is bound before the row values are applied, so that setting
        ' SelectedValue to FKeMailType can find a matching item.
        Me.cbTypeEmail.DataSource = tableType
        Me.cbTypeEmail.DisplayMember = "Desc" + Language
        Me.cbTypeEmail.ValueMember = "PKeMailType"

        If Me.eMailRow IsNot Nothing Then
            Me.txtEMail.Text = Me.eMailRow.Item("eMail").ToString
            Me.cbTypeEmail.SelectedValue = Me.eMailRow.Item("FKeMailType")
            ' When the row is main, this raises NewMainDecided and eMailChanged during Load.
            Me.rbMain.Checked = CBool(Me.eMailRow.Item("Main"))
            Me.chkC28.Checked = CBool(Me.eMailRow.Item("C28"))
            Me.txtInfoAdd.Text = Me.eMailRow.Item("InfoAdditionnel").ToString
        End If
    End Sub

    Private Sub ucEmailDisplay_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus, cbTypeEmail.GotFocus, txtEMail.GotFocus, rbMain.GotFocus, chkC28.GotFocus, txtInfoAdd.GotFocus
        Me.BorderStyle = BorderStyle.FixedSingle
        RaiseEvent AsFocus(Me)
    End Sub

    Private Sub ucEmailDisplay_LostFocus(sender As Object, e As EventArgs) Handles chkC28.LostFocus, rbMain.LostFocus, txtEMail.LostFocus, cbTypeEmail.LostFocus, txtInfoAdd.LostFocus
        Me.BorderStyle = BorderStyle.None
        ' The border is cleared on every child focus loss. NoMoreFocus is raised only when no
        ' child still has focus.
        If hasFocus() = False Then
            RaiseEvent NoMoreFocus(sender, e)
        End If
    End Sub

    Private Function hasFocus() As Boolean
        Dim result As Boolean = False
        If Me.txtEMail.Focused = True Or Me.cbTypeEmail.Focused = True Or Me.rbMain.Focused = True Or chkC28.Focused = True Or txtInfoAdd.Focused = True Then
            result = True
        End If
        Return result
    End Function
#End Region

#Region "Gestion des evenements controles"
    Private Sub rbMain_CheckedChanged(sender As Object, e As EventArgs) Handles rbMain.CheckedChanged
        If Me.rbMain.Checked Then
            RaiseEvent NewMainDecided(m_FKEMail)
            ' The type text gets a ": " suffix, for example "Work" is sent as "Work: ".
            RaiseEvent eMailChanged(New List(Of String) From {Me.txtEMail.Text}, New List(Of String) From {Me.cbTypeEmail.Text + ": "})
        End If
    End Sub
#End Region

#Region "Gestion de la Db"

    ''' <summary>
    ''' Procede à la validation des données à enregistrer sur la base de données, puis à leur sauvegarde en base de données
    ''' <param name="TypeFace">TRUE : il vise un propriétaire. FALSE : Il vise un interlocuteur</param>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Save(ByRef FKProp As Integer, ByRef TypeFace As e_TypeFace)
        Dim insertRow As New Dictionary(Of String, Object)
        If Me.CanBeSaved Then
            insertRow.Add("eMail", Me.txtEMail.Text.Trim)
            insertRow.Add("FKeMailType", Me.cbTypeEmail.SelectedValue.ToString)
            insertRow.Add("Main", Me.rbMain.Checked)
            insertRow.Add("C28", Me.chkC28.Checked)
            insertRow.Add("InfoAdditionnel", Me.txtInfoAdd.Text.Trim)
            ' Owner link columns are written only for a real face type. With Aucun, the row
            ' carries only the client key.
            If TypeFace <> e_TypeFace.Aucun Then
                insertRow.Add("FKProp", FKProp.ToString)
                insertRow.Add("FaceType", CType(TypeFace, Integer).ToString)
            End If
            'NB: AjOUT : Ajout du FKEmployer 
            If TypeOf (Me.ParentForm) Is EvrorenForm Then insertRow.Add("FKEmployer", CType(Me.ParentForm, EvrorenForm).m_user.iD.ToString)
        End If
        ' CanBeSaved adds at least five entries, so this test is false exactly when nothing was
        ' collected.
        If insertRow.Count > 1 Then
            insertRow.Add("FKClient", Me.PKClient.ToString)
            ' A row is inserted only when CanBeSaved passed, since insertRow is otherwise empty.
            ' The new key then replaces m_FKEMail, so GetPKeMail returns the inserted row from
            ' here on.
            Dim PK As Integer = G_DBConnection.Insert("eMail", insertRow)
            Me.m_FKEMail = PK
        End If
        ' Actualiser le flag actif du eMail
        If Me.eMailRow IsNot Nothing Then
            ' The old row is deactivated only after the insert and only if it belongs to the
            ' current client. Because this checks AsModification rather than CanBeSaved, clearing
            ' the address still deactivates the old row without inserting a new one.
            If CInt(Me.eMailRow("FKClient")) = Me.PKClient And Me.AsModification Then G_DBConnection.Update("eMail", New Dictionary(Of String, String) From {{"Actif", "0"}}, " PKeMail = " + Me.eMailRow("PKeMail").ToString, False)
        End If
    End Sub

    ' <summary>
    ' <param>Controle si le Client à enregistré est valide</param>
    ' </summary>
    Private Function CanBeSaved() As Boolean
        Dim result As Boolean = False
        If Me.txtEMail.Text.Trim <> "" Then
            If Me.eMailRow Is Nothing Then
                result = True
                ' Vérification si la modification est valide
            ElseIf Me.AsModification Then
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Dictionary("eMail") = Me.txtEMail.text.tostring<br></br>
    ''' Dictionary("FKeMailType") = Ctype(Me.cbTypeEmail.SelectetValue,Integer).Tostring<br></br>
    ''' Dictionary("Main") = Me.rbMain.checked<br></br>
    ''' Dictionary("FKClient") = Me.IClient)<br></br>
    ''' Dictionary("C28") = Me.chkC28.checked<br></br>
    ''' Dictionary("InfoAdditionnel") = Me.txtInfoAdd.text
    ''' </summary>
    ''' <remarks></remarks>
    Private Function AsModification() As Boolean
        Dim result As Boolean = False
        If Me.eMailRow IsNot Nothing Then
            ' Any difference in the six fields, including a change of client, counts as a
            ' modification. The address is compared after trimming.
            If Not Me.eMailRow("eMail").ToString.Trim = Me.txtEMail.Text.Trim Or Not Me.eMailRow("FKeMailType").ToString.Trim = Me.cbTypeEmail.SelectedValue.ToString Or Not CBool(Me.eMailRow("Main")) = Me.rbMain.Checked Or Not CInt(Me.eMailRow("FKClient")) = Me.PKClient Or Not CBool(Me.eMailRow("C28")) = Me.chkC28.Checked Or Not Me.txtInfoAdd.Text.Trim = Me.eMailRow("InfoAdditionnel").ToString Then result = True
        End If
        Return result
    End Function

#End Region

    Private Sub txtEMail_TextChanged(sender As Object, e As EventArgs) Handles txtEMail.TextChanged
        ' The parent is told about address edits only for the main entry.
        If Me.rbMain.Checked Then
            RaiseEvent eMailChanged(New List(Of String) From {Me.txtEMail.Text}, New List(Of String) From {Me.cbTypeEmail.Text + ": "})
        End If
    End Sub

    Private Sub cbTypeEmail_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbTypeEmail.SelectedValueChanged
        If Me.rbMain.Checked Then
            RaiseEvent eMailChanged(New List(Of String) From {Me.txtEMail.Text}, New List(Of String) From {Me.cbTypeEmail.Text + ": "})
        End If
    End Sub
End Class
