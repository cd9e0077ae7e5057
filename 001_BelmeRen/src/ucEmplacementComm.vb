' A user control that edits the commercial coverage record for one location, keyed by location
' number, sequence, client file and policy. LoadInfo stores the four keys, loads the matching
' CommEmplacement row (inserting one when none exists), copies its columns into the bound boxes,
' and binds the CommEmpBatiment building rows to the grid. Once loading ends, edits to the boxes
' are collected by column name. SaveData writes the grid's changes and then only the collected
' columns of the single CommEmplacement row. LoadInfo must run before SaveData or the add button,
' since both rely on the tables it loads.
Imports System.Collections.Generic

Public Class ucEmplacementComm
    Dim NoEmp As Integer
    Dim DlSequence As Integer
    Dim FKFicheClient As Integer
    Dim NoPolice As Integer
    Dim m_TableEmpBatiment As cEvrorenDataTable
    Dim m_user As cEmployee
    Dim InfoEmpGaranti As cEvrorenDataTable
    ''' <summary>
    ''' Pending column-name-to-value changes for the CommEmplacement row; a field edited several
    ''' times keeps only its last value.
    ''' </summary>
    Dim DictioUpdate As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Starts True so change events raised while controls are being filled are not recorded as user
    ''' edits.
    ''' </summary>
    Dim Loading As Boolean = True

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Public Sub LoadInfo(ByVal Emplacement As Integer, ByVal Sequence As Integer, ByVal Client As Integer, ByVal FKPolice As Integer, ByRef user As cEmployee)
        ' Set again here so the values ImportValeur writes into the controls raise change events
        ' that the handlers ignore.
        Loading = True
        m_user = user
        NoEmp = Emplacement
        DlSequence = Sequence
        FKFicheClient = Client
        NoPolice = FKPolice

        LoadEmplacement()
        Loading = False
    End Sub

    Private Sub LoadEmplacement()
        'Check si l'emplacement existe
        InfoEmpGaranti = G_DBConnection.GetDataTable(String.Format("SELECT * FROM CommEmplacement
WHERE NoEmplacement = {0}
  AND DlSequence = {1}
  AND FKFicheClient = {2}
  AND NoPolice = {3}", NoEmp, DlSequence, FKFicheClient, NoPolice), False)

        ' Zero rows means no coverage record exists yet for this key set; the Else branch creates
        ' one so later code can read Rows(0).
        If InfoEmpGaranti.Rows.Count > 0 Then
            ImportValeur()
            lblAdress.Text = InfoEmpGaranti.Rows(0).Item("DescEmp").ToString
        Else
            CreateEmptyCommEmplacementRow()
        End If

        FillDGV()

    End Sub

    Private Sub CreateEmptyCommEmplacementRow()
        Dim Champs As New Dictionary(Of String, String)
        Champs.Add("NoEmplacement", NoEmp.ToString)
        Champs.Add("DlSequence", DlSequence.ToString)
        Champs.Add("FKFicheClient", FKFicheClient.ToString)
        Champs.Add("NoPolice", NoPolice.ToString)
        Champs.Add("DescEmp", GetEmplacementAddress)

        ' After the insert, the row is read back so InfoEmpGaranti holds the database-assigned
        ' PKCommEmplacement, which SaveData needs to target its update.
        G_DBConnection.Insert("CommEmplacement", Champs)

        'Recharch les informations insérées
        InfoEmpGaranti = G_DBConnection.GetDataTable(String.Format("SELECT * FROM CommEmplacement
WHERE NoEmplacement = {0}
  AND DlSequence = {1}
  AND FKFicheClient = {2}
  AND NoPolice = {3}", NoEmp, DlSequence, FKFicheClient, NoPolice), False)

        'Import de la descEmp dans le label
        lblAdress.Text = InfoEmpGaranti.Rows(0).Item("DescEmp").ToString
    End Sub

    Private Function GetEmplacementAddress() As String
        ' Each part is trimmed and NULL becomes empty, joined by single spaces, then the whole is
        ' trimmed. For example, '12 Rue A', NULL, 'QC', 'G1A 1A1' gives '12 Rue A  QC G1A 1A1'
        ' with a double space where the city is missing.
        Return G_DBConnection.GetDataScalar(String.Format("SELECT TRIM(CONCAT(TRIM(IFNULL(Rue,'')), ' ', TRIM(IFNULL(Ville,'')), ' ', TRIM(IFNULL(Province,'')), ' ', TRIM(IFNULL(CPostal,''))))
FROM HabiEmplacements
WHERE FKFicheClient = {0}
  AND NoPolice = {1}
  AND NoEmplacement = {2}
  AND DlSequence = {3}", FKFicheClient, NoPolice, NoEmp, DlSequence), "").ToString
    End Function

    Private Sub ImportValeur()
        Dim row As DataRow
        row = InfoEmpGaranti.Rows(0)
        For Each field In Me.Controls
            ' Only direct child controls of the user control are scanned; controls with an empty
            ' dataColumnName are left untouched.
            If TypeOf field Is EvrorenNumbox AndAlso Not StringExtension.IsNullOrEmpty(CType(field, EvrorenNumbox).dataColumnName.ToString) Then
                CType(field, EvrorenNumbox).Text = row.Item(CType(field, EvrorenNumbox).dataColumnName.ToString).ToString
            ElseIf TypeOf field Is EvrorenCheckBox AndAlso Not StringExtension.IsNullOrEmpty(CType(field, EvrorenCheckBox).dataColumnName.ToString) Then
                CType(field, EvrorenCheckBox).Checked = CBool(row.Item(CType(field, EvrorenCheckBox).dataColumnName.ToString))
            End If
        Next
    End Sub

    Private Sub FillDGV()
        ' The key column PKCommEmpBatiment is passed so that UpdateDataTableWithCommand in
        ' SaveData can write this table's inserted, changed and deleted rows.
        m_TableEmpBatiment = G_DBConnection.GetDataTableWithCommands(String.Format("SELECT PKCommEmpBatiment, NoEmp, FKFicheClient, NoPolice, DlSequence, Franchise, RegleProp, MontGar, FKBatimentList
FROM CommEmpBatiment
WHERE NoEmp = {0}
  AND FKFicheClient = {1}
  AND NoPolice = {2}
  AND DlSequence = {3};", NoEmp, FKFicheClient, NoPolice, DlSequence), "PKCommEmpBatiment", "")
        Dim tableBatiment As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT `PKBatimentList`,`DescFR`,`DescEN` FROM `BatimentList`", False)
        dgvMarchandiseEtendue.DGVDatabind(m_TableEmpBatiment, m_user)
        'Création de la comboBox Res
        Dim CMBlist As New DataGridViewComboBoxColumn
        CMBlist.DataSource = tableBatiment
        ' The display column follows the user's language by appending its code, e.g. code "EN"
        ' shows DescEN.
        CMBlist.DisplayMember = "Desc" & m_user.CodeLangueCourrante
        CMBlist.ValueMember = "PKBatimentList"
        ' Binding to FKBatimentList makes the chosen building type write its PKBatimentList value
        ' into the grid row.
        CMBlist.DataPropertyName = "FKBatimentList"
        CMBlist.Name = "cbBatimentList"
        dgvMarchandiseEtendue.Columns.Add(CMBlist)
    End Sub

    Public Sub SaveData()
        ' Commits any edit still open in the grid so the row being typed in is part of the update.
        Me.BindingContext(m_TableEmpBatiment).EndCurrentEdit()
        G_DBConnection.UpdateDataTableWithCommand(m_TableEmpBatiment, True)

        ' Nothing is written to CommEmplacement when no box or checkbox changed since loading.
        If DictioUpdate.Count > 0 Then
            G_DBConnection.Update("CommEmplacement", DictioUpdate, "PKCommEmplacement = " & InfoEmpGaranti.Rows(0).Item("PKCommEmplacement").ToString, False)
        End If
    End Sub

    Private Sub chk_CheckedChanged(sender As Object, e As EventArgs) Handles chkRefoullement.CheckedChanged, chkPerteReel.CheckedChanged, chkBrisMachine.CheckedChanged, chkPerteLoyer.CheckedChanged
        If Not Loading AndAlso Not StringExtension.IsNullOrEmpty(CType(sender, EvrorenCheckBox).dataColumnName.ToString) Then
            ' The first edit of a column adds its entry; later edits of the same column overwrite
            ' it.
            If DictioUpdate.ContainsKey(CType(sender, EvrorenCheckBox).dataColumnName) Then
                DictioUpdate.Item(CType(sender, EvrorenCheckBox).dataColumnName) = CType(sender, EvrorenCheckBox).Checked
            Else
                DictioUpdate.Add(CType(sender, EvrorenCheckBox).dataColumnName, CType(sender, EvrorenCheckBox).Checked)
            End If
        End If
    End Sub

    Private Sub nb_ValueChanged(sender As Object, e As EventArgs) Handles nbEmpFranchise.ValueChanged, nbEmpRegProp.ValueChanged, nbEmpMonGar.ValueChanged, nbRefoullementFranchise.ValueChanged, nbRefoullementMontGar.ValueChanged, nbPerteLoyerFranchise.ValueChanged, nbPerteLoyerMontGar.ValueChanged,
        nbBrisMachineFranchise.ValueChanged, nbBrisMachineMontGar.ValueChanged

        ' Loading suppresses the events raised by ImportValeur; boxes without a dataColumnName are
        ' not tracked.
        If sender IsNot Nothing AndAlso Not Loading AndAlso Not StringExtension.IsNullOrEmpty(CType(sender, EvrorenNumbox).dataColumnName.ToString) Then
            If DictioUpdate.ContainsKey(CType(sender, EvrorenNumbox).dataColumnName) Then
                DictioUpdate.Item(CType(sender, EvrorenNumbox).dataColumnName) = CType(sender, EvrorenNumbox).Value
            Else
                DictioUpdate.Add(CType(sender, EvrorenNumbox).dataColumnName, CType(sender, EvrorenNumbox).Value)
            End If
        End If

    End Sub

    Private Sub ibtnAddItem_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ibtnAddItem.MouseClick
        ' The new row is pre-filled with the four keys so that it belongs to this location. The
        ' building type and amounts are left for the grid.
        Dim newDR As DataRow = m_TableEmpBatiment.NewRow
        newDR.Item("NoEmp") = NoEmp
        newDR.Item("DlSequence") = DlSequence
        newDR.Item("FKFicheClient") = FKFicheClient
        newDR.Item("NoPolice") = NoPolice
        m_TableEmpBatiment.Rows.Add(newDR)
    End Sub

    Private Sub ibtnDelItem_MouseClick(sender As Object, e As MouseEventArgs) Handles ibtnDelItem.MouseClick
        ' A row is deleted only when exactly one is selected. Delete only marks it, and the
        ' removal reaches the database at SaveData.
        If dgvMarchandiseEtendue.SelectedRows.Count = 1 Then
            CType(dgvMarchandiseEtendue.SelectedRows(0).DataBoundItem, DataRowView).Row.Delete()
        End If
    End Sub
End Class
