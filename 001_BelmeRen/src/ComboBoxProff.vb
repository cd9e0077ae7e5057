' Provides DataGridView columns, cells and editing controls for three kinds of cell: a profession
' combo box, a date picker and a numeric box. The combo and numeric columns pass their settings
' through to their cell template, and the combo and numeric cells copy those settings in Clone.
' When editing starts, each cell writes its settings onto the grid's editing control in
' InitializeEditingControl. While a row is being edited, the combo and numeric setters first check
' that the grid's editing control belongs to that cell's row, and only then write to the live
' control. The editing controls implement IDataGridViewEditingControl, set their changed flag and
' call NotifyCurrentCellDirty so the grid commits the edit.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Security.Permissions


''' <summary>
''' Column whose cells are DataGridViewComboProfCell. Its properties only read and write the cell
''' template, so a change reaches cells the grid later creates from the template; the cells already
''' in existing rows are not touched.
''' </summary>
Public Class DataGridViewComboProfColumn


    Inherits DataGridViewColumn

    Public Sub New()
        ' A fresh cell is passed as the template, so CellTemplate is set from construction and the
        ' typed template accessor has something to cast.
        MyBase.New(New DataGridViewComboProfCell())
    End Sub


    Public Property User() As cEmployee
        Get
            ' The template can be Nothing only after CellTemplate was set to Nothing, which the
            ' CellTemplate setter below allows.
            If Me.EvrorenDataGridViewComboProfCellTemplate Is Nothing Then
                Throw New InvalidOperationException("Operation cannot be completed because this DataGridViewColumn does not have a CellTemplate.")
            End If
            Return Me.EvrorenDataGridViewComboProfCellTemplate.User
        End Get
        Set(ByVal value As cEmployee)

            Me.EvrorenDataGridViewComboProfCellTemplate.User = value

        End Set
    End Property


    ''' <summary>
    ''' Each assignment goes through the clone's own properties, which write into the clone's
    ''' template. The copied template therefore carries the same data source, connection, language
    ''' and member names.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim c As DataGridViewComboProfColumn = CType(MyBase.Clone, DataGridViewComboProfColumn)
        c.DataSource = Me.DataSource
        c.EnableAjout = Me.EnableAjout
        c.Langue = Me.Langue
        c.Connection = Me.Connection
        ' ValueMembre is the cell's own stored string, which InitializeEditingControl hands to the
        ' editor's ValueMember. ValueMember on the next line is the inherited combo-box cell
        ' property, so both must be copied.
        c.ValueMembre = Me.ValueMembre
        c.ValueMember = Me.ValueMember
        c.DisplayMember = Me.DisplayMember
        c.DataPropertyName = Me.DataPropertyName
        Return c
    End Function

    ''' <summary>
    ''' Typed view of CellTemplate. It returns Nothing when there is no template and throws
    ''' InvalidCastException when the template is some other cell type.
    ''' </summary>
    Private ReadOnly Property EvrorenDataGridViewComboProfCellTemplate() As DataGridViewComboProfCell
        Get
            Return CType(Me.CellTemplate, DataGridViewComboProfCell)
        End Get
    End Property


    Public Property EnableAjout() As Boolean
        Get
            If Me.EvrorenDataGridViewComboProfCellTemplate Is Nothing Then
                Throw New InvalidOperationException("Operation cannot be completed because this DataGridViewColumn does not have a CellTemplate.")
            End If
            Return Me.EvrorenDataGridViewComboProfCellTemplate.EnableAjout
        End Get
        Set(ByVal value As Boolean)

            Me.EvrorenDataGridViewComboProfCellTemplate.EnableAjout = value

        End Set
    End Property

    Public Property Connection() As cConnectDatabase
        Get
            If Me.EvrorenDataGridViewComboProfCellTemplate Is Nothing Then
                Throw New InvalidOperationException("Operation cannot be completed because this DataGridViewColumn does not have a CellTemplate.")
            End If
            Return Me.EvrorenDataGridViewComboProfCellTemplate.Connection
        End Get
        Set(ByVal value As cConnectDatabase)
            Me.EvrorenDataGridViewComboProfCellTemplate.Connection = value

        End Set
    End Property

    ''' <summary>
    ''' These accessors cast CellTemplate directly without the Nothing check used above, so with no
    ''' template they end in a NullReferenceException instead.
    ''' </summary>
    Public Property ValueMembre() As String
        Get
            Return CType(Me.CellTemplate, DataGridViewComboProfCell).ValueMembre
        End Get
        Set(ByVal value As String)
            CType(Me.CellTemplate, DataGridViewComboProfCell).ValueMembre = value
        End Set
    End Property
    

    Public Property Langue() As String
        Get
            Return CType(Me.CellTemplate, DataGridViewComboProfCell).Langue
        End Get
        Set(ByVal value As String)
            CType(Me.CellTemplate, DataGridViewComboProfCell).Langue = value
        End Set
    End Property

    Public Property DataSource() As Object
        Get
            Return CType(Me.CellTemplate, DataGridViewComboProfCell).DataSource
        End Get
        Set(ByVal value As Object)
            CType(Me.CellTemplate, DataGridViewComboProfCell).DataSource = value
        End Set
    End Property

    Public Property DisplayMember() As String
        Get
            Return CType(Me.CellTemplate, DataGridViewComboProfCell).DisplayMember
        End Get
        Set(ByVal value As String)
            CType(Me.CellTemplate, DataGridViewComboProfCell).DisplayMember = value
        End Set
    End Property


    Public Property ValueMember() As String
        Get
            Return CType(Me.CellTemplate, DataGridViewComboProfCell).ValueMember
        End Get
        Set(ByVal value As String)
            CType(Me.CellTemplate, DataGridViewComboProfCell).ValueMember = value
        End Set
    End Property


    ''' <summary>
    ''' Nothing passes the check and is stored, which is the case the guarded getters above report.
    ''' </summary>
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If (Not (value) Is Nothing) AndAlso Not value.GetType.IsAssignableFrom(GetType(DataGridViewComboProfCell)) Then
                Throw New InvalidCastException("Must be a ComboBoxProff")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

