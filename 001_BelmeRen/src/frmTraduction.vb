Public Class frmTraduction
    Private m_Form As Form
    Private m_EvrorenForm As EvrorenForm

    Private m_FormName As String
    Private m_Data As cEvrorenDataTable
    Private m_DataColumnDisplayName As cEvrorenDataTable
    Private m_FormListOfDatagrid As List(Of EvrorenDataGridView)
    ''' <summary>
    ''' Builds the editor for an EvrorenForm, taking its grid list from the form so the
    ''' ColumnDisplayName rows of those grids can be loaded, and keeping the form so saves can
    ''' refresh its language.
    ''' </summary>
    Public Sub New(ByVal Form As EvrorenForm)

        m_EvrorenForm = Form
        m_FormName = Form.Name
        m_FormListOfDatagrid = Form.m_lstDetagridDeLaForm

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Builds the editor for a plain Form with a given grid list; m_EvrorenForm stays Nothing here.
    ''' </summary>
    Public Sub New(ByVal Form As Form, ByVal Grids As List(Of EvrorenDataGridView))

        m_Form = Form
        m_FormName = Form.Name
        m_FormListOfDatagrid = Grids

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    Private Sub frmTraduction_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim lstWhereCondition As New List(Of String)

        'Récuperation des textes des grids dans la forme
        m_Data = G_DBConnection.GetDataTableWithCommands("Select LEFT(NomControl,INSTR((NomControl),'.')-1) as Master, IF(INSTR(REVERSE(NomControl),'.')>0,RIGHT(NomControl,INSTR(REVERSE(NomControl),'.')-1),NomControl) AS NomDuControl,T.* from EvrorenPublic.Textes T where NomForm ='" & Replace(StripName(m_FormName), "'", "''") & "'", "IDTextes", "")
        dgvData.DataSource = m_Data
        dgvData.Columns("IDTextes").Visible = False
        dgvData.Columns("NomForm").Visible = False
        dgvData.Columns("NomControl").Visible = False

        ' NomBDMod is only hidden when the query returned it; the other hidden columns are
        ' expected in every result.
        If dgvData.Columns.Contains("NomBDMod") Then
            dgvData.Columns("NomBDMod").Visible = False
        End If


        ' Builds one equality per grid, doubling single quotes, and these are joined with OR
        ' below; grids "dgA" and "dgB" give "TableName = 'dgA' OR TableName = 'dgB'".
        For Each dg As EvrorenDataGridView In m_FormListOfDatagrid
            lstWhereCondition.Add("TableName = '" & Replace(dg.Name, "'", "''") & "'")
        Next

        ' With no grids, no ColumnDisplayName data is loaded and m_DataColumnDisplayName stays
        ' Nothing, which SaveData checks before saving it.
        If lstWhereCondition.Count > 0 Then
            'Récuperation des données de la table ColumnDisplayName reliés aux datgrid de la forme
            m_DataColumnDisplayName = G_DBConnection.GetDataTableWithCommands("Select * from EvrorenPublic.ColumnDisplayName where " & Join(lstWhereCondition.ToArray, " OR "), "PKColumnDisplayName", "")
            ' The grid is bound to the table's DefaultView so that the RowFilter set from cbFiltre
            ' filters what it shows.
            dgvColumDisplay.DataSource = m_DataColumnDisplayName.DefaultView
            dgvColumDisplay.RowHeadersVisible = True

            ' The 'All' row is put first so that index 0 of cbFiltre means no filter in its
            ' SelectedIndexChanged handler.
            cbFiltre.DataSource = G_DBConnection.GetDataTable("Select 'All' as TableName union Select DISTINCT(TableName) as TableName from EvrorenPublic.ColumnDisplayName where " & Join(lstWhereCondition.ToArray, " OR "), False)
            cbFiltre.DisplayMember = "TableName"
            'Creation de la combobox dans la grid ColumnDisplayName


            Dim t As New DataTable
            ' The values match System.Drawing.ContentAlignment, so the TextAlign column stores the
            ' enum's integer while the combo shows its name.
            t.Columns.Add("Text")
            t.Columns.Add("Value", GetType(Integer))
            t.Rows.Add("NotSet", 0)
            t.Rows.Add("TopLeft", 1)
            t.Rows.Add("TopCenter", 2)
            t.Rows.Add("TopRight", 4)
            t.Rows.Add("MiddleLeft", 16)
            t.Rows.Add("MiddleCenter", 32)
            t.Rows.Add("MiddleRight", 64)
            t.Rows.Add("BottomLeft", 256)
            t.Rows.Add("BottomCenter", 512)
            t.Rows.Add("BottomRight", 1024)


            Dim ComboDepend As New DataGridViewComboBoxColumn
            ComboDepend.DataSource = t
            ComboDepend.DisplayMember = "Text"
            ComboDepend.ValueMember = "Value"
            ComboDepend.DataPropertyName = "TextAlign"
            ComboDepend.Name = "cbAlign"

            ' The combo is bound through DataPropertyName to TextAlign, so a choice writes the
            ' integer Value back into that column of m_DataColumnDisplayName.
            dgvColumDisplay.Columns.Insert(12, ComboDepend)

            dgvColumDisplay.Columns(0).ReadOnly = True
            dgvColumDisplay.AllowUserToAddRows = False
            dgvColumDisplay.AllowUserToDeleteRows = False

            dgvColumDisplay.Columns(1).ReadOnly = True
            dgvColumDisplay.Columns(2).ReadOnly = True

            dgvColumDisplay.Columns(dgvColumDisplay.Columns.Count - 1).ReadOnly = True

            ' Columns with a blank header, such as the inserted combo, show their Name instead.
            For Each col As DataGridViewColumn In dgvColumDisplay.Columns
                If col.HeaderText.Trim = String.Empty Then
                    col.HeaderText = col.Name
                End If

            Next
        End If
    End Sub

    Private Sub EvrorenButton2_Click(sender As Object, e As EventArgs) Handles EvrorenButton2.Click
        SaveData()
    End Sub

    Private Sub SaveData()
        ' Ends the edit on the current bound row first so that its last typed values are in the
        ' table when it is written back.
        BindingContext(m_Data).EndCurrentEdit()
        G_DBConnection.UpdateDataTableWithCommand(m_Data, False)

        If Not IsNothing(m_DataColumnDisplayName) Then
            BindingContext(m_DataColumnDisplayName).EndCurrentEdit()
            G_DBConnection.UpdateDataTableWithCommand(m_DataColumnDisplayName, False)
        End If

        ' Only the EvrorenForm constructor sets this. The other constructor gets no language
        ' refresh and ShowControl does nothing.
        If Not IsNothing(m_EvrorenForm) Then
            m_EvrorenForm.SurChargeLangue()
            m_EvrorenForm.ChangerLangue(m_EvrorenForm.m_LangueCourrante)
        End If
    End Sub

    Private Sub EvrorenButton1_Click(sender As Object, e As EventArgs) Handles EvrorenButton1.Click
        Me.Close()
    End Sub

    Private Sub EvrorenButton3_Click(sender As Object, e As EventArgs) Handles EvrorenButton3.Click
        ' Uses the binding position of m_Data as the grid row index to find the current
        ' NomControl.
        ShowControl(dgvData.Rows(BindingContext(m_Data).Position).Cells("NomControl").Value.ToString)
    End Sub

    Private Sub dgvData_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvData.CellDoubleClick
        If e.RowIndex < 0 Then Return
        ShowControl(dgvData.Rows(e.RowIndex).Cells("NomControl").Value.ToString)
    End Sub

    Private Sub ShowControl(Name As String)
        ' Names containing "CustomString" are not passed to ShowMe; any error from ShowMe is
        ' reported to the user as a hidden control.
        If Not Name.Contains("CustomString") And Not IsNothing(m_EvrorenForm) Then
            Try
                m_EvrorenForm.ShowMe(Name)
            Catch
                MessageBox.Show("Ce control est caché ")
            End Try
        End If
    End Sub

    Private Sub EvrorenCombobox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFiltre.SelectedIndexChanged
        If cbFiltre.SelectedIndex = 0 Then
            m_DataColumnDisplayName.DefaultView.RowFilter = ""
        Else
            ' Filters on the exact table name shown in the combo.
            CType(dgvColumDisplay.DataSource, DataView).RowFilter = "TableName = '" & cbFiltre.Text & "'"
        End If
    End Sub

    Private Sub frmTraduction_InputLanguageChanging(sender As Object, e As InputLanguageChangingEventArgs) Handles MyBase.InputLanguageChanging

    End Sub

    Private Sub frmTraduction_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' grid is only replaced when one of the two grids has focus; otherwise iRow stays -1 and
        ' no cell is reselected after the save.
        Dim grid As New DataGridView
        Dim iRow As Integer = -1
        Dim iColumn As Integer = -1
        If e.Control And e.KeyCode = Keys.S Then
            If dgvData.Focused Then
                grid = dgvData
                If dgvData.SelectedCells.Count > 0 Then
                    iColumn = dgvData.SelectedCells(0).ColumnIndex
                    iRow = dgvData.SelectedCells(0).RowIndex
                End If
            ElseIf dgvColumDisplay.Focused Then
                grid = dgvColumDisplay
                If dgvColumDisplay.SelectedCells.Count > 0 Then
                    iColumn = dgvColumDisplay.SelectedCells(0).ColumnIndex
                    iRow = dgvColumDisplay.SelectedCells(0).RowIndex
                End If
            End If
            ' Moving focus to the save button takes it off the grid, so a cell still being edited
            ' is committed before SaveData runs.
            EvrorenButton2.Focus()
            SaveData()

            ' Reselects the cell that was selected before the save, on the same grid.
            If iRow > -1 And iColumn > -1 Then
                grid.Rows(iRow).Cells(iColumn).Selected = True
            End If
        End If
    End Sub

    Private Sub dgvData_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvData.CellValueChanged
        Dim columns As List(Of String)
        columns = New List(Of String) From {"Francais", "Anglais"}

        ' Only edits to the Francais or Anglais texts stamp the row's NomBDMod with the database
        ' name in use; the column is taken from CurrentCell, not from e.
        If Not dgvData.CurrentCell Is Nothing AndAlso columns.Contains(dgvData.Columns(dgvData.CurrentCell.ColumnIndex).Name) Then
            dgvData.Rows(dgvData.CurrentCell.RowIndex).Cells("NomBDMod").Value = G_DBConnection.GetDBNameUsed
        End If
    End Sub

    Private Sub dgvColumDisplay_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvColumDisplay.CellValueChanged
        Dim columns As List(Of String)
        columns = New List(Of String) From {"Display_FR", "Display_EN"}

        ' Only edits to Display_FR or Display_EN stamp the row's NomBDMod with the database name
        ' in use, which is then saved with the row.
        If Not dgvColumDisplay.CurrentCell Is Nothing AndAlso columns.Contains(dgvColumDisplay.Columns(dgvColumDisplay.CurrentCell.ColumnIndex).Name) Then
            dgvColumDisplay.Rows(dgvColumDisplay.CurrentCell.RowIndex).Cells("NomBDMod").Value = G_DBConnection.GetDBNameUsed
        End If
    End Sub

End Class
