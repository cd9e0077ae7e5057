''' <summary>
''' Shows a dialog that lists the quick messages of one branch and one message type, and returns the
''' text of the chosen message in the chosen language. On load, the message list is bound first,
''' then the type combo, then the filter combo. Each combo change rebuilds the list's RowFilter
''' through UpdateFiltre. OK and a single key press both close the dialog with an OK result only
''' when a message is selected, and the caller then reads Message.
''' </summary>
Public Class frmSelectQuickMessage

#Region "Properties"
    Private m_type As TypeQuickAutomatique
    Private m_succursaleID As Integer
    Private LangueToUse As String
#End Region

#Region "Public Properties"

    Public ReadOnly Property Message As String
        Get
            ' This is the Message column in LangueToUse, and it is only reliable after an OK
            ' result, because btnOk refuses to close with no selection.
            Return Me.lstMessage.SelectedValue.ToString
        End Get
    End Property

#End Region

#Region "Private Methods"

    Public Sub New(ByVal user As cEmployee, ByVal succursaleID As Integer, ByVal type As TypeQuickAutomatique, Optional ByRef Language As String = "")
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        m_user = user
        m_type = type
        m_succursaleID = succursaleID

        ' Without a language argument, the user's current language is used. The value becomes a
        ' column suffix, so it must match a column the query builds (EN or FR).
        If StringExtension.IsNullOrEmpty(Language) Then
            Me.LangueToUse = m_user.CodeLangueCourrante
        Else
            Me.LangueToUse = Language
        End If

        ' This runs after m_succursaleID is assigned, so the log carries this branch id.
        SetLogParameter()
    End Sub

    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
        LogInformation.SuccursaleID = m_succursaleID
    End Sub

    Private Sub frmSelectAutomaticMessage_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetDataBinding(New List(Of Control) From {lblMessage}, "BackColor")

        ' Each label is Code, a dash, and then the subject if it is not blank, or else the message
        ' with each 'æ' turned into ", ". For example, Code A, a blank subject and MessageEN
        ' "Yesæno" give "A-Yes, no".
        Dim sQuery As String = String.Format("SELECT *, 
   CONCAT(CODE, '-', IF(TRIM(IFNULL(TexteSujet,''))<>'',TexteSujet,REPLACE(MessageEN,'æ',', '))) AS 'CodeMessageEN', 
   CONCAT(CODE, '-', IF(TRIM(IFNULL(TexteSujet,''))<>'',TexteSujet,REPLACE(MessageFR,'æ',', '))) AS 'CodeMessageFR' 
FROM QuickMessage
WHERE FKSuccursale = {0} AND Type = '{1}' ORDER BY CONCAT(CODE, '-', IF(TRIM(IFNULL(TexteSujet,''))<>'',TexteSujet,REPLACE(Message{2},'æ',', ')));", m_succursaleID, m_type.ToString, m_user.CodeLangueCourrante)
        ' The list must be bound before cmbType gets its DataSource, because that binding fires
        ' SelectedIndexChanged, and UpdateFiltre casts this DataSource to a DataView.
        lstMessage.DataSource = BelmeRen.mEvroren.G_DBConnection.GetDataTable(sQuery, False).DefaultView
        lstMessage.DisplayMember = "CodeMessage" & LangueToUse
        lstMessage.ValueMember = "Message" & LangueToUse

        '****
        '** Charger les types
        '********************************************
        Dim dtType As New DataTable("lstType")
        dtType.Columns.Add(New DataColumn("Type", GetType(System.String)))
        dtType.Columns.Add(New DataColumn("DescFR", GetType(System.String)))
        dtType.Columns.Add(New DataColumn("DescEN", GetType(System.String)))
        ' The Type values are RowFilter expressions. The empty one adds no clause, which shows all
        ' types.
        dtType.Rows.Add("", "Tous", "All")
        dtType.Rows.Add("IsQuestionnaire=0", "Texte libre", "Free Text")
        dtType.Rows.Add("IsQuestionnaire=1", "Questionnaire", "Question")
        With cmbType
            .DisplayMember = "Desc" & LangueToUse
            .ValueMember = "Type"
            .DataSource = dtType
            ' The user's saved type is applied here. Changing the selection runs UpdateFiltre.
            .SelectedValue = m_user.GetTacheAutoType
        End With
        LoadFiltre()
        lstMessage.Focus()
    End Sub

    ''' <summary>
    ''' Charger les valuers de la combo box des filtres
    ''' </summary>
    Private Sub LoadFiltre()
        Dim sSql As String = "SELECT PKQuickMessageTaskFiltre, DescFR, DescEN