End Class

''' <summary>
''' Combo-box cell that keeps its editor settings in private fields and copies them onto the grid's
''' editing control each time editing starts. Its setters also update the live control when this
''' cell's row is the one being edited.
''' </summary>
Public Class DataGridViewComboProfCell
    Inherits DataGridViewComboBoxCell

    Private LoadedValues As Boolean = False
    ''' <summary>
    ''' Starts False. The EnableAjout setter compares against this value so that assigning the same
    ''' value does nothing.
    ''' </summary>
    Private m_EnableAjout As Boolean = False
    Private m_con As cConnectDatabase
    Private m_Langue As String
    ''' <summary>
    ''' Initialised to an empty string, so ValueMembre returns "" rather than Nothing before
    ''' anything is assigned.
    ''' </summary>
    Private m_ValueMember As String = ""
    Private m_user As cEmployee
   

    Public Property ValueMembre() As String
        Get
            Return m_ValueMember
        End Get
        Set(ByVal value As String)
            m_ValueMember = value

            ' The value is forwarded only when this row is being edited and a connection is
            ' already set. Otherwise it is only stored, and InitializeEditingControl applies it on
            ' the next edit.
            If Me.OwnsEditingComboPrf(MyBase.RowIndex) AndAlso (Not (m_con) Is Nothing) Then

                CType(Me.DataGridView.EditingControl, ComboBoxProffEdit).ValueMembers = value


            End If
        End Set
    End Property


    Public Property Connection() As cConnectDatabase
        Get
            Return m_con
        End Get
        Set(ByVal value As cConnectDatabase)
            Me.m_con = value
            ' Only a non-null connection is pushed to the live editor. Assigning Nothing clears
            ' the stored field but leaves the editor's current connection in place.
            If Me.OwnsEditingComboPrf(MyBase.RowIndex) AndAlso Not (value Is Nothing) Then

                CType(Me.DataGridView.EditingControl, ComboBoxProffEdit).SetConnection = value

            End If
        End Set
    End Property


    Public Property Langue() As String
        Get
            Return m_Langue
        End Get
        Set(ByVal value As String)
            m_Langue = value
            ' When this row is not being edited, the stored language waits for
            ' InitializeEditingControl to apply it.
            If Me.OwnsEditingComboPrf(MyBase.RowIndex) Then
                If Not (value.Trim.IsNullOrEmpty) Then CType(Me.DataGridView.EditingControl, ComboBoxProffEdit).Langue = value
            End If
        End Set
    End Property


    Public Property User() As cEmployee
        Get
            Return m_user
        End Get
        Set(ByVal value As cEmployee)
            m_user = value
            If Me.OwnsEditingComboPrf(MyBase.RowIndex) Then

                ' Only a non-null user is forwarded to the live editor. Nothing is stored in the
                ' field but does not clear the editor.
                If Not (value Is Nothing) Then CType(Me.DataGridView.EditingControl, ComboBoxProffEdit).m_user = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' The base Clone returns the copy. TryCast turns a copy of another type into Nothing, which is
    ''' returned unchanged. A clone is not attached to a grid, so the setters below only fill fields
    ''' and never reach an editing control.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim c As DataGridViewComboProfCell = TryCast(MyBase.Clone, DataGridViewComboProfCell)


        If (Not (c) Is Nothing) Then
            c.EnableAjout = Me.EnableAjout
            c.Langue = Me.Langue
            c.ValueMembre = Me.ValueMembre
            c.Connection = Me.Connection
            ' Writes the field directly. The User setter would have the same effect here, because
            ' the clone has no grid.
            c.m_user = Me.User
        End If

        Return c
    End Function

    ''' <summary>
    ''' The setter acts only on a real change. It then pushes the value to the live editor if this
    ''' row is being edited, and asks the grid to refresh the cell or column.
    ''' </summary>
    Public Property EnableAjout() As Boolean
        Get
            Return Me.m_EnableAjout
        End Get
        Set(ByVal value As Boolean)
            If (Not (Me.m_EnableAjout = value)) Then
                Me.m_EnableAjout = value
                If Me.OwnsEditingComboPrf(MyBase.RowIndex) Then

                    CType(Me.DataGridView.EditingControl, ComboBoxProffEdit).EnableAjout = value


                End If
                Me.OnCommonChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the cell belongs to a real row (RowIndex -1 marks the template or a
    ''' shared row), the grid exists, the grid's editing control is a ComboBoxProffEdit, and that
    ''' control's row index matches. For example, with row 3 in edit, the cell of row 3 gets True,
    ''' while the template cell gets False.
    ''' </summary>
    Private Function OwnsEditingComboPrf(ByVal rowIndex As Integer) As Boolean
        If ((rowIndex = -1) OrElse (Me.DataGridView Is Nothing)) Then
            Return False
        End If

        Dim evrorenComboPrfComboEdit As ComboBoxProffEdit = TryCast(Me.DataGridView.EditingControl, ComboBoxProffEdit)
        If ((evrorenComboPrfComboEdit Is Nothing) OrElse (rowIndex <> evrorenComboPrfComboEdit.EditingControlRowIndex)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Does nothing while the grid is missing, disposed or disposing. A cell without its own row
    ''' index (the template or a shared row) invalidates the whole column; a cell in a real row asks
    ''' the grid to re-read only itself.
    ''' </summary>
    Private Sub OnCommonChange()
        If ((Not (Me.DataGridView) Is Nothing) AndAlso (Not (Me.DataGridView.IsDisposed) AndAlso Not (Me.DataGridView.Disposing))) Then
            If (MyBase.RowIndex = -1) Then
                Me.DataGridView.InvalidateColumn(MyBase.ColumnIndex)
            Else
                Me.DataGridView.UpdateCellValue(MyBase.ColumnIndex, MyBase.RowIndex)
            End If
        End If
    End Sub

    Public Sub New()
      
    End Sub

    ''' <summary>
    ''' Returns Nothing if the editing control is of another type. It reads DataGridView without
    ''' checking it, so callers first pass OwnsEditingComboPrf.
    ''' </summary>
    Private ReadOnly Property EditingCombobox() As ComboBoxProffEdit
        Get
            Return TryCast(Me.DataGridView.EditingControl, ComboBoxProffEdit)
        End Get
    End Property


    ''' <summary>
    ''' Tells the grid to host a ComboBoxProffEdit while this cell is edited.
    ''' </summary>
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(ComboBoxProffEdit)
        End Get
    End Property

    ''' <summary>
    ''' The grid reuses one editing control across cells of the same edit type. For that reason,
    ''' every stored setting is written onto it here, after the base setup, so nothing carries over
    ''' from the cell edited before.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The cast targets the base EvrorenComboboxProfession. This works because EditType makes
        ' the grid create a ComboBoxProffEdit.
        Dim ComboPRFEditor As EvrorenComboboxProfession = CType(Me.DataGridView.EditingControl, EvrorenComboboxProfession)

        ComboPRFEditor.EnableAjout = m_EnableAjout
        ComboPRFEditor.SetConnection = Me.Connection
        ' The cell's ValueMembre string becomes the editor's ValueMember.
        ComboPRFEditor.ValueMember = Me.ValueMembre
        ComboPRFEditor.Langue = Me.Langue
        ' Every editor opened from this cell gets the same fixed TypeProf value.
        ComboPRFEditor.TypeProf = "EMPCD"
        ComboPRFEditor.m_user = User
        ' DropDown lets the user type text as well as pick from the list.
        ComboPRFEditor.DropDownStyle = ComboBoxStyle.DropDown

        ' Subscribes this cell to the editor's ProfessionAdded event. DetachEditingControl removes
        ' the handler, so the reused editor does not pile up handlers or call back into cells that
        ' are no longer being edited.
        AddHandler ComboPRFEditor.ProfessionAdded, AddressOf HaveToReload
        
    End Sub

    ''' <summary>
    ''' The handler is removed before the base detach, while EditingControl still refers to the
    ''' editor. TryCast means any other control type is simply skipped.
    ''' </summary>
    Public Overrides Sub DetachEditingControl()
        If Not (Me.DataGridView Is Nothing) Then
            Dim ComboPRFEditor As EvrorenComboboxProfession = TryCast(Me.DataGridView.EditingControl, EvrorenComboboxProfession)
            If Not (ComboPRFEditor Is Nothing) Then RemoveHandler ComboPRFEditor.ProfessionAdded, AddressOf HaveToReload
        End If
        MyBase.DetachEditingControl()
    End Sub

    ''' <summary>
    ''' Asks the live editor to reload only while this cell's row is being edited; otherwise nothing
    ''' happens.
    ''' </summary>
    Public Sub ReloadProff()
        If Me.OwnsEditingComboPrf(MyBase.RowIndex) Then
            Me.EditingCombobox.reloadProf()
        End If
    End Sub

    ''' <summary>
    ''' Runs when the editor raises ProfessionAdded, and refreshes the display of the cell or of the
    ''' column through OnCommonChange.
    ''' </summary>
    Public Sub HaveToReload(ByRef obj As Object)
        Me.OnCommonChange()

        If Not (Me.DataGridView Is Nothing) Then

            Dim ComboPRFEditor As EvrorenComboboxProfession = CType(Me.DataGridView.EditingControl, EvrorenComboboxProfession)

        End If
    End Sub
End Class

''' <summary>
''' Editing control for the profession cell. It holds the grid reference and row index that the grid
''' assigns, plus a flag that records whether the user changed the selection.
''' </summary>
Friend Class ComboBoxProffEdit
    Inherits EvrorenComboboxProfession
    Implements IDataGridViewEditingControl
    Private DataGridViewControl As DataGridView
    Private rowIndexNum As Integer
    Private valueIsChanged As Boolean = False


    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Copies the cell style's font and colours so the editor looks like the cell it covers.
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.ForeColor = dataGridViewCellStyle.ForeColor
        Me.BackColor = dataGridViewCellStyle.BackColor

    End Sub

    ''' <summary>
    ''' Set by the grid when it hosts the control. OnSelectedIndexChanged reports changes only once
    ''' this is set.
    ''' </summary>
    Property EditingControlDataGridView() As DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return DataGridViewControl
        End Get
        Set(ByVal value As DataGridView)
            DataGridViewControl = value
        End Set
    End Property

    ''' <summary>
    ''' Reading goes through GetEditingControlFormattedValue, using the Formatting context.
    ''' </summary>
    Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting)
        End Get
        Set(ByVal value As Object)
            ' Selects the item whose value matches the text. Any exception, including a Nothing
            ' value whose ToString fails, falls back to the first item, which requires the list to
            ' hold at least one entry.
            Try
                Me.SelectedValue = value.ToString()
            Catch
                Me.SelectedIndex = 0
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The grid sets this to the edited row, and the cell's ownership check compares its own
    ''' RowIndex against it.
    ''' </summary>
    Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property


    ''' <summary>
    ''' Set to True on every selection change. The grid reads the flag and resets it.
    ''' </summary>
    Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property


    ''' <summary>
    ''' Navigation keys are kept by the combo so they move within its list or text; the KeyCode mask
    ''' ignores modifiers, so Shift+Down still counts as Down. Any other key stays with the combo
    ''' only when the grid does not want it; for example, Tab with dataGridViewWantsInputKey True
    ''' returns False.
    ''' </summary>
    Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        Select Case keyData And Keys.KeyCode
            Case Keys.Down, Keys.End, Keys.Home, Keys.Left, _
                 Keys.PageDown, Keys.PageUp, Keys.Right, Keys.Up
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function


    ''' <summary>
    ''' The panel that hosts the editor uses the control's own cursor.
    ''' </summary>
    ReadOnly Property EditingPanelCursor() As Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Me.Cursor
        End Get
    End Property

    ''' <summary>
    ''' Returns the selected value as a String, or the boxed Integer -1 when nothing is selected, so
    ''' callers can receive either type.
    ''' </summary>
    Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        If Not (Me.SelectedValue Is Nothing) Then Return Me.SelectedValue.ToString()
        Return -1
    End Function


    Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' No preparation needs to be done.
    End Sub

    ''' <summary>
    ''' The base runs first so its handlers see the new selection. The flag and
    ''' NotifyCurrentCellDirty then tell the grid to commit the value when the edit ends. Changes
    ''' made before the grid has assigned itself are not reported.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If Not (DataGridViewControl Is Nothing) Then
            valueIsChanged = True
            DataGridViewControl.NotifyCurrentCellDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' True makes the grid reposition the editor after each value change.
    ''' </summary>
    ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return True
        End Get
    End Property

End Class


'DataGridViewDatePickerColumn: A DataGridViewColumn That Uses a Calendar to Edit Dates in a DataGridView Control
Public Class DataGridViewDatePickerColumn
    Inherits DataGridViewColumn

    ''' <summary>
    ''' Column whose template is a CalendarCell. Automatic sort mode lets a header click sort the
    ''' column.
    ''' </summary>
    Public Sub New()
        MyBase.New(New CalendarCell)
        Me.SortMode = DataGridViewColumnSortMode.Automatic
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If (Not (value) Is Nothing) AndAlso Not value.GetType.IsAssignableFrom(GetType(CalendarCell)) Then
                Throw New InvalidCastException("Must be a CalendarCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class

'CalendarCell: A DataGridViewCell That Hosts a Calendar Control
Public Class CalendarCell
    Inherits DataGridViewTextBoxCell


    ''' <summary>
    ''' These three settings only drive the text that Paint draws. They do not change the stored
    ''' DateTime or the editor's value.
    ''' </summary>
    Private _DisplayFormat As EvrorenDateFormat = EvrorenDateFormat.JJ_MMM_AAAA
    Private _Separator As String = "-"
    Private _CurrentLangCode As String = "FR"
    Public Property DisplayFormat() As EvrorenDateFormat
        Get
            Return _DisplayFormat
        End Get
        Set(ByVal value As EvrorenDateFormat)
            _DisplayFormat = value
        End Set
    End Property

    Public Property Separator() As String
        Get
            Return _Separator
        End Get
        Set(ByVal value As String)
            _Separator = value
        End Set
    End Property

    Public Property CurrentLangCode() As String
        Get
            Return _CurrentLangCode
        End Get
        Set(ByVal value As String)
            _CurrentLangCode = value
        End Set
    End Property


    ''' <summary>
    ''' Paint draws its own text through FormatDateToString, so this format matters where the grid
    ''' formats the value itself, such as the formatted value handed to InitializeEditingControl.
    ''' </summary>
    Public Sub New()

        ' Use the short date format.
        Me.Style.Format = "yyyy-MM-dd"
    End Sub
    ''' <summary>
    ''' For a real row, Nothing and DBNull both start the editor at DefaultNewRowValue, and any
    ''' other value is cast to DateTime. When RowIndex is -1, the editor takes the formatted value,
    ''' converted by CType from its text.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal DataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, DataGridViewCellStyle)
        Dim ctl As CalendarEditingControl = CType(DataGridView.EditingControl, CalendarEditingControl)
        ' Set the value of the editing control to the current cell value.
        If Me.RowIndex > -1 Then
            If Me.Value Is Nothing Then
                ctl.Value = CType(Me.DefaultNewRowValue, DateTime)
            ElseIf (IsDBNull(Me.Value)) Then
                ctl.Value = CType(Me.DefaultNewRowValue, DateTime)
            Else
                ctl.Value = CType(Me.Value, DateTime)
            End If
        Else
            ctl.Value = CType(initialFormattedValue, DateTime)
        End If

    End Sub
    ''' <summary>
    ''' Tells the grid to host a CalendarEditingControl while this cell is edited.
    ''' </summary>
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(CalendarEditingControl)
        End Get
    End Property
    ''' <summary>
    ''' The grid converts committed values to DateTime.
    ''' </summary>
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            ' Return the type of the value that CalendarCell contains.

            Return GetType(DateTime)
        End Get
    End Property
    ''' <summary>
    ''' Evaluated on every read, so each new row or empty cell gets the time at which the getter
    ''' runs.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            ' Use the current date and time as the default value.

            Return Date.Now
        End Get
    End Property


    ''' <summary>
    ''' The base still paints the background, borders and selection. Only the formatted value is
    ''' swapped for the text FormatDateToString builds from DisplayFormat, Separator and
    ''' CurrentLangCode, so the screen follows those settings instead of Style.Format.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal elementState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        ' Paint the base content.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, mEvroren.FormatDateToString(DisplayFormat, value, Me.Separator, CurrentLangCode), errorText, cellStyle, advancedBorderStyle, paintParts)

    End Sub

