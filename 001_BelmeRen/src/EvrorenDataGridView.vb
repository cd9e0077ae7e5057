' Builds a DataGridView whose columns come from a bound DataTable and are styled from metadata
' rows in the ColumnDisplayName table: header text per language, width, format, read-only, hidden,
' precision, alignment and special type, optionally merged with a per-employee saved column order.
' The DGVDatabind overloads drive the flow. They load the metadata with LoadDisplayNames, rebuild
' the floating header labels, bind the source, add typed columns through AddNewCol (which calls
' SetColumnsParameters), and finish with Reorder, which applies the saved display order and
' visibility. The InternalColumnAdd and IsLoading flags keep the ColumnAdded and CellBeginEdit
' handlers quiet while a bind runs. The class also handles Enter-as-Tab, checkbox toggling with
' exclusive groups, a right-click column chooser, rotated header text, and saving or restoring a
' report layout.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

Imports System.Drawing.Drawing2D
Imports System.ComponentModel


''' <summary>
''' Implementing ITabOnEnterPossible exposes TabOnEnter, which ProcessCmdKey and ProcessDialogKey
''' read to turn Enter into Tab.
''' </summary>
Public Class EvrorenDataGridView
    Inherits DataGridView
    Implements ITabOnEnterPossible


#Region "RegionPublic"
#Region "RegionEvrorenDataGridView"

    Public Overrides Function GetClipboardContent() As DataObject
        Return MyBase.GetClipboardContent
    End Function

    Public ReadOnly Property HasRows() As Boolean
        Get
            ' Counts every row in the grid. The binding methods set AllowUserToAddRows to False,
            ' so after a bind no placeholder new-row is counted.
            Return Me.Rows.Count > 0
        End Get
    End Property

    Public Event EditCellKeyPress(ByVal keyData As Keys)
    ''' <summary>
    ''' Raised by MenuItemCheckChange after the matching column's visibility has already been
    ''' switched, so handlers see the new state.
    ''' </summary>
    Public Event ToolMenuChanged(ByVal sender As ToolStripMenuItem, ByVal isChecked As Boolean)

    Public Sub New()
        ' Header styling is set before InitializeComponent, so designer values applied there can
        ' still override it.
        Me.EnableHeadersVisualStyles = False
        Me.RowHeadersVisible = False

        InitializeComponent()

        ' components is recreated here so that the ColumnSelector menu built below is owned by
        ' this container.
        components = New System.ComponentModel.Container()
        Me.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Replaces the ContextMenuStrip created by the field initializer of ColumnSelector with
        ' one owned by components.
        ColumnSelector = New ContextMenuStrip(components)
        ColumnSelector.Name = "ColumnSelector"
        ColumnSelector.Size = New Size(102, 70)

        Me.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        cFunctions.SetDoubleBuffered(Me)
        Me.DoubleBuffered = True
        ' With EditOnEnter a cell enters edit mode as soon as it becomes current, so CellBeginEdit
        ' runs on each cell focus and can cancel it there.
        Me.EditMode = DataGridViewEditMode.EditOnEnter
    End Sub

