' Edits a list of typed e-mail addresses that a ucEmails parent holds as one delimited string.
' RefresDataTableAndGridValue parses that string into m_DT (Type, Email, Order), which the grid
' shows through its DefaultView sorted on Order. An added combo column shows each type's
' description in the current language. Every edit, addition, removal or reorder ends in
' UpdateParentData, which rebuilds the string from the rows in Order and hands it to the parent's
' SetData. Order values are kept as 0 to n-1, because they key the dictionary that
' UpdateParentData builds.
Imports System.Windows.Forms

Public Class frmEmails
    Inherits BelmeRen.EvrorenForm
    Dim m_Mode As e_Mode
    Dim m_DefaultValues As cEvrorenDataTable
    Dim m_PKCabinet As Integer
    Dim m_PKSuccursale As Integer
    Dim m_CurrentLangCode As String
    Dim m_PrimeTermeValue As Decimal
    ''' <summary>
    ''' Language suffix: "Desc" &amp; this names the column of m_TypeEmail that the combo displays
    ''' and that m_DT_ColumnChanging searches.
    ''' </summary>
    Dim m_CodeCourant As String = "-"
    Dim m_SousCodeCourant As String = "-"
    ''' <summary>
    ''' Receives every change through SetData, so the parent's string follows the grid.
    ''' </summary>
    Dim m_parent As ucEmails
    ''' <summary>
    ''' WithEvents lets m_DT_ColumnChanging rewrite each proposed Type value; setting it to Nothing
    ''' in DisposeInternal also detaches that handler.
    ''' </summary>
    Dim WithEvents m_DT As New cEvrorenDataTable
    ''' <summary>
    ''' Its rows line up by index with m_DT.Rows, so CellLeave can compare a cell with its last
    ''' pushed value; Add and Remove copy it again after changing the rows.
    ''' </summary>
    Dim m_DTOriginal As New cEvrorenDataTable
    Dim m_ReadOnly As Boolean = False
    ''' <summary>
    ''' Type lookup with a Code column and one Desc&lt;language&gt; column per language; the combo
    ''' and the Type mapping both read it.
    ''' </summary>
    Dim m_TypeEmail As New cEvrorenDataTable
    ''' <summary>
    ''' Set in dgvEmails_CellEnter_1; all_LostFocus uses it so that a cell still being edited counts
    ''' as focus.
    ''' </summary>
    Dim m_LAstcellFocused As DataGridViewCell
    Dim m_SendedNewData As Boolean = False
    ''' <summary>
    ''' Added to the grid width to give the form width in SetHeight.
    ''' </summary>
    Property WidthPAdding As Integer = 80
    Public Event LostAllFocus(sender As Object, e As EventArgs)
    Public Event ValuesChanges(Data As String)
    ''' <summary>
    ''' Cap on the form height; a longer list is given a grid of MaxHeight - 35.
    ''' </summary>
    Property MaxHeight As Integer = 250


    ''' <summary>
    ''' The code is stored even before the combo exists, because RefresDataTableAndGridValue builds
    ''' the combo from it; once the combo exists, its DisplayMember is switched too (for "EN",
    ''' "DescEN").
    ''' </summary>
    Public WriteOnly Property CodeLangCourrante() As String
        Set(ByVal Value As String)
            m_CodeCourant = Value

            If Not IsNothing(dgvEmails.Columns("cmbType")) Then
                CType(dgvEmails.Columns("cmbType"), DataGridViewComboBoxColumn).DisplayMember = "Desc" & Value

            End If
        End Set
    End Property

    Public Property Read_Only() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' The Email column needs to exist, so the setter works only after the grid is bound
            ' (see New).
            m_ReadOnly = value
            dgvEmails.ReadOnly = value
            btnAdd.Visible = Not value
            btnRemove.Visible = Not value
            btnUp.Visible = Not value
            btnDown.Visible = Not value
            ' In read-only mode a click on an address opens mailto (dgvEmails_CellClick), so the
            ' column is drawn like a link.
            If value Then
                dgvEmails.Columns("Email").DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 8.25, FontStyle.Underline)
                dgvEmails.Columns("Email").DefaultCellStyle.ForeColor = Color.Blue
            Else
                dgvEmails.Columns("Email").DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 8.25, FontStyle.Regular)
                dgvEmails.Columns("Email").DefaultCellStyle.ForeColor = Color.Black
            End If

        End Set
    End Property


    ''' <summary>
    ''' Rebuilds the whole value from m_DT, not just the changed row, and replaces the parent's data
    ''' with it.
    ''' </summary>
    Public Sub UpdateParentData()
        Dim reponse As String = String.Empty
        Dim EmailListe As New Dictionary(Of Integer, Email)

        ' EndEdit commits the editor's pending text into m_DT first; AcceptChanges then marks all
        ' rows Unchanged.
        dgvEmails.EndEdit()
        m_DT.AcceptChanges()

        Dim _details As DataRow
        For Each _details In m_DT.DefaultView.Table.Rows
            ' Keyed by Order, so two rows with the same Order would make Add throw; Up, Down, Add
            ' and Remove keep Orders distinct.
            EmailListe.Add(Integer.Parse(_details.Item("Order").ToString), New Email() With {.ak = _details.Item("Email").ToString, .Type = _details.Item("Type").ToString})
        Next

        ' An empty list gives the parent an empty string without calling the generator.
        If EmailListe.Count = 0 Then
            reponse = ""
        Else
            ' Rows are passed in ascending Order, whatever their place in m_DT.Rows: for rows with
            ' Orders 1 and 0, the second row goes first.
            reponse = Client.GenerateEmailForDatabase(EmailListe.OrderBy(Function(i) i.Key).Select(Function(i) i.Value).ToList())
        End If

        m_parent.SetData(reponse, False)

    End Sub

    Public Sub New(ByVal Caller As ucEmails, ByRef pData As String, ByVal CodeLng As String, ByVal pRead_only As Boolean)

        InitializeComponent()
        LogInformation.LogOpenCloseEvent = False
        CodeLangCourrante() = CodeLng
        m_parent = Caller

        ' The grid must be bound before Read_Only is set, because its setter reads the Email
        ' column, which only exists once RefresDataTableAndGridValue has set the DataSource.
        RefresDataTableAndGridValue(pData)

        Read_Only = pRead_only

        dgvEmails.ReadOnly = m_ReadOnly
        btnAdd.Visible = Not m_ReadOnly
        btnRemove.Visible = Not m_ReadOnly
        btnUp.Visible = Not m_ReadOnly
        btnDown.Visible = Not m_ReadOnly
        dgvEmails.BackgroundColor = Me.BackColor

        SetHeight()
        SetLogParameter()

        LogInformation.Initialize()
        LogInformation.LogOpenCloseEvent = False

    End Sub

    Private Sub EvrorenForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter is swallowed and replaced by Tab, so Enter moves focus on instead of acting as a
        ' key in the grid.
        If e.KeyCode = Keys.Return Then
            e.Handled = True
            e.SuppressKeyPress = True
            SendKeys.SendWait("{TAB}")

        End If
    End Sub

    Private Sub TableLayoutPanel1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Handles both leave and end-edit. The comparison against the row-aligned copy in m_DTOriginal
    ''' means each value change is pushed to the parent only once. Stripping "cmb" maps cmbType to
    ''' the Type field. The grid shows the sorted view, so its row index is turned into the table's.
    ''' </summary>
    Private Sub dgvEmails_CellLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEmails.CellLeave, dgvEmails.CellEndEdit
        Dim NameCol As String = dgvEmails.Columns(e.ColumnIndex).Name.Replace("cmb", "")
        Dim Ligne As Integer = e.RowIndex
        ' Turns a view index into a table index: if view row 0 is table row 2 (Order 0), Ligne
        ' becomes 2; an index past the view's end is used as it stands.
        If Ligne < m_DT.DefaultView.Count Then Ligne = m_DT.Rows.IndexOf(m_DT.DefaultView(Ligne).Row)
        If m_DT.Rows.Count > 0 AndAlso m_DTOriginal.Rows.Count > 0 AndAlso m_DT.Rows(Ligne).RowState <> DataRowState.Deleted AndAlso m_DT.Rows(Ligne).RowState <> DataRowState.Detached _
            AndAlso m_DT.Rows(Ligne).Item(NameCol).ToString <> m_DTOriginal.Rows(Ligne).Item(NameCol).ToString Then

            m_DTOriginal.Rows(Ligne).Item(NameCol) = m_DT.Rows(Ligne).Item(NameCol)
            m_SendedNewData = True
            Me.UpdateParentData()
            m_SendedNewData = False
        End If
    End Sub

    Private Sub btnAddPolice_Click(sender As Object, e As System.EventArgs)

    End Sub

    Private Sub PictureBox1_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ' Mono's combo cell gives back the type's description, not its code: the code is kept.
    Private Sub m_DT_ColumnChanging(sender As Object, e As DataColumnChangeEventArgs) Handles m_DT.ColumnChanging
        If e.Column.ColumnName = "Type" Then
            ' Quotes in the value are doubled for the Select filter, and & "" turns Nothing into
            ' "". With code "EN", "Home" looks up DescEN = 'Home' and is replaced by that row's
            ' Code; a value that matches no description passes through unchanged.
            Dim Code = m_TypeEmail.Select("Desc" & m_CodeCourant & " = '" & (e.ProposedValue & "").Replace("'", "''") & "'")
            If Code.Length > 0 Then e.ProposedValue = Code(0)("Code")
        End If
    End Sub

    ' Mono's combo editor opens on the list's current type, not on the row's, and would write it into the row
    ' (after Up or Down, into the one that took the moved row's place): the row's own type is selected.
    Private Sub dgvEmails_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvEmails.EditingControlShowing
        If TypeOf e.Control Is ComboBox Then CType(e.Control, ComboBox).SelectedValue = dgvEmails.CurrentCell.Value
    End Sub

    Private Sub dgvEmails_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEmails.CellClick
        ' Only in read-only mode: a click on an address cell opens it through the system's mailto
        ' handler, and e.RowIndex > -1 leaves out the header row.
        If dgvEmails.ReadOnly AndAlso dgvEmails.Columns(e.ColumnIndex).Name = "Email" And e.RowIndex > -1 Then
            Process.Start("mailto:" & dgvEmails.Rows(e.RowIndex).Cells("Email").Value.ToString())

        End If

        ' A click on any other cell of a row copies that row's address to the clipboard, unless it
        ' is blank.
        If dgvEmails.ReadOnly AndAlso dgvEmails.Columns(e.ColumnIndex).Name <> "Email" And e.RowIndex > -1 Then


            Dim value As String = dgvEmails.Rows(e.RowIndex).Cells("Email").Value.ToString

            If value.Trim <> String.Empty Then
                System.Windows.Forms.Clipboard.SetText(value)
            End If
        End If


    End Sub

    Private Sub frmEmails_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Rows change only through the buttons, so Order stays under the form's control.
        dgvEmails.AllowUserToOrderColumns = False
        dgvEmails.AllowUserToAddRows = False
        dgvEmails.AllowUserToDeleteRows = False
        dgvEmails.AllowUserToResizeColumns = True
        dgvEmails.AllowUserToResizeRows = False


        ' The grid's BackColor follows the form's.
        dgvEmails.DataBindings.Add("BackColor", Me, "BackColor")

        For Each c As DataGridViewColumn In dgvEmails.Columns
            ' Header clicks must not re-sort the grid; the row index maps used by the buttons and
            ' CellLeave assume the "Order ASC" view.
            c.SortMode = DataGridViewColumnSortMode.NotSortable

        Next

        SetHeight()
    End Sub
    Private Sub all_LostFocus(sender As Object, e As EventArgs) Handles dgvEmails.LostFocus, btnAdd.LostFocus, btnRemove.LostFocus, Me.LostFocus
        ' LostAllFocus is raised only when the form, Add, Remove and the grid all lack focus and
        ' the last entered cell is not being edited; pending edits are committed first.
        Dim EstFocused As Boolean = Me.Focused Or btnAdd.Focused Or btnRemove.Focused Or dgvEmails.Focused
        Dim EstEnEdition As Boolean = Not IsNothing(m_LAstcellFocused) AndAlso m_LAstcellFocused.IsInEditMode
        If EstFocused Or EstEnEdition Then
            Exit Sub
        Else
            dgvEmails.EndEdit()
            RaiseEvent LostAllFocus(sender, e)
        End If
    End Sub

    Private Sub dgvEmails_CellMouseEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEmails.CellMouseLeave
        dgvEmails.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub dgvEmails_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEmails.CellMouseEnter
        ' The hand cursor appears only in read-only mode, over column index 1; leaving a cell
        ' restores the default cursor.
        If (e.ColumnIndex = 1) And m_ReadOnly = True Then
            dgvEmails.Cursor = System.Windows.Forms.Cursors.Hand
        Else
            dgvEmails.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub dgvEmails_CellEnter_1(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEmails.CellEnter
        m_LAstcellFocused = dgvEmails.Rows(e.RowIndex).Cells(e.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Only selects the first cell of the first row, if one exists; it does not move the current
    ''' cell.
    ''' </summary>
    Public Sub SetFocus1Cell()
        If dgvEmails.Rows.Count > 0 Then
            dgvEmails.Rows(0).Cells(0).Selected = True
        End If


    End Sub
    ''' <summary>
    ''' When more than two columns exist, it expects cmbType and Email among them, which
    ''' RefresDataTableAndGridValue ensures before the constructor first calls it.
    ''' </summary>
    Private Sub SetHeight()
        Dim MyHeight As Integer = 0

        'Set Width of the columns
        If dgvEmails.Columns.Count > 2 Then

            If dgvEmails.Columns("Email").Width < 200 Then
                dgvEmails.Columns("Email").Width = 200
            End If

            If dgvEmails.Columns("cmbType").Width < 85 Then
                dgvEmails.Columns("cmbType").Width = 85

            End If


            dgvEmails.Width = dgvEmails.Columns("Email").Width + dgvEmails.Columns("cmbType").Width + 35
        End If

        'Set Height of control
        If dgvEmails.Rows.Count > 0 Then
            ' Row heights plus header, 17 and a 35 px margin: 3 rows of 22 with a 23 px header
            ' give 141, so the grid gets 106 and the form 141.
            MyHeight = dgvEmails.Rows.Count * dgvEmails.Rows(0).Height + dgvEmails.ColumnHeadersHeight + 17 + 35

        Else
            MyHeight = dgvEmails.ColumnHeadersHeight + 17 + 35

        End If


        ' Over MaxHeight (250 by default) the form stops at 250 and the grid at 215; under the
        ' minimum only the form grows and the grid keeps its height.
        If MyHeight > MaxHeight Then
            dgvEmails.Height = MaxHeight - 35
            Me.Height = MaxHeight

        ElseIf MyHeight < Me.MinimumSize.Height Then
            Me.Height = Me.MinimumSize.Height
        Else
            dgvEmails.Height = MyHeight - 35
            Me.Height = MyHeight

        End If


        'Set Width of form
        Dim Colwidth As Integer
        ' The last column gets the width left after all the others, hidden ones included, but
        ' never less than 1 or its MinimumWidth.
        If dgvEmails.Columns.Count > 0 Then
            Colwidth = dgvEmails.Width
            For i As Integer = 0 To dgvEmails.Columns.Count - 2
                Colwidth = Colwidth - dgvEmails.Columns(i).Width
            Next

            If Colwidth < 0 Then
                Colwidth = 1
            End If

            dgvEmails.Columns(dgvEmails.Columns.Count - 1).Width = Math.Max(Colwidth, dgvEmails.Columns(dgvEmails.Columns.Count - 1).MinimumWidth)

        End If

        Me.SuspendLayout()
        ' With Email at 200 and cmbType at 85 the grid is 320 wide, so the form becomes 400 if
        ' that exceeds its minimum width.
        If WidthPAdding + dgvEmails.Width > Me.MinimumSize.Width Then
            Me.Width = WidthPAdding + dgvEmails.Width

        End If
        Me.ResumeLayout()

    End Sub

    Private Sub btnRemove_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnRemove.MouseClick
        ' No cell stays current (its edit ends) and no editor opens while the rows change (here and in
        ' Up, Down): Mono's grid would write an editor's text into the row that takes its place.
        dgvEmails.EditMode = DataGridViewEditMode.EditProgrammatically
        Dim pos As Integer
        Dim index As Integer

        ' Position is -1 when the list is empty, so nothing is deleted then.
        pos = Me.BindingContext(m_DT).Position

        If pos > -1 Then
            Dim Row As DataRow = m_DT.DefaultView(Me.dgvEmails.SelectedCells(0).RowIndex).Row
            dgvEmails.CurrentCell = Nothing
            Row.Delete()
            ' AcceptChanges removes the deleted row, so the loop renumbers Order from 0 to n-1
            ' over the remaining rows, in the order the list shows them.
            m_DT.AcceptChanges()

            index = 0
            ' Select returns a snapshot in view order, so changing Order inside the loop is fine:
            ' Orders 0,1,2 with the middle removed leave 0,2, which become 0,1.
            For Each _dt As DataRow In m_DT.Select("", m_DT.DefaultView.Sort)
                _dt.Item(2) = index.ToString
                index += 1

            Next
            ' The deletion shifted table indexes, so the row-aligned copy is taken again.
            m_DTOriginal = m_DT.Copy()
        End If

        ' Also runs when nothing was removed; the parent then gets the unchanged list.
        UpdateParentData()
        SetHeight()
        dgvEmails.EditMode = DataGridViewEditMode.EditOnEnter
    End Sub

    Private Sub btnAdd_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnAdd.MouseClick
        ' A new row gets the Code of the first type entry, an empty address, and Order equal to
        ' the row count, which places it last (with 2 rows it gets 2).
        m_DT.DefaultView.Table.Rows.Add({m_TypeEmail(0)("Code").ToString(), "", m_DT.Rows.Count.ToString})
        ' Copied so that the new row's default values do not count as a change in CellLeave.
        m_DTOriginal = m_DT.DefaultView.Table.Copy
        SetHeight()
        UpdateParentData()
    End Sub

    Private Sub frmEmails_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Dim Colwidth As Integer
        ' Subtracts the visible columns other than the final one from the grid width, then gives
        ' the remainder, at least 1, to the last visible column.
        If dgvEmails.Columns.Count > 0 Then
            Colwidth = dgvEmails.Width

            For i As Integer = 0 To dgvEmails.Columns.Count - 2
                If dgvEmails.Columns(i).Visible Then
                    Colwidth = Colwidth - dgvEmails.Columns(i).Width
                End If
            Next
            If Colwidth < 0 Then
                Colwidth = 1
            End If

            For i As Integer = dgvEmails.Columns.Count - 1 To 0 Step -1
                If dgvEmails.Columns(i).Visible Then
                    dgvEmails.Columns(i).Width = Colwidth
                    Exit For
                End If
            Next

        End If
    End Sub

    Private Sub btClose_MouseClick(sender As Object, e As System.EventArgs) Handles btClose.MouseClick
        ' Close reuses LostAllFocus with Nothing arguments, so handlers must accept a null sender.
        RaiseEvent LostAllFocus(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Swaps Order with the row shown above: B (1) under A (0) becomes B 0 and A 1, and the view
    ''' re-sorts to B, A. Only Order changes and rows keep their table places, so m_DTOriginal stays
    ''' aligned.
    ''' </summary>
    Private Sub btnUp_MouseClick(sender As Object, e As System.EventArgs) Handles btnUp.MouseClick
        dgvEmails.EditMode = DataGridViewEditMode.EditProgrammatically
        If dgvEmails.SelectedCells.Count > 0 And dgvEmails.RowCount > 1 AndAlso dgvEmails.SelectedCells(0).RowIndex > 0 Then
            Dim _currentRow As DataRow = m_DT.DefaultView(dgvEmails.SelectedCells(0).RowIndex).Row
            Dim _replaceRow As DataRow = m_DT.DefaultView(dgvEmails.SelectedCells(0).RowIndex - 1).Row
            dgvEmails.CurrentCell = Nothing

            _currentRow("Order") = Integer.Parse(_currentRow.Item(2).ToString) - 1
            _replaceRow("Order") = Integer.Parse(_replaceRow.Item(2).ToString) + 1

            UpdateParentData()
        End If
        dgvEmails.EditMode = DataGridViewEditMode.EditOnEnter
    End Sub

    Private Sub btnDown_MouseClick(sender As Object, e As System.EventArgs) Handles btnDown.MouseClick
        dgvEmails.EditMode = DataGridViewEditMode.EditProgrammatically

        ' Needs a selected row with a row below it; the swap then mirrors Up.
        If dgvEmails.SelectedCells.Count > 0 AndAlso dgvEmails.RowCount > 1 AndAlso dgvEmails.SelectedCells(0).RowIndex < dgvEmails.RowCount - 1 Then

            Dim _currentRow As DataRow = m_DT.DefaultView(dgvEmails.SelectedCells(0).RowIndex).Row
            Dim _replaceRow As DataRow = m_DT.DefaultView(dgvEmails.SelectedCells(0).RowIndex + 1).Row
            dgvEmails.CurrentCell = Nothing

            _currentRow("Order") = Integer.Parse(_currentRow.Item(2).ToString) + 1
            _replaceRow("Order") = Integer.Parse(_replaceRow.Item(2).ToString) - 1

            UpdateParentData()


        End If
        dgvEmails.EditMode = DataGridViewEditMode.EditOnEnter
    End Sub

    ''' <summary>
    ''' Afterwards m_DT is Nothing, so nothing that reads it (UpdateParentData, CellLeave) may run
    ''' again; call it only when the form is finished.
    ''' </summary>
    Public Sub DisposeInternal()

        If Not m_DefaultValues Is Nothing Then
            m_DefaultValues.Clear()
            m_DefaultValues.Dispose()
            m_DefaultValues = Nothing
        End If

        If Not m_DT Is Nothing Then
            m_DT.Clear()
            m_DT.Dispose()
            m_DT = Nothing
        End If

        If Not m_DTOriginal Is Nothing Then
            m_DTOriginal.Clear()
            m_DTOriginal.Dispose()
            m_DTOriginal = Nothing

        End If

        If Not m_TypeEmail Is Nothing Then
            m_TypeEmail.Clear()
            m_TypeEmail.Dispose()
            m_TypeEmail = Nothing

        End If

        If Not m_LAstcellFocused Is Nothing Then
            m_LAstcellFocused.Dispose()
            m_LAstcellFocused = Nothing

        End If


    End Sub

    ''' <summary>
    ''' Can be called again: rows are cleared, columns are rebuilt only if the table does not have
    ''' exactly three, and the combo is added only once.
    ''' </summary>
    Public Sub RefresDataTableAndGridValue(ByVal data As String)
        Dim BroquenData As String
        Dim TempData As String()
        Dim BroquenDatas() As String
        Dim DataStore As List(Of String)
        Dim counter As Integer = 0

        m_DT.Clear()
        If m_DT.Columns.Count <> 3 Then
            m_DT.Columns.Clear()
            m_DT.Columns.Add("Type", GetType(System.String))
            m_DT.Columns.Add("Email", GetType(System.String))
            m_DT.Columns.Add("Order", GetType(System.Int32))
        End If

        dgvEmails.DataSource = m_DT
        ' Type codes are loaded again on each call; the combo keeps the table it was given when it
        ' was created.
        m_TypeEmail = G_DBConnection.GetDataTable("Select * from EvrorenPublic.CodeNonCSIO where Groupe = 'TypeEmail'", False)


        ' The combo column is added only while the grid holds just the three bound columns, so a
        ' second refresh does not add another one. Afterwards the grid order is cmbType, Type,
        ' Email, Order.
        ' Mono binds again when the grid's handle is made and drops Type, which cmbType binds, so the
        ' combo itself is looked for.
        If dgvEmails.Columns("cmbType") Is Nothing Then
            'On ajoute la colonne du type d'email
            Dim cmbColumns As New DataGridViewComboBoxColumn
            cmbColumns.DataSource = m_TypeEmail
            cmbColumns.DisplayMember = "Desc" & m_CodeCourant
            cmbColumns.ValueMember = "Code"
            cmbColumns.Name = "cmbType"
            cmbColumns.DataPropertyName = "Type"
            cmbColumns.Width = 75
            dgvEmails.Columns.Insert(0, cmbColumns)

            dgvEmails.Columns("Type").Visible = False
            dgvEmails.Columns("Email").Width = 200
            dgvEmails.Columns("Order").Visible = False
            dgvEmails.Columns("Order").Width = Math.Max(0, dgvEmails.Columns("Order").MinimumWidth) ' .NET raises a width below the minimum to it, Mono throws
        End If

        ' Entries are split on "|||||", then into Type and Email on "\\\\\". Only entries with
        ' exactly two parts become rows, so "" or a malformed entry is skipped, and Order counts
        ' only the rows kept, from 0.
        BroquenDatas = Split(data, "|||||")
        For Each BroquenData In BroquenDatas
            TempData = Split(BroquenData, "\\\\\")
            If TempData.GetUpperBound(0) = 1 Then
                DataStore = TempData.ToList()
                DataStore.Add(counter.ToString)
                TempData = DataStore.ToArray

                m_DT.Rows.Add(TempData)
                counter += 1
            End If
        Next


        ' Rows are marked Unchanged so the loaded state counts as the baseline, and the "Order
        ' ASC" sort makes the grid show the stored order.
        m_DT.AcceptChanges()
        m_DT.DefaultView.Sort = "Order ASC"
    End Sub
End Class