FROM QuickMessageTaskFiltre
WHERE {0};"
        Dim sFilter As String
        ' Only ContenuDeTache lists every task filter. Other types get row 1 alone, which
        ' UpdateFiltre ignores, so their list is never narrowed by task filter.
        If m_type = TypeQuickAutomatique.ContenuDeTache Then
            sFilter = "1 = 1"
        Else
            sFilter = "PKQuickMessageTaskFiltre = 1"
        End If
        Dim dt As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(sSql, sFilter), False)
        cbFiltre.ValueMember = "PKQuickMessageTaskFiltre"
        cbFiltre.DisplayMember = "Desc" & m_user.CodeLangueCourrante
        ' The DataSource is set last, after the members. Binding fires SelectedValueChanged, so
        ' the filter is applied now.
        cbFiltre.DataSource = dt
    End Sub

#End Region

#Region "Boutons"

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        If lstMessage.SelectedValue Is Nothing Then Return
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#End Region

    Private Sub frmSelectAutomaticMessage_ChangingLanguage(ByVal idNewLangue As Integer, ByVal strNewLangue As String, strNewCode As String) Handles Me.ChangingLanguage
        lstMessage.DisplayMember = "CodeMessage" & LangueToUse
        lstMessage.ValueMember = "Message" & LangueToUse
        cmbType.DisplayMember = "Desc" & m_user.CodeLangueCourrante
    End Sub

    ''' <summary>
    ''' A key equal to a Code, ignoring case, picks that message and confirms at once. Only
    ''' one-character codes can match. Only rows shown by the filter are scanned.
    ''' </summary>
    Private Sub lstMessage_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles lstMessage.KeyPress
        Dim r As DataRowView
        For Each r In CType(lstMessage.DataSource, DataView)
            If r("Code").ToString.ToLowerInvariant = e.KeyChar.ToString.ToLowerInvariant Then
                lstMessage.SelectedValue = r("Message" & LangueToUse).ToString
                ' The OK handler is reused here, so a key match closes the dialog the same way a
                ' click does.
                btnOk_Click(lstMessage, Nothing)
                Return
            End If
        Next
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        UpdateFiltre()
    End Sub

    Private Sub UpdateFiltre()
        Dim lststring As New List(Of String)()
        ' The SelectedIndex and null checks cover the moment during binding before the combo has a
        ' selection.
        If Not cmbType.DataSource Is Nothing AndAlso cmbType.SelectedIndex > -1 AndAlso Not StringExtension.IsNullOrEmpty(cmbType.SelectedValue.ToString) Then
            lststring.Add(cmbType.SelectedValue.ToString)
        End If

        ' The value 1 means no task filter, so only ids above 1 add a clause. For example, type
        ' "IsQuestionnaire=1" with filter 3 gives "IsQuestionnaire=1 AND FKQuickMessageTaskFiltre
        ' = 3".
        If Not cbFiltre.SelectedValue Is Nothing AndAlso cbFiltre.SelectedIndex > -1 AndAlso CInt(cbFiltre.SelectedValue) > 1 Then
            lststring.Add("FKQuickMessageTaskFiltre = " & cbFiltre.SelectedValue.ToString)
        End If

        If lststring.Count > 0 Then
            CType(lstMessage.DataSource, DataView).RowFilter = Join(lststring.ToArray, " AND ")
        Else
            ' An empty RowFilter shows every loaded row again.
            CType(lstMessage.DataSource, DataView).RowFilter = ""
        End If
    End Sub

    Private Sub cbFiltre_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbFiltre.SelectedValueChanged
        UpdateFiltre()
    End Sub
End Class