#End Region
#Region "RegionParametre"

    ''' <summary>
    ''' Collects every DataGridViewComboBoxColumn seen by AddColone, including designer columns, so
    ''' ChangeLangue can rewrite each one's DisplayMember language suffix.
    ''' </summary>
    Private Comboboxes As New ArrayList '// la liste des colones combobox
    ''' <summary>
    ''' Built by CreateHeaderLabels from the "|"-separated list in each HeaderLabel row. A label
    ''' listed under several display indexes is widened by each of those columns in
    ''' columnwidthchange.
    ''' </summary>
    Private HeaderLabels As New Dictionary(Of Integer, List(Of EvrorenLabel)) '// INT as ColumnIndex As Key.  list of label (that width is shared) between severals columns

    ''' <summary>
    ''' Flat list used to remove and dispose every label on rebuild and to reset all of them before
    ''' columnwidthchange positions them.
    ''' </summary>
    Private HeaderLabelsList As New List(Of EvrorenLabel) '// simplest list for all the header labels
    ''' <summary>
    ''' Metadata for this grid, keyed by ChampName, plus rows named HeaderLabel. It stays Nothing
    ''' until LoadDisplayNames runs, and most methods here Select from it without a null check.
    ''' </summary>
    Private M_ColumnDisplayNames As cEvrorenDataTable '// DATA TABLE FOR THE DISPLAY NAMES OF COLUMNS
    ''' <summary>
    ''' Goes up by 14 when header labels are created. While it is above zero, SetColumnsParameters
    ''' prefixes header text with a newline so the text sits under the label.
    ''' </summary>
    Private HeaderLabelsHeight As Integer = 0 '// SAVING HEIGHT FOR PREVENT REEVRY LABEL OF MOVING
    Private InternalHEaderHeightChange As Boolean = False '// detect normal change for not reordering !!
    ''' <summary>
    ''' While True, AddColone skips metadata lookup and Reorder. The bind methods and AddNewCol set
    ''' it around their own column adds because they configure those columns themselves.
    ''' </summary>
    Private InternalColumnAdd As Boolean = False '// Will not trigger the added column event

    ''' <summary>
    ''' Two-letter suffix used to build the "Display_" metadata field name, for example "FR" reads
    ''' Display_FR. ResetColumnVisible also compares it with ShowOnlyInThisLang.
    ''' </summary>
    Public m_CurrentCodeLang As String = ""
    Private m_ColoneToCheck As New List(Of Integer)
    ''' <summary>
    ''' Group keys are assigned as the current group count, so they run 0, 1, 2 and restart at 0
    ''' after ClearCheckboxesGroup.
    ''' </summary>
    Private m_ColoneByGroupe As New Dictionary(Of Integer, List(Of Integer)) ' dela key est le numero du groupe , une liste de colone
    ''' <summary>
    ''' Maps a column name to its group key. Because Dictionary.Add throws on a repeated key, a
    ''' column can belong to only one group.
    ''' </summary>
    Private m_ColoneGroupNumber As New Dictionary(Of String, Integer)

    Private m_ReorderMe As Boolean = True
    ''' <summary>
    ''' Gates the right-click column chooser in CellMouseClick. The VisibleFields overload of
    ''' DGVDatabind turns it on.
    ''' </summary>
    Private m_ShowColumnsSelector As Boolean = False
    ''' <summary>
    ''' Zero means no employee: LoadDisplayNames then skips the per-employee order query and reads
    ''' plain metadata.
    ''' </summary>
    Private m_userID As Integer

#End Region
#Region "CustomProperty"
    Private OverwritingKey As Boolean = False  '// Save datas in a cell wihle in edit mode if a char key is pressed
    ''' <summary>
    ''' TabSent, RowComboBox and ColumnComboBox remember the cell where ComboBoxEndEdit last sent a
    ''' Tab, so a second commit event for that same cell does not send another.
    ''' </summary>
    Private TabSent As Boolean = False
    Private RowComboBox As Integer = -1
    Private ColumnComboBox As Integer = -1
    ''' <summary>
    ''' The combo editing control that currently has SelectionChangeCommitted attached. CellEndEdit
    ''' detaches it and clears this field.
    ''' </summary>
    Private UsingComboBox As ComboBox
    ''' <summary>
    ''' When True, formats containing "##0.00" get a second section for negatives. For example
    ''' "#,##0.00" becomes "#,##0.00;(#,##0.00)", so -300 displays as (300.00).
    ''' </summary>
    Private m_NegatifEntreParenthese As Boolean = False  '// si 300.00 => (300.00)

    ''' <summary>
    ''' Doubles backslashes and single quotes so a name can sit inside a quoted SQL literal: O'Brien
    ''' becomes O''Brien. Nothing returns an empty string.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Called at the start of each bind. Groups store column Index values, and those indexes refer
    ''' to columns that the bind is about to rebuild.
    ''' </summary>
    Public Sub ClearCheckboxesGroup()

        If m_ColoneByGroupe IsNot Nothing Then m_ColoneByGroupe.Clear()
        If m_ColoneGroupNumber IsNot Nothing Then m_ColoneGroupNumber.Clear()

    End Sub

    '//Automatic CheckBox behaviour -> only one can be choosen
    Public Sub CreateCheckboxesGroup(Colones As String())

        ' The new group's key is the count before adding, so with groups 0 and 1 present this one
        ' gets key 2. The loop below fills it through Last.
        Me.m_ColoneByGroupe.Add(Me.m_ColoneByGroupe.Count, New List(Of Integer))

        For Each Colone As String In Colones
            ' Stores the column's Index, not its DisplayIndex, so the group keeps pointing at the
            ' same column when columns are reordered. The named column must already exist in the
            ' grid.
            m_ColoneByGroupe.Last.Value.Add(Columns(Colone).Index)
            ' Dictionary.Add throws ArgumentException if this column name is already in a group.
            m_ColoneGroupNumber.Add(Colone, m_ColoneByGroupe.Last.Key)
        Next

    End Sub

    ''' <summary>
    ''' Cancels editing for columns whose metadata row has ReadOnly set, and for every cell while a
    ''' bind is in progress.
    ''' </summary>
    Private Sub EvrorenDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles Me.CellBeginEdit

        ' M_ColumnDisplayNames must already be loaded. A column with no metadata row yields an
        ' empty array and stays editable.
        Dim FoundRows() As DataRow = M_ColumnDisplayNames.Select("ChampName = '" + Me.Columns(e.ColumnIndex).Name + "'")

        If FoundRows.Count > 0 Then
            If CBool(FoundRows(0).Item("ReadOnly")) Or Me.IsLoading Then
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles CellClick and flips checkbox values in code, so one click toggles a checkbox without
    ''' relying on the grid's own checkbox editing.
    ''' </summary>
    Private Sub CellValueChange_Internal(sender As Object, e As DataGridViewCellEventArgs) Handles Me.CellClick


        ' Header clicks report -1 for the row or the column, so they are ignored.
        If e.RowIndex > -1 And e.ColumnIndex > -1 Then

            If Me.Columns(e.ColumnIndex).ReadOnly Then Exit Sub '// le if doit exister du au bug du CheckChanged du parent

            ' Checks both the column type and its cell template, so custom columns that use
            ' checkbox cells are toggled too.
            If TypeOf Me.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Or TypeOf Me.Columns(e.ColumnIndex).CellTemplate Is DataGridViewCheckBoxCell Then

                ' DBNull counts as unchecked, so the first click on an empty cell sets True.
                If Not IsDBNull(Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
                    Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Not CBool(Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = True
                End If
                ' EndEdit and Update commit the toggled value and repaint before the rest of the
                ' group is changed.
                Me.EndEdit()
                Me.Update()

                '// is column has a group of checkboxes ..
                If m_ColoneGroupNumber.ContainsKey(Me.Columns(e.ColumnIndex).Name) Then

                    '// Uncheck all checkboxes of this Group
                    For Each Entry As Integer In Me.m_ColoneByGroupe.Item(m_ColoneGroupNumber.Item(Me.Columns(e.ColumnIndex).Name))
                        ' Only the clicked row changes. For a group at column indexes 3, 4 and 5,
                        ' clicking index 4 in row 2 toggles that cell and sets indexes 3 and 5 in
                        ' row 2 to False, even when the click unchecks index 4.
                        If Entry <> e.ColumnIndex Then
                            Me.Rows(e.RowIndex).Cells(Entry).Value = False
                        End If
                    Next

                    Me.EndEdit()
                    Me.Update()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets DisplayIndex 0..n-1 so the columns appear in alphabetical order of their HeaderText.
    ''' </summary>
    Public Sub SortCol()
        Dim sortedDicTest As New Dictionary(Of String, String)()
        Dim TotalColumnsOrder As New List(Of Integer)

        For Each cln As DataGridViewColumn In Me.Columns
            ' Keyed by column Name, which is unique within the grid, so Add does not throw here.
            sortedDicTest.Add(cln.Name, cln.HeaderText)
        Next

        ' The query is deferred: Count and each indexed access run the sort again, so the cost
        ' grows quadratically with the column count, but the order is the same every time.
        Dim myOrderdDico = From entry In sortedDicTest Order By entry.Value Select entry

        Dim MyNewOrderColumns As Integer = 0
        For MyNewOrderColumns = 0 To myOrderdDico.Count - 1
            Me.Columns(myOrderdDico(MyNewOrderColumns).Key).DisplayIndex = MyNewOrderColumns
        Next
    End Sub
    ''' <summary>
    ''' Runs for every column added to the grid, whether by the designer, by calling code or by
    ''' AddNewCol.
    ''' </summary>
    Private Sub AddColone(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles Me.ColumnAdded

        Dim FoundRows() As DataRow = New DataRow() {}

        ' Combo columns are registered and given a drop-down button before the design-mode and
        ' internal-add checks, so designer and internal columns are covered too.
        If TypeOf e.Column Is DataGridViewComboBoxColumn Then
            Comboboxes.Add(e.Column)
            DirectCast(e.Column, System.Windows.Forms.DataGridViewComboBoxColumn).DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        End If

        If Me.DesignMode Then Exit Sub

        ' Only columns added outside the bind methods are configured here. Unnamed columns are
        ' skipped because they cannot match a ChampName.
        If Not InternalColumnAdd And e.Column.Name <> "" Then
            If IsNothing(M_ColumnDisplayNames) Then
                LoadDisplayNames()
            End If

            FoundRows = M_ColumnDisplayNames.Select("ChampName = '" + e.Column.Name + "'")
            SetColumnsParameters(FoundRows, e.Column)

            ' Runs the full Reorder after each column added this way, which also resets visibility
            ' through ResetColumnVisible.
            If Not InternalColumnAdd Then Call Reorder()

            If Me.Columns.Count > 0 Then
                ' Raising ColumnWidthChanged runs columnwidthchange, which repositions the header
                ' labels for the new column set.
                OnColumnWidthChanged(New DataGridViewColumnEventArgs(Me.Columns(0)))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Replaces M_ColumnDisplayNames with fresh metadata for this grid's Name, merged with the
    ''' current employee's saved column order when one exists.
    ''' </summary>
    Public Sub LoadDisplayNames()
        ''// on charge les noms pour les colonnes
        Dim objConnect As cConnectDatabase
        ' With stored settings present, the connection is built from those settings. Otherwise it
        ' reuses the global connection string.
        If mEvroren.g_Settings.Count > 0 Then
            objConnect = New cConnectDatabase(mEvroren.g_Settings.Item("CurrentIP"), mEvroren.g_Settings.Item("CurrentDBUserName"), mEvroren.g_Settings.Item("CurrentDBUserPass"), mEvroren.g_Settings.Item("CurrentDBName"), False, 3308)
        Else
            objConnect = New cConnectDatabase(mEvroren.G_DBConnection.GetCOnnString)
        End If

        ' Strips "_Clone" and everything after it from the control's own Name, for example
        ' "dgvX_Clone2" becomes "dgvX". The rename is permanent, so every later lookup uses the
        ' base grid's metadata.
        If Me.Name.Contains("_Clone") Then Me.Name = Me.Name.Substring(0, Me.Name.IndexOf("_Clone"))

        Try

            ' The old table is cleared and disposed before the new one is read. If every query
            ' below throws, the exception leaves the field Nothing.
            If Not IsNothing(M_ColumnDisplayNames) Then
                M_ColumnDisplayNames.Clear()
                M_ColumnDisplayNames.Dispose()
                M_ColumnDisplayNames = Nothing
            End If

            If Me.m_userID <> 0 Then
                ' Employee order rows exist only when this count is above zero. Otherwise the
                ' plain metadata query is used.
                If CInt(objConnect.GetDataScalar("SELECT COUNT(*) FROM PreferenceGridOrder WHERE NomGrid = '" & EscapeSql(Me.Name) & "' AND FKEmployer = " & Me.m_userID & ";")) > 0 Then
                    ' Hidden is 1 and Ordre is -1 for any field missing from the employee's order.
                    ' The REPLACE pair turns "Contenu" into "ShownContenu", and an already
                    ' prefixed "ShownContenu" goes to "ShownShownContenu" and then back to
                    ' "Contenu".
                    M_ColumnDisplayNames = objConnect.GetDataTable("SELECT REPLACE(REPLACE(DC.ChampName,'Contenu','ShownContenu'),'ShownShown','') AS ChampName, DC.Display_FR, DC.Display_EN, DC.`ReadOnly`, IF(OC.ChampName IS NULL, 1,0) AS Hidden, DC.`PermetNegatif`, DC.`Precision`, DC.`Format`, DC.`Width`, DC.`DropDownWidth`, IFNULL(OC.Ordre,-1) AS Ordre, DC.`ShowOnlyInThisLang`, DC.`TextAlign`, DC.`SpecialType`, DC.`Comment`, DC.`UpdateDate` " & vbNewLine &
                                "FROM `EvrorenPublic`.`ColumnDisplayName` AS DC " & vbNewLine &
                                "LEFT JOIN (SELECT NomGrid, ChampName, Display_FR, Display_EN, Ordre " & vbNewLine &
                                "FROM `PreferenceGridOrder` " & vbNewLine &
                                "WHERE `NomGrid` = '" & EscapeSql(Me.Name) & "' AND FKEmployer = " & Me.m_userID & ") AS OC " & vbNewLine &
                                "  ON OC.NomGrid = DC.TableName AND OC.ChampName = DC.ChampName " & vbNewLine &
                                "WHERE `TableName` = '" & EscapeSql(Me.Name) & "';", False)
                Else
                    ' Without saved order rows, the plain metadata rows are used as stored.
                    M_ColumnDisplayNames = objConnect.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = '" + EscapeSql(Me.Name) + "';", False)
                End If
            Else
                M_ColumnDisplayNames = objConnect.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = '" + EscapeSql(Me.Name) + "';", False)
            End If


        Catch ex As Exception
            ' Any failure in the branches above falls back to the plain query. If that also
            ' throws, the exception leaves this method.
            M_ColumnDisplayNames = objConnect.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = '" + EscapeSql(Me.Name) + "';", False)
        End Try

        objConnect.Close()
        objConnect = Nothing

    End Sub

    ''' <summary>
    ''' Applies one metadata row to a column and registers the grid with its EvrorenForm. It is
    ''' called from AddNewCol before the column joins the grid, and from ChangeLangue and AddColone
    ''' for columns already in it.
    ''' </summary>
    Public Sub SetColumnsParameters(ByVal MyRows() As DataRow, ByVal Column As DataGridViewColumn)
        Dim Dbconnect As cConnectDatabase = mEvroren.G_DBConnection

        Dim TableName As String = Me.Name

        If TypeOf Me.Parent Is EvrorenForm Then
            ' Registers the grid with its EvrorenForm once. Otherwise the walk goes up through
            ' containers until it reaches a EvrorenForm or the top control.
            If Not CType(Me.Parent, EvrorenForm).m_lstDetagridDeLaForm.Contains(Me) Then
                CType(Me.Parent, EvrorenForm).m_lstDetagridDeLaForm.Add(Me)
            End If
        ElseIf TypeOf Me.Parent Is TabPage Or TypeOf Me.Parent Is GroupBox Or TypeOf Me.Parent Is TableLayoutPanel Then
            Dim ParentOfDataGrid As Control = Me.Parent

            ' Stops at the first EvrorenForm or at a control with no parent. If no EvrorenForm is
            ' found, the grid is not registered.
            While Not (TypeOf ParentOfDataGrid Is EvrorenForm Or ParentOfDataGrid.Parent Is Nothing)
                ParentOfDataGrid = ParentOfDataGrid.Parent
            End While

            If TypeOf ParentOfDataGrid Is EvrorenForm AndAlso Not CType(ParentOfDataGrid, EvrorenForm).m_lstDetagridDeLaForm.Contains(Me) Then
                CType(ParentOfDataGrid, EvrorenForm).m_lstDetagridDeLaForm.Add(Me)
            End If
        End If


        ' With no metadata row, a blank row keyed by grid and column name is inserted. This column
        ' keeps its defaults until SetColumnsParameters next runs for it.
        If MyRows.Length = 0 Then
            Dbconnect.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.ColumnDisplayName (TableName,ChampName) VALUES('" + EscapeSql(TableName.ToString) + "','" + EscapeSql(Column.Name.ToString) + "')")

            ' Reloading replaces M_ColumnDisplayNames, so later Select calls see the new row.
            LoadDisplayNames()

        ElseIf MyRows.Length <= 1 Then

            ' Header text comes from Display_<language>, or from Display_FR when no language is
            ' set. A DBNull value leaves the current HeaderText.
            If Me.m_CurrentCodeLang <> "" Then
                If Not IsDBNull(MyRows(0)("Display_" + m_CurrentCodeLang)) Then
                    Column.HeaderText = MyRows(0)("Display_" + m_CurrentCodeLang).ToString
                End If
            Else
                If Not IsDBNull(MyRows(0)("Display_FR")) Then
                    Column.HeaderText = MyRows(0)("Display_FR").ToString
                End If
            End If

            ' A stored width of -10 or less leaves the column's current width unchanged.
            If Not EvrorenCInt(MyRows(0)("Width"), 0) <= -10 Then
                Column.Width = CInt(MyRows(0)("Width"))
            End If

            ' The drop-down width applies only to combo columns and only when the stored value is
            ' positive.
            If TypeOf Column Is DataGridViewComboBoxColumn And CInt(MyRows(0)("DropDownWidth")) > 0 Then
                DirectCast(Column, DataGridViewComboBoxColumn).DropDownWidth = CInt(MyRows(0)("DropDownWidth"))
            End If

            Try
                ' Columns whose names contain IMG, such as the generated IMG<name> image columns,
                ' or CustomDlRmkName are always read-only, whatever the metadata says.
                If Column.Name.Contains("IMG") Then
                    Column.ReadOnly = True
                ElseIf Column.Name.Contains("CustomDlRmkName") = True Then
                    Column.ReadOnly = True
                Else
                    If EvrorenCInt(MyRows(0)("ReadOnly"), 0) <> 0 Then

                        ' If the column's cell is being edited, the edit is ended and pending
                        ' messages are processed before the column becomes read-only. During
                        ' AddNewCol the column Index is still -1, so this never matches there.
                        If Me.CurrentCell IsNot Nothing AndAlso Me.CurrentCell.IsInEditMode AndAlso Me.CurrentCell.ColumnIndex = Column.Index Then
                            Me.EndEdit()
                            Application.DoEvents()
                        End If
                        Column.ReadOnly = True

                    Else
                        If EvrorenCInt(MyRows(0)("ReadOnly"), 0) = 0 Then

                            If Column.ReadOnly = False Then
                                Column.ReadOnly = False
                            End If
                        End If

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show("Table: " + Me.Name + " Colone: " + Column.Name + " -- Cette colone ne peut avoir le status readonly a " + MyRows(0)("ReadOnly").ToString)
            End Try


            ' A Format of empty or a single space leaves the column's existing format.
            If MyRows(0)("Format").ToString <> " " And MyRows(0)("Format").ToString <> "" Then
                Column.DefaultCellStyle.Format = MyRows(0)("Format").ToString

                If m_NegatifEntreParenthese AndAlso Column.DefaultCellStyle.Format.Contains("##0.00") Then
                    Column.DefaultCellStyle.Format = Column.DefaultCellStyle.Format & ";(" & Column.DefaultCellStyle.Format & ")"
                End If

            End If

            ' Visibility is set both ways here, so calling this method later overrides any
            ' visibility set before it. AddNewCol applies its own Visible argument only after this
            ' call.
            If EvrorenCInt(MyRows(0)("Hidden"), 0) <> 0 Then
                Column.Visible = False
            Else
                Column.Visible = True
            End If

            If TypeOf (Column) Is EvrorenDataGridViewNumBoxColumn Then
                ' Precision is applied only when the field exists, is not empty and is 0 or more.
                If MyRows(0).Table.Columns.Contains("Precision") AndAlso Not StringExtension.IsNullOrEmpty(MyRows(0)("Precision").ToString) AndAlso CInt(MyRows(0)("Precision")) >= 0 Then
                    DirectCast(Column, EvrorenDataGridViewNumBoxColumn).DecimalPrecision = CInt(MyRows(0)("Precision"))
                End If

                ' A PermetNegatif value of 0 makes the numeric column reject negatives; any other
                ' value allows them.
                If CInt(MyRows(0)("PermetNegatif")) = 0 Then
                    DirectCast(Column, EvrorenDataGridViewNumBoxColumn).PermetNegatif = False
                Else
                    DirectCast(Column, EvrorenDataGridViewNumBoxColumn).PermetNegatif = True
                End If
            End If

            ' The leading newline pushes header text down under the floating label that
            ' CreateHeaderLabels placed above it.
            If HeaderLabelsHeight > 0 Then Column.HeaderText = vbNewLine & Column.HeaderText

            ' The value is cast to DataGridViewContentAlignment, so 64 gives MiddleRight. Zero
            ' leaves the default alignment.
            If EvrorenCInt(MyRows(0)("TextAlign"), 0) <> 0 Then
                Column.DefaultCellStyle.Alignment = CType(EvrorenCInt(MyRows(0)("TextAlign"), 0), DataGridViewContentAlignment)
            End If

            ' A column tied to one language is hidden in the others: "EN" with current language
            ' "FR" hides it.
            If MyRows(0)("ShowOnlyInThisLang").ToString.Trim.Length > 0 And MyRows(0)("ShowOnlyInThisLang").ToString.Trim <> m_CurrentCodeLang Then
                Column.Visible = False
            End If

            ' CheckCrossIcon adds two Bitmap columns whose default values are the green check and
            ' the red X images. It also adds an expression column IMG<name> that shows X when the
            ' value is 0 and Check otherwise. The data source must be a cEvrorenDataTable, or a
            ' DataView over one.
            If MyRows(0)("SpecialType").ToString = "CheckCrossIcon" Then
                Dim VWTable As cEvrorenDataTable = Nothing
                If TypeOf Me.DataSource Is cEvrorenDataTable Then
                    VWTable = DirectCast(Me.DataSource, cEvrorenDataTable)
                ElseIf TypeOf Me.DataSource Is DataView Then
                    VWTable = DirectCast(DirectCast(Me.DataSource, DataView).Table, cEvrorenDataTable)
                End If
                If Not IsNothing(VWTable) Then
                    Dim NewCol As DataColumn = New DataColumn("Check")
                    If Not VWTable.Columns.Contains("Check") Then
                        NewCol.DataType = GetType(Bitmap)
                        NewCol.DefaultValue = My.Resources.Resources.GreenCheck
                        VWTable.Columns.Add(NewCol)
                        ' Each data column added here also gets a grid column through AddNewCol,
                        ' which runs SetColumnsParameters again for that new column.
                        Me.AddNewCol(NewCol, NewCol.ColumnName, True, Nothing)
                    End If

                    If Not VWTable.Columns.Contains("X") Then
                        NewCol = New DataColumn("X")
                        NewCol.DataType = GetType(Bitmap)
                        NewCol.DefaultValue = My.Resources.Resources.Red_X
                        VWTable.Columns.Add(NewCol)
                        Me.AddNewCol(NewCol, NewCol.ColumnName, True, Nothing)
                    End If

                    If Not VWTable.Columns.Contains("IMG" & Column.Name) Then
                        NewCol = New DataColumn("IMG" & Column.Name)
                        NewCol.DataType = GetType(Bitmap)
                        ' For a source column Actif, rows with Actif = 0 show the X bitmap and all
                        ' other rows show the Check bitmap.
                        NewCol.Expression = "iif(" & Column.Name & "=0,X,Check)"
                        VWTable.Columns.Add(NewCol)
                        Me.AddNewCol(NewCol, NewCol.ColumnName, True, Nothing)
                    End If

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Switches the grid's language and reapplies every column's metadata, header labels and combo
    ''' display members.
    ''' </summary>
    Public Sub ChangeLangue(ByVal CodeLang As String)

        ' The previous code is kept so combo DisplayMembers ending in it can be recognised below.
        Dim TmpCurrentCodeLang As String = m_CurrentCodeLang
        m_CurrentCodeLang = CodeLang

        Dim TestCombo As DataGridViewComboBoxColumn

        For Each TestCombo In Me.Comboboxes
            ' Replaces a trailing old language code with the new one, so "NomFR" becomes "NomEN".
            ' Members not ending in the old code are left alone.
            If TestCombo.DisplayMember.Length > 0 AndAlso TestCombo.DisplayMember.Substring(TestCombo.DisplayMember.Length - 2) = TmpCurrentCodeLang Then
                TestCombo.DisplayMember = TestCombo.DisplayMember.Substring(0, TestCombo.DisplayMember.Length - 2) & CodeLang
            End If
        Next

        If IsNothing(M_ColumnDisplayNames) Then
            LoadDisplayNames()
        End If


        ' Header labels are rebuilt with the new language's text before the columns are
        ' reconfigured.
        Me.CreateHeaderLabels(M_ColumnDisplayNames.Select("ChampName = 'HeaderLabel'"), CodeLang)

        Dim ColToUpdate As DataGridViewColumn
        Dim RowToTest() As DataRow
        For Each ColToUpdate In Columns

            ' Every column goes back through SetColumnsParameters, which resets header text,
            ' width, format and visibility for the new language.
            RowToTest = M_ColumnDisplayNames.Select("ChampName = '" + ColToUpdate.Name + "'")
            Me.SetColumnsParameters(RowToTest, ColToUpdate)
        Next

        If Me.Columns.Count > 0 Then
            OnColumnWidthChanged(New DataGridViewColumnEventArgs(Me.Columns(0)))
        End If

    End Sub

    '// mettre a jour les label du header en fonction de la taille des colones
    Private Sub columnwidthchange(sender As Object, e As DataGridViewColumnEventArgs) Handles Me.ColumnWidthChanged
        ' Repositions header labels over their columns. The running offset starts at 4 and grows
        ' by each visible column's width in display order.
        Dim TotalsWidths As Integer = 4
        Dim tempCol As New DataGridViewColumn()

        For Each L As EvrorenLabel In HeaderLabelsList
            ' A Width of -20 and a Left of -1 mark every label as not yet placed. A label with no
            ' visible column keeps these values.
            L.Width = -20
            L.Left = -1
        Next

        ' Walks only visible columns, in display order, with GetFirstColumn and GetNextColumn.
        For ColIndex As Integer = 0 To Me.Columns.GetColumnCount(DataGridViewElementStates.Visible) - 1
            If ColIndex = 0 Then
                tempCol = Me.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
            Else
                tempCol = Me.Columns.GetNextColumn(tempCol, DataGridViewElementStates.Visible, DataGridViewElementStates.None)
            End If
            If tempCol.Visible Then
                ' Labels are keyed by DisplayIndex, so they follow column positions rather than
                ' column identities.
                If Me.HeaderLabels.ContainsKey(tempCol.DisplayIndex) Then

                    For Each L As EvrorenLabel In Me.HeaderLabels.Item(tempCol.DisplayIndex)
                        ' The first column a label covers sets its Left; later ones widen it. With
                        ' grid Left 0, an offset of 4 and widths 100 then 80, Left is 6 and Width
                        ' is -20 + 96 + 80 = 156.
                        If L.Left = -1 Then
                            ' Labels belong to the grid's parent, so the grid's own Left is added
                            ' to turn grid coordinates into parent coordinates.
                            L.Left = TotalsWidths + 2 + Me.Left
                            L.Width += tempCol.Width - 4
                        Else
                            L.Width += tempCol.Width
                        End If

                    Next
                End If
            End If
            TotalsWidths += tempCol.Width
        Next

    End Sub

    ''' <summary>
    ''' Drops the existing header labels and creates one label per HeaderLabel row. The grid must
    ''' have a Parent, because labels are added to and removed from the parent's controls.
    ''' </summary>
    Private Sub CreateHeaderLabels(ByVal Rows() As DataRow, ByVal LangCode As String)
        '// a creer label pour le header de la grid en fonction du nombre de rows

        Dim SizeOfLabel As Integer = 14
        Dim HeaderRemove As Integer = 0


        For Each L As EvrorenLabel In HeaderLabelsList
            Me.Parent.Controls.Remove(L)
            HeaderRemove = L.Height
            L.Dispose()
        Next
        ' All labels are created with the same height, so subtracting one label's height undoes
        ' the single +14 added when they were created.
        Me.HeaderLabelsHeight -= HeaderRemove

        HeaderLabelsList.Clear()
        HeaderLabels.Clear()

        ' An empty array has an upper bound of -1, so no labels are made and the height stays
        ' reduced.
        If Rows.GetUpperBound(0) > -1 Then

            ' Height is increased once per rebuild, not once per label, because all labels share
            ' one strip above the header.
            Me.HeaderLabelsHeight += SizeOfLabel

            For Each row As DataRow In Rows
                Dim temp_lbl As New EvrorenLabel
                temp_lbl.AutoSize = False
                ' Labels are siblings of the grid in its parent and are brought to the front so
                ' they draw over the header cells.
                Me.Parent.Controls.Add(temp_lbl)
                temp_lbl.BringToFront()

                temp_lbl.Text = "Hey !!"
                ' The placeholder text and zero width are overwritten below and sized in
                ' columnwidthchange.
                temp_lbl.Width = 0
                temp_lbl.Top = Me.Top + 2
                temp_lbl.Height = SizeOfLabel


                ' Header text is aligned to the bottom so it stays clear of the label strip at the
                ' top.
                Me.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                If Not IsDBNull(row("Display_" + LangCode)) Then
                    temp_lbl.Text = row("Display_" + LangCode).ToString
                Else
                    temp_lbl.Text = "--"
                End If


                ' Hidden HeaderLabel rows still get a label, created invisible, so it still takes
                ' part in positioning.
                If Not IsDBNull(row("Hidden")) AndAlso CInt(row("Hidden")) <> 0 Then
                    temp_lbl.Visible = False
                End If

                HeaderLabelsList.Add(temp_lbl)

                ' HeaderLabel rows reuse the Width field as a "|"-separated list of display
                ' indexes: "2|3|4" attaches this label to display indexes 2, 3 and 4. Any
                ' non-numeric part throws on conversion.
                For Each ColDisplayIndex As Integer In row("Width").ToString.Split("|"c)
                    If HeaderLabels.ContainsKey(ColDisplayIndex) Then
                        HeaderLabels.Item(ColDisplayIndex).Add(temp_lbl)
                    Else
                        HeaderLabels.Add(ColDisplayIndex, New List(Of EvrorenLabel) From {temp_lbl})
                    End If

                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the live list, so callers see labels created or disposed by later rebuilds.
    ''' </summary>
    Public ReadOnly Property HeaderLbls() As List(Of EvrorenLabel)
        Get
            Return HeaderLabelsList
        End Get
    End Property

    ''' <summary>
    ''' Uses the user's current language code, or FR when there is no user.
    ''' </summary>
    Public Overloads Sub DGVDatabind(ByVal DataSource As Object, ByRef user As cEmployee)
        IsLoading = True
        'Lang code
        Dim LangCode As String = "FR"
        If user IsNot Nothing Then LangCode = user.CodeLangueCourrante

        DGVDatabind(DataSource, LangCode, user)
        IsLoading = False
    End Sub

    ''' <summary>
    ''' Rebuilds every column from the data source, shows all of them, and applies metadata, forced
    ''' booleans and saved order.
    ''' </summary>
    Public Overloads Sub DGVDatabind(ByVal DataSource As Object, ByVal LangCode As String, ByRef user As cEmployee)

        IsLoading = True

        If user Is Nothing Then
            m_userID = 0
        Else
            m_userID = user.ID
        End If


        ' Metadata must be loaded before CreateHeaderLabels and AddNewCol, which both Select from
        ' it.
        LoadDisplayNames()

        Dim AddedColName As String
        Dim Field As DataColumn
        m_CurrentCodeLang = LangCode

        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False

        ' The upper bound is evaluated once, so removing index 0 that many times empties the
        ' collection.
        For index = 0 To Me.Columns.Count - 1
            Me.Columns.RemoveAt(0)
        Next

        Me.ClearCheckboxesGroup()
        Me.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        Dim TestTable As DataTable
        ' The underlying table is found from a DataView, a DataRowView or a DataTable. Any other
        ' source type throws on DirectCast.
        If TypeOf (DataSource) Is DataView Then
            TestTable = DirectCast(DataSource, DataView).Table
        ElseIf TypeOf (DataSource) Is DataRowView Then
            TestTable = DirectCast(DataSource, DataRowView).DataView.Table
        Else
            TestTable = DirectCast(DataSource, DataTable)
        End If

        CreateHeaderLabels(M_ColumnDisplayNames.Select("ChampName = 'HeaderLabel'"), LangCode)

        ' Turning off auto-generation before setting DataSource keeps the grid from making its own
        ' columns; AddNewCol adds typed ones instead.
        Me.AutoGenerateColumns = False
        Me.DataSource = DataSource
        Me.InternalColumnAdd = True

        ' Grids listed in DictioForceCheckBox get the named columns rebuilt as Boolean, so
        ' AddNewCol makes checkbox columns for them.
        If DictioForceCheckBox.ContainsKey(Me.Name) Then
            Dim ListOfColByName As List(Of String) = DictioForceCheckBox(Me.Name)

            For Each NameOfForceCol As String In ListOfColByName
                Me.ChangeToBool(TestTable, NameOfForceCol)
            Next
        End If


        ' Loops over a copy's columns and looks each name up again in the live table, so AddNewCol
        ' receives the live DataColumn.
        For Each col As DataColumn In TestTable.Copy.Columns
            'If this column is not in Columns collection, add them
            AddedColName = col.ColumnName
            If Not IsNothing(TestTable.Columns(AddedColName.ToString)) Then
                Field = TestTable.Columns(AddedColName.ToString)
                Me.AddNewCol(Field, AddedColName, True, Nothing)
            End If

        Next

        If Me.Columns.Count > 0 Then
            OnColumnWidthChanged(New DataGridViewColumnEventArgs(Me.Columns(0)))
        End If


        ' InternalColumnAdd is cleared before Reorder so columns added afterwards are configured
        ' again by AddColone.
        InternalColumnAdd = False
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.MultiSelect = False
        Reorder()
        IsLoading = False
    End Sub

    ''' <summary>
    ''' Bind variant that also builds the right-click column chooser. VisibleFields decides which
    ''' columns start checked and shown, and filterColumn limits columns to those with metadata for
    ''' this language.
    ''' </summary>
    Public Overloads Sub DGVDatabind(ByVal DataSource As Object, ByVal VisibleFields As String(), ByVal LangCode As String, ByVal pParentForm As Form, ByVal filterColumn As Boolean, ByVal user As cEmployee)


        IsLoading = True
        Dim AddedColName As String
        If Not IsNothing(user) Then
            m_userID = user.ID
            ' The user's preference for parentheses on negatives is read before the licence check
            ' below can force it on.
            m_NegatifEntreParenthese = user.GetPreferenceChiffreNegatifEntreParenthese()
        End If

        Try
            ' When the Licences query returns 5 or 21, parentheses on negatives are forced on. Any
            ' error is ignored, which keeps the user's preference.
            If EvrorenCInt(mEvroren.G_DBConnection.GetDataScalar("SELECT ID FROM Licences;", "-1"), 0) = 5 Or EvrorenCInt(mEvroren.G_DBConnection.GetDataScalar("SELECT ID FROM Licences;", "-1"), 0) = 21 Then
                m_NegatifEntreParenthese = True
            End If
        Catch ex As Exception

        End Try

        '//save the filiaton parent form for futur column selcetor menu
        ParentForm = pParentForm

        ' Turns on the header right-click menu handled in CellMouseClick.
        m_ShowColumnsSelector = True

        LoadDisplayNames()

        m_CurrentCodeLang = LangCode

        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False

        Me.Columns.Clear()

        If Not IsNothing(ColumnSelector) Then
            ' Click handlers are detached from the old menu items before the items are discarded.
            For Each tsmi As ToolStripMenuItem In ColumnSelector.Items
                RemoveHandler tsmi.Click, AddressOf MenuItemCheckChange
            Next
            ColumnSelector.Items.Clear()
        End If

        Me.ClearCheckboxesGroup()
        Me.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        Dim TestTable As DataTable
        If TypeOf (DataSource) Is DataView Then
            TestTable = DirectCast(DataSource, DataView).Table
        ElseIf TypeOf DataSource Is DataRowView Then
            TestTable = DirectCast(DataSource, DataRowView).DataView.Table
        Else
            TestTable = DirectCast(DataSource, DataTable)
        End If


        ' In this overload the boolean conversion runs before DataSource is set, so the grid binds
        ' to the converted columns.
        If DictioForceCheckBox.ContainsKey(Me.Name) Then
            Dim ListOfColByName As List(Of String) = DictioForceCheckBox(Me.Name)

            For Each NameOfForceCol As String In ListOfColByName
                Me.ChangeToBool(TestTable, NameOfForceCol)
            Next
        End If

        CreateHeaderLabels(M_ColumnDisplayNames.Select("ChampName = 'HeaderLabel'"), LangCode)

        Me.AutoGenerateColumns = False

        Me.InternalColumnAdd = True

        Me.AutoGenerateColumns = False
        Me.DataSource = DataSource

        Me.InternalColumnAdd = True
        For Each col As DataColumn In TestTable.Copy.Columns
            'If this column is not in Columns collection, add them
            AddedColName = col.ColumnName.Trim()
            ' With filterColumn, a column is added only when it has a metadata row. A row limited
            ' to EN or FR is added only for that LangCode: ShowOnlyInThisLang "EN" with LangCode
            ' "FR" is skipped.
            If filterColumn Then
                If Not IsNothing(TestTable.Columns(AddedColName.ToString)) Then
                    ' The filtered DefaultView is used only for this lookup and is cleared
                    ' afterwards, because Reorder later uses the same view with its own filter.
                    M_ColumnDisplayNames.DefaultView.RowFilter = "ChampName = '" & AddedColName & "'"
                    If M_ColumnDisplayNames.DefaultView.Count > 0 Then
                        Dim VisbleLang As String = M_ColumnDisplayNames.DefaultView.ToTable().Rows(0).Item("ShowOnlyInThisLang").ToString.Trim.ToUpper
                        If VisbleLang = e_LangueCode.EN.ToString.ToUpper Or VisbleLang = e_LangueCode.FR.ToString.ToUpper Then
                            If VisbleLang = LangCode Then
                                AddColumnToGridAndCheckMenuStripItem(AddedColName, VisibleFields, ColumnSelector, TestTable, LangCode)
                            End If
                        Else
                            AddColumnToGridAndCheckMenuStripItem(AddedColName, VisibleFields, ColumnSelector, TestTable, LangCode)
                        End If
                    End If
                    M_ColumnDisplayNames.DefaultView.RowFilter = ""
                End If
            Else

                AddColumnToGridAndCheckMenuStripItem(AddedColName, VisibleFields, ColumnSelector, TestTable, LangCode)

            End If

        Next

        If Me.Columns.Count > 0 Then
            ' Only the first column is passed through SetColumnsParameters again, after all
            ' columns exist and while InternalColumnAdd is still True.
            SetColumnsParameters(M_ColumnDisplayNames.Select("ChampName = '" & Me.Columns(0).Name & "'"), Me.Columns(0))
        End If

        InternalColumnAdd = False

        If Me.Columns.Count > 0 Then
            OnColumnWidthChanged(New DataGridViewColumnEventArgs(Me.Columns(0)))
        End If

        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.MultiSelect = False
        ' Reorder ends with ResetColumnVisible, which resets visibility from metadata after the
        ' menu-driven visibility set per column.
        Reorder()
        IsLoading = False
    End Sub

    ''' <summary>
    ''' NeedToBeBold, PutInOne and PutInOneText are helper columns with no menu item. Every other
    ''' column gets a menu item whose Name equals the column name and whose Click toggles it.
    ''' </summary>
    Private Sub AddColumnToGridAndCheckMenuStripItem(ByVal columnName As String, ByVal VisibleFields As String(), ByVal ColumnSelector As ContextMenuStrip, ByVal Table As DataTable, ByVal LangCode As String)
        If columnName.[In]({"NeedToBeBold", "PutInOne", "PutInOneText"}) Then
            Dim Field As DataColumn = Table.Columns(columnName.ToString())
            AddNewCol(Field, columnName, VisibleFields.Contains(columnName), Nothing)
        Else
            Dim menuItem As New ToolStripMenuItem
            menuItem.Name = columnName.ToString
            AddHandler menuItem.Click, AddressOf MenuItemCheckChange
            Dim Field As DataColumn = Table.Columns(columnName.ToString())
            AddNewCol(Field, columnName, VisibleFields.Contains(columnName), menuItem)

            ' A column named with an EN or FR suffix starts checked only if listed and matching
            ' LangCode: "NomEN" listed with LangCode "FR" stays unchecked and hidden.
            If columnName.ToUpper.EndsWith(e_LangueCode.EN.ToString) Or columnName.ToUpper.EndsWith(e_LangueCode.FR.ToString) Then
                menuItem.Checked = VisibleFields.Contains(columnName) And columnName.ToUpper.EndsWith(LangCode)
            Else
                menuItem.Checked = VisibleFields.Contains(columnName)
            End If
            Me.Columns(columnName).Visible = menuItem.Checked
            ColumnSelector.Items.Add(menuItem)
        End If
    End Sub

    '// this sub must not call for bind the datasource in the grid.
    Public Overloads Sub DGVDatabind(ByVal DataSource As Object, ByVal Fields As System.Array, ByVal LangCode As String, Optional ByVal AllowHideColums As Boolean = False)

        ' Adds only the columns named in Fields, in that order. When Fields has fewer than two
        ' entries, the source is bound without adding columns here.
        IsLoading = True
        Dim AddedColName As String
        Dim Field As DataColumn

        LoadDisplayNames()

        m_CurrentCodeLang = LangCode

        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False

        ' The grid stays disabled while it is rebuilt and is enabled again at the end.
        Me.Enabled = False

        While Columns.Count > 0
            Me.Columns.RemoveAt(0)
        End While

        Me.ClearCheckboxesGroup()
        Me.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        Dim TestTable As DataTable
        If TypeOf (DataSource) Is DataView Then
            TestTable = DirectCast(DataSource, DataView).Table
        Else
            TestTable = DirectCast(DataSource, DataTable)
        End If


        CreateHeaderLabels(M_ColumnDisplayNames.Select("ChampName = 'HeaderLabel'"), LangCode)

        ' While this flag is True, AddColone skips any columns generated during the DataSource
        ' assignment below, so only later steps configure them.
        Me.InternalColumnAdd = True


        ' The upper bound must exceed 0, so a single-name array such as {"Nom"} takes the Else
        ' branch.
        If Fields.GetUpperBound(0) > 0 Then
            Me.AutoGenerateColumns = False
            Me.DataSource = DataSource

            For Each AddedColName In Fields
                'If this column is not in Columns collection, add them
                If Not IsNothing(TestTable.Columns(AddedColName.ToString)) Then
                    Field = TestTable.Columns(AddedColName.ToString)

                    If AllowHideColums Then
                        Me.AddNewCol(Field, AddedColName, True, Nothing)
                    Else
                        Me.AddNewCol(Field, AddedColName, True, Nothing)
                    End If

                End If

            Next
        Else
            ' With no field list, any columns come from the grid's own generation if
            ' AutoGenerateColumns is on. Only the first of them is configured below.
            Me.DataSource = DataSource
        End If

        InternalColumnAdd = False
        If Me.Columns.Count > 0 Then
            SetColumnsParameters(M_ColumnDisplayNames.Select("ChampName = '" & Me.Columns(0).Name & "'"), Me.Columns(0))
        End If

        If Me.Columns.Count > 0 Then
            OnColumnWidthChanged(New DataGridViewColumnEventArgs(Me.Columns(0)))
        End If

        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.MultiSelect = False
        Reorder()

        Me.Enabled = True
        IsLoading = False
    End Sub

    ''' <summary>
    ''' Chooses a column class from the DataColumn's type, applies metadata before adding it, and
    ''' labels the menu item with the final header text.
    ''' </summary>
    Private Sub AddNewCol(ByVal TableCol As DataColumn, ByVal item As String, Optional ByVal Visible As Boolean = True, Optional tsmItem As ToolStripMenuItem = Nothing)

        ' A throwaway menu item stands in when none is passed, so the Text assignment at the end
        ' always has a target.
        If IsNothing(tsmItem) Then
            tsmItem = New ToolStripMenuItem()
        End If

        Dim RowToTest As DataRow() = M_ColumnDisplayNames.Select("ChampName = '" + item.ToString + "'")
        ' Metadata is applied here before Columns.Add, so AddColone must skip these columns;
        ' AddNewCol clears the flag again at its end.
        Me.InternalColumnAdd = True
        If TableCol.DataType = GetType(DateTime) Or TableCol.DataType = GetType(DateTime) Then
            ' These named grids get plain text columns for dates instead of date-picker columns.
            Dim MyExeptionDGVARRAY As New List(Of String) From {"dgvTacheAuto", "dgvNoteTache", "dgvListeCallB2B2C"}
            If Not MyExeptionDGVARRAY.Contains(Me.Name) Then
                Dim newColumn As DataGridViewDatePickerColumn = New DataGridViewDatePickerColumn()
                newColumn.Name = item.ToString()
                newColumn.DataPropertyName = item.ToString()
                Me.SetColumnsParameters(RowToTest, newColumn)
                Me.Columns.Add(newColumn)
            Else
                '//old ap control for all dgv (except MyExeptionDGVARRAY to prevent incorrect display format)
                Dim newColumn As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                If (item.ToString() = "Seperator") Then
                    ' A column named "Seperator" gets the alternate report color as its
                    ' background.
                    newColumn.DefaultCellStyle.BackColor = mEvroren.g_RapportAlternateCOlor
                End If
                newColumn.Name = item.ToString
                newColumn.DataPropertyName = item.ToString()
                ' DataTable uses -1 for no length limit, so only a positive MaxLength is copied to
                ' the text box.
                If TableCol.MaxLength > 0 Then newColumn.MaxInputLength = TableCol.MaxLength
                Me.SetColumnsParameters(RowToTest, newColumn)
                Me.Columns.Add(newColumn)
            End If

        ElseIf TableCol.DataType = GetType(Boolean) Then
            Dim newColumn As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
            newColumn.Name = item.ToString
            newColumn.DataPropertyName = item.ToString
            Me.SetColumnsParameters(RowToTest, newColumn)
            Me.Columns.Add(newColumn)

        ElseIf TableCol.DataType = GetType(EvrorenComboboxProfession) Then
            Dim newColumn As DataGridViewComboProfColumn = New DataGridViewComboProfColumn()
            newColumn.Name = item.ToString
            newColumn.DataPropertyName = item.ToString
            Me.SetColumnsParameters(RowToTest, newColumn)
            Me.Columns.Add(newColumn)

        ElseIf TableCol.DataType = GetType(UInt16) Or
               TableCol.DataType = GetType(UInt32) Or
               TableCol.DataType = GetType(UInt64) Or
               TableCol.DataType = GetType(UInt32) Or
               TableCol.DataType = GetType(Int16) Or
               TableCol.DataType = GetType(Int32) Or
               TableCol.DataType = GetType(Int64) Or
               TableCol.DataType = GetType(Integer) Or
               TableCol.DataType = GetType(Decimal) Or
               TableCol.DataType = GetType(System.Double) Then

            Dim newColumn As EvrorenDataGridViewNumBoxColumn = New EvrorenDataGridViewNumBoxColumn()
            newColumn.Name = item.ToString
            newColumn.DataPropertyName = item.ToString()
            Me.SetColumnsParameters(RowToTest, newColumn)
            Me.Columns.Add(newColumn)
        ElseIf TableCol.DataType = GetType(Bitmap) Then
            Dim newColumn As DataGridViewImageColumn = New DataGridViewImageColumn()
            newColumn.Name = item.ToString
            newColumn.DataPropertyName = item.ToString()
            Me.SetColumnsParameters(RowToTest, newColumn)
            Me.Columns.Add(newColumn)

        Else
            Dim newColumn As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            If (item.ToString() = "Seperator") Then
                newColumn.DefaultCellStyle.BackColor = mEvroren.g_RapportAlternateCOlor
            End If
            newColumn.Name = item.ToString
            newColumn.DataPropertyName = item.ToString()
            If TableCol.MaxLength > 0 Then newColumn.MaxInputLength = TableCol.MaxLength
            Me.SetColumnsParameters(RowToTest, newColumn)
            Me.Columns.Add(newColumn)
        End If


        Me.InternalColumnAdd = False
        ' Hiding here after SetColumnsParameters means a False Visible argument wins over the
        ' metadata Hidden flag, until ResetColumnVisible runs.
        If Not Visible Then
            Me.Columns(item.ToString()).Visible = False
        End If

        ' The menu text copies the final header text, including any leading newline added for
        ' header labels; CheckToolStrip matches items on this text.
        tsmItem.Text = Me.Columns(item.ToString()).HeaderText
    End Sub

    'Les valeurs des couleurs sortent des doubles
    'Plutot que de grouiller du code, voilà
    Public Shadows Property BackgroundColor() As Color
        Get
            Return MyBase.BackgroundColor
        End Get
        Set(value As Color)
            ' A Color built from ARGB value 0 reports the Name "0"; such values are ignored so the
            ' previous colors stay. Any other color is applied to the header cells as well.
            If value.Name <> "0" Then
                MyBase.BackgroundColor = value
                Me.ColumnHeadersDefaultCellStyle.BackColor = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Sets each column's DisplayIndex from the metadata Ordre, fills VisibleColumns in that order,
    ''' sets sort modes and resets visibility.
    ''' </summary>
    Private Sub Reorder()
        '// mettre a jour l'ordre de display en base DB,
        '// puis updater avec ce qui est dans la table

        Dim _startIndex As Integer = 0
        Dim _orderSave As Integer = -1
        Dim newOrder As Integer

        ' Rows are taken in ascending Ordre, and those with Ordre -1, such as fields missing from
        ' the employee's saved order, are skipped.
        M_ColumnDisplayNames.DefaultView.Sort = "Ordre asc"
        M_ColumnDisplayNames.DefaultView.RowFilter = "Ordre > -1"
        VisibleColumns.Clear()
        Dim groupmenuItem As New ContextMenuStrip(Me.components)
        For Each Rw As DataRowView In M_ColumnDisplayNames.DefaultView

            '// si la colone existe dans le grid // si sa position est plus petite que le nombre de colonnes max.
            If Me.Columns.Contains(Rw.Item("ChampName").ToString) AndAlso Me.Columns.Count > (EvrorenCInt(Rw.Item("Ordre"), 0) + _startIndex) Then
                _orderSave = EvrorenCInt(Rw.Item("Ordre"), 0)
                newOrder = EvrorenCInt(Rw.Item("Ordre"), 0) + _startIndex
                ' A shifted position below zero is clamped to 0.
                Me.Columns.Item(Rw.Item("ChampName").ToString).DisplayIndex = CInt(IIf(newOrder < 0, 0, newOrder))
                VisibleColumns.Add(Me.Columns(Rw.Item("ChampName").ToString))
            Else
                If EvrorenCInt(Rw.Item("Ordre"), 0) <> _orderSave Then
                    _orderSave = EvrorenCInt(Rw.Item("Ordre"), 0)
                    _startIndex -= 1
                End If
            End If

        Next

        If Me.Columns.Count > 0 Then
            OnColumnWidthChanged(New DataGridViewColumnEventArgs(Me.Columns(0)))
        End If

        groupmenuItem.Dispose()

        ' Sort mode follows AllowUserToOrderColumns, which is also exposed as
        ' AllowUserToSortColumns.
        If Me.AllowUserToOrderColumns Then
            For Each col As DataGridViewColumn In Me.Columns
                col.SortMode = DataGridViewColumnSortMode.Automatic
            Next
        End If

        ' Visibility is reset from metadata last, overriding any visibility set earlier during the
        ' bind.
        ResetColumnVisible()

    End Sub
    ''' <summary>
    ''' Enables automatic sorting on every column, whatever AllowUserToOrderColumns says.
    ''' </summary>
    Public Sub ForceColumnOrder()
        For Each col As DataGridViewColumn In Me.Columns
            col.SortMode = DataGridViewColumnSortMode.Automatic
        Next

    End Sub
    Private Sub EvrorenDataGridView_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If m_ReorderMe Then
            m_ReorderMe = False
        End If

    End Sub

    Public Property TabOnEnter As Boolean = True Implements ITabOnEnterPossible.TabOnEnter

    ''' <summary>
    ''' When TabOnEnter is on, Enter is rewritten as Tab, and WParam is set to 9, the Tab key code.
    ''' A pending edit is committed before the base class moves to the next cell.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If (TabOnEnter AndAlso keyData = Keys.Enter) Then
            keyData = Keys.Tab
            msg.WParam = CType(9, System.IntPtr)

        End If
        If (keyData = Keys.Tab) Then
            CommitEdit(CType(0, DataGridViewDataErrorContexts))
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Same Enter-to-Tab rewrite and commit for keys that reach ProcessDialogKey instead of
    ''' ProcessCmdKey.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If (TabOnEnter AndAlso keyData = Keys.Enter) Then
            keyData = Keys.Tab
        End If
        If (keyData = Keys.Tab) Then
            CommitEdit(CType(0, DataGridViewDataErrorContexts))
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub EvrorenDataGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Me.CellMouseClick
        '//1 we are in auto display menu
        '//2 header mois, jsute
        '//3 only right click
        If m_ShowColumnsSelector AndAlso e.RowIndex = -1 And e.Button = MouseButtons.Right Then
            '//put the menu in the left header cell of the datagrid
            Dim menuX As Integer = MousePosition.X - Me.ParentForm.Location.X - 5
            Dim menuY As Integer = MousePosition.Y - Me.ParentForm.Location.Y - 23
            Dim p As Point = New Point(menuX, menuY)
            ColumnSelector.Show(Me, p)
        End If
    End Sub

    ''' <summary>
    ''' Toggles the item's check in code, then shows or hides the column whose name equals the
    ''' item's Name.
    ''' </summary>
    Public Sub MenuItemCheckChange(sender As Object, e As EventArgs)
        '//show & hide the columns
        Dim clickedItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        clickedItem.Checked = Not clickedItem.Checked
        Me.Columns(clickedItem.Name).Visible = clickedItem.Checked

        RaiseEvent ToolMenuChanged(clickedItem, clickedItem.Checked) '//let the user do ANY new EVENT WHEN COLUMN CHECKED /UNCHECKED

    End Sub
#End Region
#Region "Custom Column Title"
    ''' <summary>
    ''' Zero turns off rotated header drawing. Any other value is the angle in degrees used in
    ''' CellPainting.
    ''' </summary>
    Public Property HeaderTextDegrees As Integer = 0
    Public Property HeaderPadding As Integer = 20
    Private Sub DataGridView1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll
        If Not Me.HeaderTextDegrees = 0 Then
            If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
                ' Only the header strip is invalidated, so rotated header text is redrawn at the
                ' new scroll position.
                Invalidate(New Rectangle(0, 0, Me.Width, Me.ColumnHeadersHeight))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws rotated bold header text when HeaderTextDegrees is set, and draws PutInOne rows as one
    ''' text band across the visible columns.
    ''' </summary>
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles Me.CellPainting
        If Not Me.HeaderTextDegrees = 0 Then
            If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then
                Dim headerHeight As Integer = 0
                Dim headerWidth As Integer = 0
                Dim opposite As Integer = 0
                Dim MyHeaderPadding As Integer = 0

                e.PaintBackground(e.ClipBounds, True)

                Dim rect = Me.GetColumnDisplayRectangle(e.ColumnIndex, True)

                Dim sz As Drawing.Size = TextRenderer.MeasureText(e.Value.ToString(), e.CellStyle.Font)

                Dim headerFormat As New StringFormat()
                headerFormat = StringFormat.GenericTypographic

                '// positionning setup
                opposite = EvrorenCInt(Math.Sin(2 * Math.PI * Me.HeaderTextDegrees / 360) * sz.Width, 0)
                headerHeight = opposite + 10 + Me.HeaderPadding
                headerWidth = EvrorenCInt(Math.Ceiling(Math.Sqrt(sz.Width * sz.Width - opposite * opposite)) + 20, 0)

                ' Column width and header height only grow, never shrink, so the widest rotated
                ' header sets them.
                If Me.Columns(e.ColumnIndex).Width < headerWidth Then
                    Me.Columns(e.ColumnIndex).Width = headerWidth
                End If

                MyHeaderPadding = EvrorenCInt(Me.HeaderPadding / 2, 0)

                If Me.ColumnHeadersHeight < headerHeight Then
                    Me.ColumnHeadersHeight = headerHeight
                End If

                '// draw text
                e.Graphics.TranslateTransform(rect.X, Me.ColumnHeadersHeight - MyHeaderPadding)
                e.Graphics.RotateTransform(Me.HeaderTextDegrees * -1)

                Dim MyTextRenderingHint As Drawing.Text.TextRenderingHint
                MyTextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                e.Graphics.TextRenderingHint = MyTextRenderingHint
                Using BoldFont As New Font(Me.Font, FontStyle.Bold)
                    e.Graphics.DrawString(e.Value.ToString(), BoldFont, Brushes.Black, New PointF(0, 0))
                End Using

                ' The rotation and translation are undone in reverse order, so later cells paint
                ' in normal coordinates.
                e.Graphics.RotateTransform(Me.HeaderTextDegrees)
                e.Graphics.TranslateTransform(rect.X * -1, (Me.ColumnHeadersHeight - MyHeaderPadding) * -1)
                e.Handled = True
            End If
        End If


        If e.RowIndex <> -1 AndAlso Me.Columns.Contains("PutInOne") AndAlso CBool(Me.Rows(e.RowIndex).Cells("PutInOne").Value) AndAlso Me.Columns.Contains("PutInOneText") _
            AndAlso Me.Rows(e.RowIndex).Cells("PutInOneText").Value.ToString.Trim <> "" Then '//Put One Only e.g Column title
            ' Scans from the last column back to index 1 for the last visible one. With five
            ' columns and index 4 hidden, the result is 3. If only column 0 is visible, it stays
            ' 0.
            Dim TotalVisible As Integer = 0, I As Integer = Me.Columns.Count - 1
            Do While TotalVisible = 0 AndAlso I > 0
                If Me.Columns(I).Visible Then TotalVisible = I
                I = I - 1
            Loop
            ' Only the last visible cell of the row draws the band, and it covers x 0 to the sum
            ' of all visible column widths.
            If e.ColumnIndex = TotalVisible Then '// Do this only in the last visible column..
                Dim x As String = Me.Rows(e.RowIndex).Cells("PutInOneText").Value.ToString
                Dim MyWidth As Integer = 0
                Dim MyHeitgh As Integer = CInt(Me.Rows(e.RowIndex).Height)
                Dim DisplayRect As Rectangle
                For Each coll As DataGridViewColumn In Me.Columns
                    If coll.Visible Then
                        MyWidth += coll.Width
                    End If
                Next

                Using GridLineBrush As Brush = New SolidBrush(Me.GridColor)
                    Using backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                        Using gridLinePen As Pen = New Pen(GridLineBrush)
                            DisplayRect = New Rectangle(0, e.CellBounds.Y, MyWidth, MyHeitgh)
                            e.Graphics.FillRectangle(backColorBrush, DisplayRect)
                            Using BoldFont As New Font(e.CellStyle.Font, FontStyle.Bold)
                                e.Graphics.DrawString(x, BoldFont, Brushes.Black, DisplayRect)
                            End Using
                            e.Handled = True
                            Return
                        End Using
                    End Using
                End Using
            End If
        End If

    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Linear scan that stops by pushing i past the end. Equals is type-sensitive, so an Integer 5
    ''' does not match a Long 5.
    ''' </summary>
    Public Function ContainsValue(column As String, searchValue As Object) As Boolean
        Dim ReturnBoolean As Boolean = False
        For i As Integer = 0 To Me.Rows.Count - 1
            If Me.Rows(i).Cells(column).Value.Equals(searchValue) Then
                ReturnBoolean = True
                i = Me.Rows.Count
            End If
        Next
        Return ReturnBoolean
    End Function
    ''' <summary>
    ''' Compares text forms, so a cell holding the number 5 matches "5".
    ''' </summary>
    Public Function ContainsValueAsString(column As String, searchValue As String) As Boolean
        Dim ReturnBoolean As Boolean = False

        For i As Integer = 0 To Me.Rows.Count - 1
            If Me.Rows(i).Cells(column).Value.ToString = searchValue Then
                ReturnBoolean = True
                i = Me.Rows.Count
            End If

        Next
        Return ReturnBoolean
    End Function

    ''' <summary>
    ''' Stores the visible columns in display order with their widths, plus the sort column and
    ''' direction, updating the existing record for this user and report or inserting a new one.
    ''' </summary>
    Public Sub SaveLayout(ByRef User As cEmployee, ByRef ReportID As Integer)

        'Used to save the current layout, default sorting field, order by field, visible field, visible width
        'If other field is sorted, OrderByFieldvarable should be sorted by passing in the name of the column to be sorted 
        'and OrderByDirection as ASC or DESC, please do this before executing the statement below 

        Dim myVisibleField As New List(Of String)
        Dim myVisibleWidth As New List(Of Double)
        Dim OrderByField = String.Empty
        Dim OrderByDirection = String.Empty

        If Not Me Is Nothing Then
            ' Ordering by DisplayIndex saves fields in on-screen order, which FormatUI later
            ' restores as display indexes 0, 1 and so on.
            For Each col As DataGridViewColumn In Me.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(item) item.DisplayIndex)
                If col.Visible Then
                    myVisibleField.Add(col.Name)
                    myVisibleWidth.Add(col.Width)
                End If

            Next

        End If


        Dim ColumName As String = String.Empty
        Dim Direction As String = String.Empty

        If Me.SortedColumn IsNot Nothing Then
            ColumName = Me.SortedColumn.Name
            ' The direction is saved as "Ascending", "Descending" or "None". SetSortColumn later
            ' parses it as a ListSortDirection, so "None" fails to parse and no sort is applied.
            Direction = Me.SortOrder.ToString
        End If

        If CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM PreferenceEmployerDisplayRapport WHERE FKUserID = " & User.ID & " AND FKRapportID = " & ReportID & ";")) > 0 Then
            PreferenceDisplayReport.Update(User.ID, ReportID, myVisibleField, myVisibleWidth, ColumName, Direction, mEvroren.G_DBConnection)
        Else
            PreferenceDisplayReport.Insert(User.ID, ReportID, myVisibleField, myVisibleWidth, ColumName, Direction, mEvroren.G_DBConnection)

        End If

    End Sub


    Public Sub DeleteLayout(ByRef User As cEmployee, ByRef ReportID As Integer)
        PreferenceDisplayReport.Delete(User.ID, ReportID)

    End Sub

    ''' <summary>
    ''' Applies a saved layout to this grid and an optional totals grid, and returns False when the
    ''' result leaves no visible column. Nothing happens when the grid has no rows.
    ''' </summary>
    Public Function FormatUI(ByRef User As cEmployee, ByRef TotalGrid As EvrorenDataGridView, ByRef ReportID As Integer, ByRef Connection As cConnectDatabase) As Boolean
        '// Formatting the layout by called the setting of layout and setting column fields and width
        Dim everythingIsOk As Boolean = True
        Dim MyPreferenceReport As PreferenceDisplayReport
        MyPreferenceReport = PreferenceDisplayReport.GetItem(User.ID, ReportID, Connection)

        If Not Me Is Nothing Then
            If Rows.Count > 0 Then
                If (MyPreferenceReport IsNot Nothing AndAlso Not MyPreferenceReport.VisibleField Is Nothing) Then
                    ' Everything is hidden and every menu item unchecked first, so only the saved
                    ' fields end up shown.
                    HideAllColumn()
                    HideAllColumnOfTotalGrid(TotalGrid)
                    UncheckToolStrip()

                    For I As Integer = 0 To MyPreferenceReport.VisibleField.Count - 1

                        SetColumnVisible(MyPreferenceReport.VisibleField(I))
                        SetColumnVisibleInTotalGrid(TotalGrid, MyPreferenceReport.VisibleField(I))
                        ' The list position becomes the display index, so saved {"B","A"} puts B
                        ' at 0 and A at 1, in both grids.
                        setDisplayOrder(MyPreferenceReport.VisibleField(I), I)

                        If Not IsNothing(TotalGrid) Then TotalGrid.setDisplayOrder(MyPreferenceReport.VisibleField(I), I)
                        ' Widths are read in parallel with field names, so the saved width list
                        ' must be at least as long as the field list.
                        SetWidthOfColumns(MyPreferenceReport.VisibleField(I), CInt(MyPreferenceReport.VisibleFieldWidth(I)))
                        CheckToolStrip(MyPreferenceReport.VisibleField(I))
                    Next

                    SetSortColumn(MyPreferenceReport.OrderByField, MyPreferenceReport.OrderByDirection)

                End If

                If Not Me.Columns.Cast(Of DataGridViewColumn).ToList.Any(Function(i) i.Visible = True) Then
                    everythingIsOk = False
                End If
            End If
        End If
        Return everythingIsOk
    End Function

    Private Sub HideAllColumn()

        For Each DataColumn As DataGridViewColumn In Columns
            DataColumn.Visible = False
        Next
    End Sub

    Private Sub UncheckToolStrip()
        For Each MenuItem As ToolStripMenuItem In Me.ColumnSelector.Items
            MenuItem.Checked = False
        Next
    End Sub


    Private Sub SetWidthOfColumns(ByVal ColName As String, ByVal ColWidth As Integer)
        If Columns.Contains(ColName) Then
            Columns(ColName).Width = ColWidth
        End If
    End Sub


    Private Sub HideAllColumnOfTotalGrid(ByRef TotalGrid As EvrorenDataGridView)
        If Not IsNothing(TotalGrid) Then
            '// Also Set all column hide in total grid 
            For Each DataColumn As DataGridViewColumn In TotalGrid.Columns
                DataColumn.Visible = False
            Next
        End If
    End Sub
    Private Function SetColumnVisibleInTotalGrid(ByRef TotalGrid As EvrorenDataGridView, ByVal columName As String) As Integer
        If Not IsNothing(TotalGrid) Then
            If TotalGrid.Columns.Contains(columName) Then
                TotalGrid.Columns(columName).Visible = True
            End If
        End If

    End Function
    Private Function SetColumnVisible(ByVal columnName As String) As Integer
        If Columns.Contains(columnName) Then
            Columns(columnName).Visible = True
        End If
    End Function
    Private Sub setDisplayOrder(ByVal Columnname As String, ByVal OrderDisplay As Integer)
        If Columns.Contains(Columnname) Then
            Columns(Columnname).DisplayIndex = OrderDisplay
        End If
    End Sub

    ''' <summary>
    ''' Visibility rules: Hidden set hides the column; otherwise it is shown when ShowOnlyInThisLang
    ''' is empty or equals the current language, and hidden in every other case.
    ''' </summary>
    Public Sub ResetColumnVisible()
        For Each DataColumn As DataGridViewColumn In Me.Columns
            Dim theRow(-1) As DataRow
            theRow = M_ColumnDisplayNames.Select("ChampName = '" + DataColumn.Name + "'")
            If theRow.Length >= 1 Then
                If EvrorenCInt(theRow(0)("Hidden"), 0) <> 0 Then
                    Columns.Item(DataColumn.Name).Visible = False
                ElseIf theRow(0)("ShowOnlyInThisLang").ToString.Trim = String.Empty Or theRow(0)("ShowOnlyInThisLang").ToString.Trim = Me.m_CurrentCodeLang Then
                    Columns.Item(DataColumn.Name).Visible = True
                Else
                    Columns.Item(DataColumn.Name).Visible = False
                End If
            Else
                ' Columns with no metadata row are hidden.
                Columns.Item(DataColumn.Name).Visible = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the first menu item whose Text equals the column's header text, as set by AddNewCol,
    ''' and checks it.
    ''' </summary>
    Private Function CheckToolStrip(ByVal columnName As String) As Integer
        If Columns.Contains(columnName) Then

            If Not IsNothing(ColumnSelector) AndAlso ColumnSelector.Items.Count > 0 Then
                Dim ColumnText As String = Me.Columns(columnName).HeaderText
                For Each MenuItem As ToolStripMenuItem In Me.ColumnSelector.Items
                    If MenuItem.Text = ColumnText Then
                        MenuItem.Checked = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    Private Sub SetSortColumn(ByVal OrderByField As String, ByVal OrderByDirection As String)

        Dim listDirection As ListSortDirection
        ' Sorts only when both values are present, the column exists and the direction parses as
        ' Ascending or Descending.
        If StringExtension.IsNullOrEmpty(OrderByField) = False AndAlso StringExtension.IsNullOrEmpty(OrderByDirection) = False _
            AndAlso Columns.Contains(OrderByField) AndAlso [Enum].TryParse(OrderByDirection, listDirection) Then
            Sort(Columns(OrderByField), listDirection)
        End If
    End Sub

    ''' <summary>
    ''' Restores saved widths only, leaving visibility and order unchanged. The loop length comes
    ''' from the width list, and field names are read in parallel.
    ''' </summary>
    Public Sub FormatWidth(ByRef User As cEmployee, ByRef ReportID As Integer, ByRef Connection As cConnectDatabase)
        Dim MyPreferenceReport As PreferenceDisplayReport
        MyPreferenceReport = PreferenceDisplayReport.GetItem(User.ID, ReportID, Connection)

        If Not Me Is Nothing AndAlso Not MyPreferenceReport Is Nothing AndAlso Not MyPreferenceReport.VisibleField Is Nothing Then
            Dim TestingSlow As Integer = 0


            For I As Integer = 0 To MyPreferenceReport.VisibleFieldWidth.Count - 1
                If Columns.Contains(MyPreferenceReport.VisibleField(I)) Then
                    Columns(MyPreferenceReport.VisibleField(I)).Width = CInt(MyPreferenceReport.VisibleFieldWidth(I))
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' The field initializer's menu is replaced in the constructor by one owned by components.
    ''' </summary>
    Public ColumnSelector As New ContextMenuStrip

    ''' <summary>
    ''' Filled by Reorder with the columns it placed, in ascending saved order.
    ''' </summary>
    Public VisibleColumns As New List(Of DataGridViewColumn)

    Public Property ShowColumnsSelector() As Boolean '// protege par l event

        Get
            Return m_ShowColumnsSelector
        End Get
        Set(value As Boolean)
            m_ShowColumnsSelector = value
        End Set

    End Property

    ''' <summary>
    ''' This field hides the inherited Control.ParentForm, so code here reading ParentForm gets the
    ''' form passed to DGVDatabind, not the containing form.
    ''' </summary>
    Public ParentForm As Form

    Private Sub comboBox_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' Acts only while the drop-down list is open, that is, when an item is picked from the
        ' list.
        If CType(sender, ComboBox).DroppedDown Then

            ComboBoxEndEdit(sender)

        End If

    End Sub

    ''' <summary>
    ''' After a profession is added, reloads the column's list from the combo's query and swaps in a
    ''' clone that keeps the old position and width. Any error is swallowed.
    ''' </summary>
    Private Sub ReloadProfDatabind(ByRef sender As Object)

        Try

            Dim theCurrentCol As DataGridViewComboProfColumn = DirectCast(Me.Columns(Me.CurrentCell.ColumnIndex), DataGridViewComboProfColumn)

            Dim oldDisplay As Integer = theCurrentCol.DisplayIndex

            Dim MyComboBoxProfForm As ComboBoxProffEdit = CType(sender, ComboBoxProffEdit)

            theCurrentCol.DataSource = G_DBConnection.GetDataTable(MyComboBoxProfForm.GetQuerry, False)

            '//cache
            Dim tmpComboCol As DataGridViewComboProfColumn = DirectCast(theCurrentCol.Clone, DataGridViewComboProfColumn)
            ' The clone carries the new DataSource, and it gets the old Name so later lookups by
            ' name still find it.
            tmpComboCol.Name = theCurrentCol.Name

            ComboBoxEndEdit(sender)


            Me.Columns.Remove(theCurrentCol)
            Me.Columns.Add(tmpComboCol)
            tmpComboCol.DisplayIndex = oldDisplay

            ' The width is read from the removed column before it is disposed.
            Me.Columns(tmpComboCol.Name).Width = theCurrentCol.Width

            theCurrentCol.Dispose()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ComboBoxEndEdit(ByVal sender As Object)
        ' Save bool to fix the double event (SelectIndexChanged during the bindings). 
        ' With a bool savecurrentcell changed. 

        Dim lastindexcombobox As Integer = CType(sender, ComboBox).SelectedIndex

        Dim ProceedOneMore As Boolean = False

        ' Selected index -1 (nothing) and 0 (the first item) are both ignored, so picking the
        ' first item never commits or tabs.
        If Not lastindexcombobox = -1 And Not lastindexcombobox = 0 Then
            If Me.CurrentCell.IsInEditMode Then
                If sender.GetType.ToString = "BelmeRen.ComboBoxProffEdit" Then

                    Dim colName As String = CType(Me.Columns(Me.CurrentCell.ColumnIndex), DataGridViewComboProfColumn).DataPropertyName
                    Dim RowToCheck As Integer = Me.CurrentCell.RowIndex

                    ' A profession combo writes its SelectedValue straight to the current row's
                    ' cell. That cell is looked up by DataPropertyName, which AddNewCol sets equal
                    ' to the column Name.
                    Me.Rows(RowToCheck).Cells(colName).Value = CType(sender, ComboBoxProffEdit).SelectedValue
                ElseIf sender.GetType.ToString = "System.Windows.Forms.DataGridViewComboBoxEditingControl" Then
                    ' A standard combo continues only when its editing row is the current row.
                    ProceedOneMore = CType(sender, System.Windows.Forms.DataGridViewComboBoxEditingControl).EditingControlRowIndex = Me.CurrentCell.RowIndex
                End If

            End If
        End If

        ' Tab is sent when none was sent before or the current cell differs from the last one.
        ' After a Tab from row 2, column 3, another commit there is ignored, while row 3, column 3
        ' proceeds.
        If ProceedOneMore AndAlso ((TabSent And (Not ColumnComboBox = Me.CurrentCell.ColumnIndex Or Not RowComboBox = Me.CurrentCell.RowIndex)) Or Not TabSent) Then  ' fix evil double event
            System.Windows.Forms.SendKeys.Send("{TAB}")
            TabSent = True

            RowComboBox = Me.CurrentCell.RowIndex
            ColumnComboBox = Me.CurrentCell.ColumnIndex

        End If

    End Sub

    ''' <summary>
    ''' Hooks SelectionChangeCommitted for standard combo cells and profession combo cells, and
    ''' hooks ProfessionAdded for profession cells.
    ''' </summary>
    Private Sub EvrorenDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles Me.EditingControlShowing

        Dim usingWindowsForm =
            If(
                (Not IsDBNull(CType(sender, System.Windows.Forms.DataGridView).CurrentCell.GetType.ToString)) AndAlso
                CType(sender, System.Windows.Forms.DataGridView).CurrentCell.GetType.ToString = "System.Windows.Forms.DataGridViewComboBoxCell",
                1, 0)

        If usingWindowsForm = 1 OrElse CType(sender, System.Windows.Forms.DataGridView).CurrentCell.GetType.ToString = "BelmeRen.DataGridViewComboProfCell" Then
            UsingComboBox = TryCast(e.Control, System.Windows.Forms.ComboBox)
            ' Added each time an editor shows. CellEndEdit removes it, so the handler is attached
            ' once per edit.
            AddHandler UsingComboBox.SelectionChangeCommitted, AddressOf comboBox_SelectedIndexChanged

            If CType(sender, System.Windows.Forms.DataGridView).CurrentCell.GetType.ToString = "BelmeRen.DataGridViewComboProfCell" Then
                Dim MyComboBoxProf As EvrorenComboboxProfession = (TryCast(e.Control, EvrorenComboboxProfession))
                ' DataGridView reuses editing controls, so the handler is removed before it is
                ' added again to avoid attaching it twice.
                RemoveHandler MyComboBoxProf.ProfessionAdded, AddressOf ReloadProfDatabind
                AddHandler MyComboBoxProf.ProfessionAdded, AddressOf ReloadProfDatabind
            End If
        End If

    End Sub


    Private Sub EvrorenDataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles Me.CellEndEdit
        If Not UsingComboBox Is Nothing Then
            RemoveHandler UsingComboBox.SelectionChangeCommitted, AddressOf comboBox_SelectedIndexChanged
            UsingComboBox = Nothing
        End If
    End Sub

    Private Sub EvrorenDataGridView_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles Me.CellLeave
        ' Each cell's pending edit is committed as the cell is left.
        CommitEdit(CType(0, DataGridViewDataErrorContexts))
    End Sub

    Private Sub EvrorenDataGridView_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles Me.CellFormatting
        If Me.SelectionMode = DataGridViewSelectionMode.CellSelect And Not Me.MultiSelect Then
            ' The row tint is skipped only when the parent is an EvrorenForm with EstComptabilite
            ' set.
            If Not TypeOf Me.Parent Is EvrorenForm OrElse CType(Me.Parent, EvrorenForm).EstComptabilite = False Then
                ' AndAlso binds tighter than OrElse, so the row is tinted when it is the first
                ' selected row or holds the first selected cell.
                If Me.SelectedRows.Count > 0 AndAlso e.RowIndex = Me.SelectedRows(0).Index OrElse Me.SelectedCells.Count > 0 AndAlso Me.SelectedCells(0).RowIndex = e.RowIndex Then
                    e.CellStyle.BackColor = e.CellStyle.SelectionBackColor
                End If
            End If
        End If
    End Sub

    Private Sub EvrorenDataGridView_ReadOnlyChanged(sender As Object, e As EventArgs) Handles Me.ReadOnlyChanged
        ' A read-only grid switches to cell selection, which turns on the row tint in
        ' CellFormatting. An editable grid returns to full-row selection.
        If Me.ReadOnly Then
            Me.SelectionMode = DataGridViewSelectionMode.CellSelect
            Me.MultiSelect = False
        Else
            Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            Me.MultiSelect = False
        End If
    End Sub

    Private Sub EvrorenDataGridView_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles Me.RowEnter
        If Me.Name = "dgvRapportCodeText_Display" Then
            ' That one named grid repaints fully each time a row is entered.
            Me.Refresh()
        End If
    End Sub

    Private Sub EvrorenDataGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Me.ColumnHeaderMouseClick
    End Sub

    ''' <summary>
    ''' Replaces a column with a Boolean column at the same position. Empty or null values become
    ''' False; numbers convert nonzero to True; text must read "True" or "False", or ChangeType
    ''' throws.
    ''' </summary>
    Private Sub ChangeToBool(ByRef DataSource As DataTable, ByRef ColName As String)

        If DataSource.Columns.Contains(ColName) Then

            ' The table must not already contain a column named "temporary", or Add throws.
            DataSource.Columns.Add("temporary", GetType(Boolean))
            ' The new column takes the original's ordinal and pushes the original right, so after
            ' the original is removed the new column sits in its old place.
            DataSource.Columns("temporary").SetOrdinal(DataSource.Columns(ColName).Ordinal)

            For Each rw As DataRow In DataSource.Rows

                If StringExtension.IsNullOrEmpty(rw(ColName).ToString) Then
                    rw("temporary") = 0
                Else
                    rw("temporary") = System.Convert.ChangeType(rw(ColName), GetType(Boolean))
                End If

            Next

            DataSource.Columns.Remove(ColName)
            DataSource.Columns("temporary").ColumnName = ColName
        End If
    End Sub

    ''' <summary>
    ''' Set for the whole of each bind, so CellBeginEdit cancels edits made while columns are being
    ''' rebuilt.
    ''' </summary>
    Private IsLoading As Boolean = False

    ''' <summary>
    ''' Hidden from the property grid and not serialized by the designer, so it only has meaning at
    ''' run time.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property GetSetIsLoading As Boolean
        Get
            Return IsLoading
        End Get
        Set(value As Boolean)
            IsLoading = value
        End Set
    End Property

    ''' <summary>
    ''' Grid name to the columns that the bind methods convert to Boolean with ChangeToBool before
    ''' columns are built.
    ''' </summary>
    Private DictioForceCheckBox As New Dictionary(Of String, List(Of String)) From
        {
         {"dgvNewNQote_Display", New List(Of String) From {"Vendu"}},
         {"dgvDebalance_Display", New List(Of String) From {"Annule"}},
         {"dgvNouvellePolices_Display", New List(Of String) From {"Renverse", "Annuler"}},
         {"dgvConciliationAssureur", New List(Of String) From {"ConcilErreur", "Concilier", "TauxChanged", "ConcilierHide"}},
         {"dgvConciliationDownload", New List(Of String) From {"Concilier", "ConcilierHide", "ConcilOri"}},
         {"dgvRapportEDocsTraiter", New List(Of String) From {"Concilier", "ConcilierHide", "ConcilOri"}},
         {"dgvRetention_Display", New List(Of String) From {"NbFacture", "Rentention", "NbFacture2ans", "Rentention2ans"}},
         {"dgvSMSFermer_Display", New List(Of String) From {"IsAttachement"}},
         {"dgvSMSOuvert_Display", New List(Of String) From {"IsAttachement"}},
         {"dgvRapportTEF_Display", New List(Of String) From {"Paye"}}
        }


    Public Property HideOtherLanguageColumns As Boolean = False

    ''' <summary>
    ''' Wraps AllowUserToOrderColumns, which Reorder reads to decide whether columns get automatic
    ''' sort mode.
    ''' </summary>
    Public Property AllowUserToSortColumns As Boolean
        Get
            Return AllowUserToOrderColumns
        End Get
        Set(value As Boolean)
            AllowUserToOrderColumns = value
        End Set
    End Property
End Class