End Class
''' <summary>
''' Editing control for CalendarCell, built on ucDropDownCalandar. It keeps the grid reference, the
''' row index and a changed flag for the grid.
''' </summary>
Friend Class CalendarEditingControl
    Inherits ucDropDownCalandar

    Implements IDataGridViewEditingControl

    Private DataGridViewControl As DataGridView
    Private valueIsChanged As Boolean = False
    Private rowIndexNum As Integer
    Public Sub New()

        MyBase.New()

    End Sub

    ' Implements the IDataGridViewEditingControl.EditingControlFormattedValue 
    ' property.
    Public Property EditingControlFormattedValue() As Object _
        Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' Uses the current culture's short date pattern.
            Return Me.Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
            ' Any failure, whether a Nothing value, a value that cannot convert to String or text
            ' DateTime.Parse rejects, leaves the editor at the current time instead of raising.
            Try
                Me.Value = DateTime.Parse(CType(value, String))
            Catch
                Me.Value = DateTime.Now
            End Try
        End Set
    End Property

    ' Implements the 
    ' IDataGridViewEditingControl.GetEditingControlFormattedValue method.
    Public Function GetEditingControlFormattedValue(ByVal context _
        As DataGridViewDataErrorContexts) As Object _
        Implements IDataGridViewEditingControl.GetEditingControlFormattedValue

        ' Gives the same text as EditingControlFormattedValue; the context argument is not used.
        Return Me.Value.ToShortDateString()
    End Function

    ' Implements the 
    ' IDataGridViewEditingControl.ApplyCellStyleToEditingControl method.
    Public Sub ApplyCellStyleToEditingControl(ByVal DataGridViewCellStyle _
        As DataGridViewCellStyle) _
        Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = DataGridViewCellStyle.Font
        Me.ForeColor = DataGridViewCellStyle.ForeColor
        Me.BackColor = DataGridViewCellStyle.BackColor
    End Sub

    ' Implements the IDataGridViewEditingControl.EditingControlRowIndex 
    ' property.
    Public Property EditingControlRowIndex() As Integer _
        Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return Me.rowIndexNum
        End Get
        Set(ByVal value As Integer)
            Me.rowIndexNum = value
        End Set
    End Property

    ' Implements the 
    ' IDataGridViewEditingControl.EditingControlWantsInputKey method.
    Public Function EditingControlWantsInputKey(ByVal key As Keys, _
        ByVal DataGridViewWantsInputKey As Boolean) As Boolean _
        Implements IDataGridViewEditingControl.EditingControlWantsInputKey

        ' Let the DateTimePicker handle the keys listed.
        Select Case key And Keys.KeyCode
            ' The picker keeps the navigation keys so they move inside it. Modifiers are masked
            ' off by KeyCode before the comparison.
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, _
                Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp

                Return True
            Case Else
                ' Any other key goes to the grid only if the grid asks for it.
                Return Not DataGridViewWantsInputKey
        End Select
    End Function

    ' Implements the IDataGridViewEditingControl.PrepareEditingControlForEdit 
    ' method.
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) _
        Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' No preparation needs to be done.
    End Sub

    ' Implements the IDataGridViewEditingControl.RepositionEditingControlOnValueChange 
    ' property.
    Public ReadOnly Property RepositionEditingControlOnValueChange() _
        As Boolean Implements _
        IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The editor keeps its position when the value changes.
            Return False
        End Get
    End Property

    ' Implements the IDataGridViewEditingControl.EditingControlDataGridView 
    ' property.
    Public Property EditingControlDataGridView() As DataGridView _
        Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return Me.DataGridViewControl
        End Get
        Set(ByVal value As DataGridView)
            Me.DataGridViewControl = value
        End Set
    End Property
    ' Implements the IDataGridViewEditingControl.EditingControlValueChanged 
    ' property.
    Public Property EditingControlValueChanged() As Boolean _
        Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            Me.valueIsChanged = value
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl.EditingPanelCursor property.
    Public ReadOnly Property EditingPanelCursor() As Cursor _
        Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' The changed flag and the dirty notice are set before the base raises ValueChanged, so the
    ''' grid already treats the cell as edited when outside handlers run.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)

        ' Notify the DataGridView that the contents of the cell have changed.
        valueIsChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub
End Class

''' <summary>
''' Numeric text-box cell. It stores a decimal precision and negative-value settings, copies them
''' onto the grid's numeric editing control when editing starts, and outlines negative values in red
''' when painting.
''' </summary>
Public Class EvrorenDataGridViewNumbox
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Backs AllowNegatifCell and starts True. PermetNegatif uses the separate field below, which
    ''' starts False, and that second flag is the one InitializeEditingControl gives the editor as
    ''' AllowNegative.
    ''' </summary>
    Private m_AllowNegatif As Boolean = True
    Private m_PermetNegatif As Boolean
    ''' <summary>
    ''' The clone is not in a grid, so the PermetNegatif and DecimalPrecision setters only change
    ''' fields. Their change checks skip values equal to the clone's defaults, which already match.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim c As EvrorenDataGridViewNumbox = TryCast(MyBase.Clone, EvrorenDataGridViewNumbox)


        If (Not (c) Is Nothing) Then
            c.PermetNegatif = Me.PermetNegatif
            c.DecimalPrecision = Me.DecimalPrecision
        End If

        Return c
    End Function

    'private property donc utiliser la méthode qui suit
    Private Function OwnsEditingNumbox(ByVal rowIndex As Integer) As Boolean
        If ((rowIndex = -1) OrElse (Me.DataGridView Is Nothing)) Then
            Return False
        End If
        ' Same test as the combo cell: a real row, a grid, an editing control of type
        ' NumboxControlEdit, and a matching EditingControlRowIndex.
        Dim evrorenNumbox As NumboxControlEdit = TryCast(Me.DataGridView.EditingControl, NumboxControlEdit)
        If ((evrorenNumbox Is Nothing) OrElse (rowIndex <> evrorenNumbox.EditingControlRowIndex)) Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Precision is copied first. For a real row, the display format comes from InheritedStyle,
    ''' which merges the cell, column and grid styles.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal DataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, DataGridViewCellStyle)
        Dim EvrorenNumbox As EvrorenNumbox = CType(DataGridView.EditingControl, EvrorenNumbox)
        EvrorenNumbox.DecimalPrecision = Me.DecimalPrecision

        ' Set the value of the editing control to the current cell value.
        If Me.RowIndex > -1 Then
            EvrorenNumbox.DisplayFormat = Me.InheritedStyle.Format
            ' DBNull and Nothing both start the editor at 0D. A non-empty value goes through
            ' CType, so a cell holding "7" gives 7D. An empty string leaves the editor's Value
            ' untouched.
            If (IsDBNull(Me.Value)) Then
                EvrorenNumbox.Value = CType(Me.DefaultNewRowValue, Decimal)
            ElseIf IsNothing(Me.Value) Then
                EvrorenNumbox.Value = CType(Me.DefaultNewRowValue, Decimal)
            ElseIf Me.Value.ToString() <> "" Then
                EvrorenNumbox.Value = CType(Me.Value, Decimal)
            End If
        End If
        ' The editor's AllowNegative follows PermetNegatif, not AllowNegatifCell.
        EvrorenNumbox.AllowNegative = Me.PermetNegatif

    End Sub
    Protected Overrides Sub Paint(
    ByVal graphics As Graphics,
    ByVal clipBounds As Rectangle,
    ByVal cellBounds As Rectangle,
    ByVal rowIndex As Integer,
    ByVal cellState As DataGridViewElementStates,
    ByVal value As Object,
    ByVal formattedValue As Object,
    ByVal errorText As String,
    ByVal cellStyle As DataGridViewCellStyle,
    ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle,
    ByVal paintParts As DataGridViewPaintParts
)
        ' Paint the base content.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex,
                     cellState, value, formattedValue, errorText,
                     cellStyle, advancedBorderStyle, paintParts)

        ' Any value that EvrorenCDec turns into a number below zero gets a red outline. Zero and
        ' positive values are painted normally.
        Dim cellValue As Decimal = mEvroren.EvrorenCDec(value)
        If cellValue < 0 Then

            ' Drawn after the base paint so the outline sits on top of the cell content.
            Dim pen As Pen = New Pen(Color.Red, 1.0F)

            ' The rectangle starts at the cell's top-left corner and is 2 pixels narrower and
            ' shorter. For a 100x20 cell at (0,0), the outline spans 98x18 and stays inside the
            ' grid's right and bottom borders.
            graphics.DrawRectangle(pen,
                        New Rectangle(New Point(cellBounds.X,
                                           cellBounds.Y),
                                      New Size(cellBounds.Width - 2, cellBounds.Height - 2)))
            ' The pen is released on each paint that draws an outline.
            pen.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same refresh rule as the combo cell: the whole column for RowIndex -1, the single cell
    ''' otherwise, and nothing while the grid is missing or being disposed.
    ''' </summary>
    Private Sub OnCommonChange()
        If ((Not (Me.DataGridView) Is Nothing) AndAlso (Not (Me.DataGridView.IsDisposed) AndAlso Not (Me.DataGridView.Disposing))) Then
            If (MyBase.RowIndex = -1) Then
                Me.DataGridView.InvalidateColumn(MyBase.ColumnIndex)
            Else
                Me.DataGridView.UpdateCellValue(MyBase.ColumnIndex, MyBase.RowIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two decimals unless the column or the cell sets another precision.
    ''' </summary>
    Private m_DecimalPrecision As Integer = 2
    ''' <summary>
    ''' The row index is passed in because the column's loop works on shared rows, whose cells
    ''' report RowIndex -1. With the loop's index, the cell in the row being edited can still find
    ''' the live editor. There is no change check and no refresh here; the column repaints
    ''' afterwards.
    ''' </summary>
    Friend Sub setDecimalPrecision(ByVal rowIndex As Integer, ByVal value As Integer)
        m_DecimalPrecision = value
        If Me.OwnsEditingNumbox(rowIndex) Then
            Me.EditingNumbox.DecimalPrecision = value
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as setDecimalPrecision, but it writes the editor's PermetNegatifControl
    ''' property.
    ''' </summary>
    Friend Sub SetPermetNegatif(ByVal rowIndex As Integer, ByVal value As Boolean)
        m_PermetNegatif = value
        If Me.OwnsEditingNumbox(rowIndex) Then
            Me.EditingNumbox.PermetNegatifControl = value
        End If
    End Sub

    ''' <summary>
    ''' The live editor's AllowNegative is updated only while this row is being edited. The field is
    ''' stored either way and is read back by the getter.
    ''' </summary>
    Public Property AllowNegatifCell() As Boolean
        Get
            Return Me.m_AllowNegatif
        End Get

        Set(value As Boolean)
            If Me.OwnsEditingNumbox(MyBase.RowIndex) Then
                Dim test As NumboxControlEdit = Me.EditingNumbox
                test.AllowNegative = value
            End If
            Me.m_AllowNegatif = value
        End Set
    End Property


    ''' <summary>
    ''' Used for DBNull and Nothing in InitializeEditingControl, and by the grid for new rows.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get

            Return 0D
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the editing control is another type. It reads DataGridView unchecked,
    ''' so callers first pass OwnsEditingNumbox.
    ''' </summary>
    Private ReadOnly Property EditingNumbox() As NumboxControlEdit
        Get
            Return TryCast(Me.DataGridView.EditingControl, NumboxControlEdit)
        End Get
    End Property


    ''' <summary>
    ''' Tells the grid to host a NumboxControlEdit while this cell is edited.
    ''' </summary>
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(NumboxControlEdit)
        End Get
    End Property

    Public Property PermetNegatif() As Boolean
        Get
            Return Me.m_PermetNegatif
        End Get
        Set(value As Boolean)
            ' Acts only on a real change, passing the cell's own RowIndex. It then refreshes the
            ' cell or column.
            If m_PermetNegatif <> value Then
                Me.SetPermetNegatif(MyBase.RowIndex, value)
                Me.OnCommonChange()
            End If
        End Set
    End Property

    Public Property DecimalPrecision() As Integer
        Get
            Return Me.m_DecimalPrecision
        End Get
        Set(value As Integer)
            ' Same change-only path as PermetNegatif, through setDecimalPrecision and then
            ' OnCommonChange.
            If Me.m_DecimalPrecision <> value Then
                Me.setDecimalPrecision(MyBase.RowIndex, value)
                Me.OnCommonChange()
            End If
        End Set

    End Property

    Private _SymbolBefore As String = ""

    Public Property SymbolBefore() As String
        Get
            Return Me._SymbolBefore
        End Get
        Set(value As String)
            Me._SymbolBefore = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Values are handled as strings. Paint converts them with EvrorenCDec, and
    ''' InitializeEditingControl converts them with CType to Decimal.
    ''' </summary>
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return GetType(String)
        End Get
    End Property

End Class
'
' Represents the column that will contain the EvrorenNumbox.
'

Public Class EvrorenDataGridViewNumBoxColumn
    Inherits DataGridViewColumn
    Public Sub New()
        ' The template is set from construction, so the typed template accessor has something to
        ' cast.
        MyBase.New(New EvrorenDataGridViewNumbox())
    End Sub

    ''' <summary>
    ''' The setters write into the clone's template. The clone is not yet in a grid, so their row
    ''' loops are skipped.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim c As EvrorenDataGridViewNumBoxColumn = CType(MyBase.Clone, EvrorenDataGridViewNumBoxColumn)
        c.PermetNegatif = Me.PermetNegatif
        c.DecimalPrecision = Me.DecimalPrecision
        Return c
    End Function

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Nothing passes the check, which is the case the guarded accessors below report with
            ' InvalidOperationException.
            If (Not (value) Is Nothing) AndAlso Not value.GetType.IsAssignableFrom(GetType(EvrorenDataGridViewNumbox)) Then
                Throw New InvalidCastException("Must be a NumboxCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

    Private ReadOnly Property EvrorenDataGridViewNumboxCellTemplate() As EvrorenDataGridViewNumbox
        Get
            Return CType(Me.CellTemplate, EvrorenDataGridViewNumbox)
        End Get
    End Property


    ''' <summary>
    ''' The attributes place the property in the designer's Data category. RefreshProperties.All
    ''' makes the property grid re-read every property after a change.
    ''' </summary>
    <Category("Data"), _
         Description("Indicates the maximum value for the numeric up-down cells."), RefreshProperties(RefreshProperties.All)> _
   Public Property DecimalPrecision() As Integer
        Get
            If Me.EvrorenDataGridViewNumboxCellTemplate Is Nothing Then
                Throw New InvalidOperationException("Operation cannot be completed because this DataGridViewColumn does not have a CellTemplate.")
            End If
            Return Me.EvrorenDataGridViewNumboxCellTemplate.DecimalPrecision
        End Get
        Set(ByVal value As Integer)
            If Me.EvrorenDataGridViewNumboxCellTemplate Is Nothing Then
                Throw New InvalidOperationException("Operation cannot be completed because this DataGridViewColumn does not have a CellTemplate.")
            End If
            ' The template is updated first so rows added later get the new precision; the loop
            ' then updates the cells already in the grid.
            Me.EvrorenDataGridViewNumboxCellTemplate.DecimalPrecision = value
            If Not (Me.DataGridView) Is Nothing Then
                Dim dataGridViewRows As DataGridViewRowCollection = Me.DataGridView.Rows
                Dim rowCount As Integer = dataGridViewRows.Count
                For rowIndex As Integer = 0 To rowCount - 1
                    ' SharedRow reads each row without unsharing it. Cells in shared rows report
                    ' RowIndex -1, so the loop index is passed explicitly. For example, with row 1
                    ' in edit, setDecimalPrecision(1, value) matches the editor's row and updates
                    ' it live.
                    Dim dataGridViewRow As DataGridViewRow = dataGridViewRows.SharedRow(rowIndex)
                    ' TryCast skips any cell in this column that is not a numeric box cell.
                    Dim dataGridViewCell As EvrorenDataGridViewNumbox = TryCast(dataGridViewRow.Cells(Me.Index), EvrorenDataGridViewNumbox)
                    If (Not (dataGridViewCell) Is Nothing) Then
                        dataGridViewCell.setDecimalPrecision(rowIndex, value)
                    End If
                Next
                ' A single invalidation after the loop repaints every cell with the new precision.
                Me.DataGridView.InvalidateColumn(Me.Index)
            End If
        End Set
    End Property

    <Category("Data"), _
         Description("Indicates the maximum value for the numeric up-down cells."), RefreshProperties(RefreshProperties.All)> _
   Public Property PermetNegatif() As Boolean
        Get
            If Me.EvrorenDataGridViewNumboxCellTemplate Is Nothing Then
                Throw New InvalidOperationException("Operation cannot be completed because this DataGridViewColumn does not have a CellTemplate.")
            End If
            Return Me.EvrorenDataGridViewNumboxCellTemplate.PermetNegatif
        End Get
        Set(ByVal value As Boolean)
            If Me.EvrorenDataGridViewNumboxCellTemplate Is Nothing Then
                Throw New InvalidOperationException("Operation cannot be completed because this DataGridViewColumn does not have a CellTemplate.")
            End If
            ' Same flow as DecimalPrecision: the template first, then every existing cell through
            ' SetPermetNegatif with the loop's row index, then one repaint of the column.
            Me.EvrorenDataGridViewNumboxCellTemplate.PermetNegatif = value
            If Not (Me.DataGridView) Is Nothing Then
                Dim dataGridViewRows As DataGridViewRowCollection = Me.DataGridView.Rows
                Dim rowCount As Integer = dataGridViewRows.Count
                For rowIndex As Integer = 0 To rowCount - 1
                    Dim dataGridViewRow As DataGridViewRow = dataGridViewRows.SharedRow(rowIndex)
                    Dim dataGridViewCell As EvrorenDataGridViewNumbox = TryCast(dataGridViewRow.Cells(Me.Index), EvrorenDataGridViewNumbox)
                    If (Not (dataGridViewCell) Is Nothing) Then
                        dataGridViewCell.SetPermetNegatif(rowIndex, value)
                    End If
                Next
                Me.DataGridView.InvalidateColumn(Me.Index)
            End If
        End Set
    End Property

End Class
