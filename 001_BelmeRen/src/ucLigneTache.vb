''' <summary>
''' A user control that shows one task row from a DataRow. The constructor builds the label text
''' from the user's format preference, the codes of the employees assigned to the task, and columns
''' suffixed with the current language. Clicking the delete label archives the task for the current
''' employee. If the row names an employee to inform, it first inserts a reply task addressed to
''' that employee, then disables the row. Clicking edit hands the task to the hosting EvrorenForm,
''' and the background colour is copied from the parent on load and passed down to the child labels.
''' </summary>
Public Class ucLigneTache
    Private m_PKTache As Integer
    Private m_PkEmployer As Integer
    Private m_user As cEmployee
    Private m_LangueCourrante As String
    Private m_LigneTache As DataRow

    Public Sub New(ByRef rw As DataRow, ByVal LangueCourrante As String, ByRef user As cEmployee)
        InitializeComponent()
        ' The language, employee key, user and row are kept because the click handlers later need
        ' them to archive the task and build the reply.
        m_LangueCourrante = LangueCourrante
        m_PkEmployer = user.ID
        m_user = user
        m_LigneTache = rw
        Dim CodeUtils As String = String.Empty
        Try
            ' GROUP_CONCAT returns a comma-separated list of the CodeUtil of every employee
            ' assigned to this task; if the query throws, the catch leaves CodeUtils empty so the
            ' label is still built.
            CodeUtils = G_DBConnection.GetDataScalar("SELECT GROUP_CONCAT(E.`CodeUtil`) AS CodeUtils FROM TachesAQui AS T JOIN Employers AS E ON T.`FkEmployerAQui`=E.PKEmployer WHERE T.FKTache = " & rw("PKTache").ToString & ";", "").ToString
            ' The separator is added only when codes exist, so "AB,CD" becomes "AB,CD - " and an
            ' empty result adds nothing to the label.
            If CodeUtils.Length <> 0 Then CodeUtils &= " - "
        Catch ex As Exception
            CodeUtils = String.Empty
        End Try
        Dim FormatTache As String = user.GetPreferenceTacheFCString()
        ' The preference string supplies placeholders {0} to {7} in this argument order; the type,
        ' subtype and priority names are read from columns whose names have LangueCourrante
        ' appended.
        Dim contenu As String = String.Format(FormatTache, rw("DatePour").ToString, _
                                              CodeUtils, _
                                              rw("NomType" & m_LangueCourrante).ToString, _
                                              rw("FkConcernat").ToString, _
                                              rw("ShownContenu").ToString, _
                                              rw("NomSousType" & m_LangueCourrante).ToString, _
                                              rw("CodeType").ToString, _
                                              rw("PrioriteName" & m_LangueCourrante).ToString)
        ' Carriage returns and line feeds become spaces so the task shows on a single line.
        lblContenue.Text = contenu.Replace(vbCr, " ").Replace(vbLf, " ")
        lblDelete.Enabled = user.DoesHeHasThisUserRights("D_Client_Tache_CompleteDirect", -1, -1)
        m_PKTache = rw("PkTache")
        ' The colour strip depends on DatePour and the control's current BackColor, as computed by
        ' Tache.GetCouleur.
        lblCouleur.BackColor = Tache.GetCouleur(BackColor, EvrorenCDate(rw("DatePour")))
    End Sub

    Private Sub lblDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDelete.Click
        ' The reply task is created before the UPDATE, and ArchiveTache receives the employee key,
        ' so a non-zero value marks the task as completed by that employee.
        If MsgBox("Etes-vous sur de vouloir completer la tache?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            VerifyIfWarnWhenClosed()
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET ArchiveTache = " & m_PkEmployer.ToString & ", FkEmployerModifi = " & m_PkEmployer.ToString & ", DateModifier = '" & DateExtension.ToMysqlDateTimeString(G_DBConnection.GetCurrentDateTime) & "' WHERE PkTache = " & m_PKTache)
            UpdatePoliceTaskDate(CInt(m_LigneTache("FKFicheClient")))
            ' All labels are disabled afterwards so a completed row cannot be completed or edited
            ' again.
            lblContenue.Enabled = False
            lblCouleur.Enabled = False
            lblDelete.Enabled = False
            lblEdit.Enabled = False
        End If
    End Sub

    Private Sub VerifyIfWarnWhenClosed()
        ' Only "0" means nobody is to be informed; any other value triggers a reply task.
        If Not m_LigneTache("InformWHenCompleted").ToString = "0" Then
            CreateTacheReply(m_LigneTache)
        End If
    End Sub

    Private Sub CreateTacheReply(ByVal ligne As DataRow)
        Dim KeyInform As Dictionary(Of String, String)
        Dim KeyValueInfo As New Dictionary(Of String, String)
        Dim Timestamp As String = DateExtension.ToMysqlDateTimeString(G_DBConnection.GetCurrentDateTime)
        Dim PkInform As Integer
        Dim SoustypeInform As Integer = G_DBConnection.GetDataScalar("SELECT PkSousType FROM TachesSousType WHERE CodeType = 'InformMe'")
        ' The reply content repeats the client file, the policy, FkConcernat and the original
        ' content, each on its own line.
        KeyValueInfo.Add("Contenu", "Fiche client: " & ligne("FKFicheClient").ToString & " Police: " & ligne("FKPolice").ToString & vbCrLf & ligne("FkConcernat").ToString & vbCrLf & ligne("Contenu").ToString)
        KeyValueInfo.Add("FkConcernat", BelmeRen.GetTraduction("CustomStringCompletePar", "GestionTacheAjoutTache", m_user.LangueCourrante) & m_user.NomComplet)
        KeyValueInfo.Add("DateHeureCreation", Timestamp)
        KeyValueInfo.Add("DatePour", Timestamp)
        KeyValueInfo.Add("FkSousType", SoustypeInform.ToString)
        KeyValueInfo.Add("FkType", "4")
        KeyValueInfo.Add("FKEmployerDeQui", m_PkEmployer.ToString)
        ' The client file key is stored negated, so 57 is saved as -57.
        KeyValueInfo.Add("FKFicheClient", (CInt(ligne("FKFicheClient")) * -1).ToString)
        KeyValueInfo.Add("FKPolice", ligne("FKPolice").ToString)
        KeyValueInfo.Add("IsQuestionnaire", ligne("IsQuestionnaire").ToString)
        KeyValueInfo.Add("ClosingOf", ligne("NoMemoOriginal").ToString)
        PkInform = G_DBConnection.Insert("Taches", KeyValueInfo)

        ' After the insert, the new task's NoMemoOriginal is set to its own key, while ClosingOf
        ' keeps the memo number of the task being closed.
        G_DBConnection.Update("Taches", New Dictionary(Of String, String) From {{"NoMemoOriginal", PkInform.ToString}}, "PkTache = " & PkInform, False)
        KeyInform = New Dictionary(Of String, String)
        KeyInform.Add("FkTache", PkInform.ToString)
        ' The reply is assigned to the employee whose key is stored in InformWhenCompleted.
        KeyInform.Add("FkEmployerAQui", ligne("InformWhenCompleted").ToString)
        G_DBConnection.Insert("TachesAQui", KeyInform)
    End Sub

    Private Sub lblEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEdit.Click
        ' Outside an EvrorenForm the edit click does nothing.
        If TypeOf ParentForm Is EvrorenForm Then
            CType(ParentForm, EvrorenForm).EditTache(m_PKTache, m_LigneTache)
        End If
    End Sub

    Private Sub ucLigneTache_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        lblContenue.BackColor = BackColor
        lblDelete.BackColor = BackColor
        lblEdit.BackColor = BackColor
    End Sub

    Private Sub ucLigneTache_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The parent form takes precedence over a ucPILigne container; setting BackColor fires
        ' BackColorChanged, which recolours the labels.
        If TypeOf ParentForm Is EvrorenForm Then
            BackColor = CType(ParentForm, EvrorenForm).BackColor
        ElseIf TypeOf Parent Is ucPILigne Then
            BackColor = CType(Parent, ucPILigne).BackColor
        End If
    End Sub
End Class
