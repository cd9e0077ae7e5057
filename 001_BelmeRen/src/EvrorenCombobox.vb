''' <summary>
''' A combo box that takes the highlight color while focused, can open its list on focus, can be
''' made read-only, can sort its bound list by its display column, and can mark an error with a
''' small red corner image. Read-only works on the selection index: Enter records the index, and a
''' change made while read-only is set back to it. Changes made through the overridden selection
''' setters raise m_InternalIndexChange first, so code can still move the selection. AutoOrderMe is
''' tried when AutoOrder turns on, the data source changes or the display member changes.
''' </summary>
Public Class EvrorenCombobox
    Implements ITabOnEnterPossible

    Private m_Read_only As Boolean
    Private m_InternalIndexChange As Boolean = False
    ''' <summary>
    ''' While this is -1, read-only mode reverts nothing. That is the case before the first Enter,
    ''' or when nothing was selected at Enter.
    ''' </summary>
    Private m_CurrentIndex As Integer = -1
    ''' <summary>
    ''' False while the mouse is over the control, so gaining focus by a click does not force the
    ''' list open. Dropping down, the mouse leaving and losing focus set it back to True.
    ''' </summary>
    Private AllowAutoDrop As Boolean = True
    ''' <summary>
    ''' LostFocus restores this field, captured on GotFocus, not the public MyDefaultColors
    ''' property.
    ''' </summary>
    Private m_MyDefaultColors As Color = Me.BackColor
    ''' <summary>
    ''' Captured only on the switch from editable to read-only, so setting Read_Only True twice
    ''' keeps the first style.
    ''' </summary>
    Private m_SavedDropDownStyle As ComboBoxStyle = ComboBoxStyle.DropDown


    Private m_AutoOrder As Boolean = False
    Private m_InError As Boolean = False
    ''' <summary>
    ''' Child image marking an error; hidden until SetInError(True).
    ''' </summary>
    Private RedCorner As PictureBox

    Private SelectedColor As Color = Color.LightBlue
    Private ColorText As String = String.Empty

    Private _TabOnEnter As Boolean = True
    Private _FKIDAsso As Integer

    Public Property TabOnEnter() As Boolean Implements ITabOnEnterPossible.TabOnEnter
        Get
            Return Me._TabOnEnter
        End Get
        Set(ByVal value As Boolean)
            Me._TabOnEnter = value
        End Set
    End Property

    Public Property FKIDAsso() As Integer
        Get
            Return Me._FKIDAsso
        End Get
        Set(ByVal value As Integer)
            Me._FKIDAsso = value
        End Set
    End Property
    Public Property MyDefaultColors() As System.Drawing.Color
    Public Property dataColumnName() As String

    ''' <summary>
    ''' Turning AutoOrder on sorts at once; turning it off leaves the current sort in place.
    ''' </summary>
    Property AutoOrder() As Boolean
        Set(ByVal value As Boolean)
            m_AutoOrder = value
            If value = True Then
                AutoOrderMe()
            End If
        End Set
        Get
            Return m_AutoOrder
        End Get
    End Property

    ReadOnly Property HisInError() As Boolean
        Get
            Return m_InError
        End Get
    End Property

    ReadOnly Property SelectColor() As Color
        Get

        End Get
    End Property

    Property TextColorColumn() As String
        Set(ByVal value As String)
            ColorText = value
        End Set
        Get
            Return ColorText
        End Get
    End Property

    Public Property ForeColorString() As String
        Get
            ' Five parts: A,R,G,B, then the font style as an integer. For example, opaque black in
            ' bold gives "255,0,0,0,1".
            Return Me.ForeColor.A.ToString() & "," & Me.ForeColor.R.ToString() & "," & Me.ForeColor.G.ToString() & "," & Me.ForeColor.B.ToString() & "," & CInt(Me.Font.Style)
        End Get
        Set(ByVal MyValue As String)
            If Not IsNothing(MyValue) Then
                Dim TextArray() As String = MyValue.Split(",")
                If TextArray.Length > 3 Then
                    Me.ForeColor = Color.FromArgb(CInt(TextArray(0)), CInt(TextArray(1)), CInt(TextArray(2)), CInt(TextArray(3)))
                End If
                ' The style part is optional. With exactly four parts only the color changes; with
                ' fewer than four nothing changes.
                If TextArray.Length > 4 Then
                    Me.Font = New Font(Me.Font.Name, Me.Font.Size, CType(CInt(TextArray(4)), FontStyle))
                End If
            End If
        End Set
    End Property

    Public Property BackColorString() As String
        Get
            Return Me.BackColor.A.ToString() & "," & Me.BackColor.R.ToString() & "," & Me.BackColor.G.ToString() & "," & Me.BackColor.B.ToString()
        End Get
        Set(ByVal MyValue As String)
            If Not IsNothing(MyValue) Then
                Dim TextArray() As String = MyValue.Split(",")
                If TextArray.Length > 3 Then
                    Me.BackColor = Color.FromArgb(CInt(TextArray(0)), CInt(TextArray(1)), CInt(TextArray(2)), CInt(TextArray(3)))
                    ' The public MyDefaultColors follows the new color only when Tag is not
                    ' Nothing.
                    If Not IsNothing(Me.Tag) Then
                        MyDefaultColors = Me.BackColor
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Drop me down when got focus
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DropMeDownOnFocus() As Boolean

    Public Overrides Property SelectedIndex() As Integer
        Set(ByVal value As Integer)
            ' Values at or above the item count are ignored without error. -1 passes through and
            ' clears the selection.
            If value < Me.Items.Count Then
                ' The flag makes the read-only revert in CB_SelectedIndexChanged skip this change.
                m_InternalIndexChange = True
                MyBase.SelectedIndex = value
                m_InternalIndexChange = False
            End If
        End Set
        Get
            Return MyBase.SelectedIndex
        End Get
    End Property
    ''' <summary>
    ''' SelectedValue and SelectedItem hide the base members rather than override them. A caller
    ''' holding the control as ComboBox or ListControl reaches the base setter and skips the flag.
    ''' </summary>
    Public Property SelectedValue()
        Set(ByVal value)
            m_InternalIndexChange = True
            Try
                ' Any exception from the base setter is discarded, and the flag is cleared
                ' afterwards either way.
                MyBase.SelectedValue = value
            Catch

            End Try
            m_InternalIndexChange = False
        End Set
        Get
            Return MyBase.SelectedValue
        End Get
    End Property
    Public Property SelectedItem()
        Set(ByVal value)
            m_InternalIndexChange = True
            MyBase.SelectedItem = value
            m_InternalIndexChange = False
        End Set
        Get
            Return MyBase.SelectedItem
        End Get
    End Property

    Property Read_Only() As Boolean
        Set(ByVal value As Boolean)
            If value = True Then
                ' DropDownList stops typing, and a height of 1 leaves the list with no visible
                ' rows. Turning read-only off restores height 150 and the previous style.
                If Not m_Read_only Then m_SavedDropDownStyle = Me.DropDownStyle
                Me.DropDownStyle = ComboBoxStyle.DropDownList
                Me.DropDownHeight = 1
            Else
                ' The saved style comes back only on a real switch from read-only to editable.
                ' Turning off an already editable box only resets the height.
                If m_Read_only Then Me.DropDownStyle = m_SavedDropDownStyle
                Me.DropDownHeight = 150
            End If
            m_Read_only = value
        End Set
        Get
            Return m_Read_only
        End Get
    End Property

    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String, Optional ByVal ClearBindings As Boolean = True)
        ' With ClearBindings False the new binding is added beside the existing ones. A second
        ' binding on the same property makes Add throw.
        If Not IsNothing(Me.DataBindings) And ClearBindings = True Then
            Me.DataBindings.Clear()
        End If
        Me.DataBindings.Add(PorpertyName, Datasource, Datamember)
    End Sub

    Private Sub EvrorenCombobox_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataSourceChanged
        If m_AutoOrder Then
            AutoOrderMe()
        End If
    End Sub

    Private Sub AutoOrderMe()
        ' Nothing happens unless a display member is set and AutoOrder is on. So the
        ' DataSourceChanged and DisplayMemberChanged calls do nothing otherwise.
        If Me.DisplayMember <> "" And Me.AutoOrder Then
            ' Only cEvrorenDataTable, through its DefaultView, and DataView are sorted. The sort
            ' is skipped when DisplayMember is not a column, and any other non-null source shows a
            ' message box every time sorting is attempted.
            If TypeOf Me.DataSource Is cEvrorenDataTable Then
                If CType(Me.DataSource, cEvrorenDataTable).Columns.Contains(Me.DisplayMember) Then
                    CType(Me.DataSource, cEvrorenDataTable).DefaultView.Sort = Me.DisplayMember
                End If
            ElseIf TypeOf Me.DataSource Is DataView Then
                If CType(Me.DataSource, DataView).Table.Columns.Contains(Me.DisplayMember) Then
                    CType(Me.DataSource, DataView).Sort = Me.DisplayMember
                End If
            Else
                If Not IsNothing(Me.DataSource) Then
                    MessageBox.Show("Combobox: " & Me.Name & vbCrLf & "Datasource Type: " & Me.DataSource.GetType.ToString & vbCrLf & "Pas un EvrorenDatatable, faire un Prinscreen et lenvoyer a un programmeur SVP - MERCI")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' HisInError reports the last value passed here. BringToFront keeps the image on top of the
    ''' combo's other child controls.
    ''' </summary>
    Public Sub SetInError(ByVal value As Boolean)
        m_InError = value
        If value = True Then
            Me.RedCorner.Visible = True
            Me.RedCorner.BringToFront()
        Else
            Me.RedCorner.Visible = False
        End If
    End Sub

    Private Sub CB_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DropDownClosed
        ' The same read-only revert as in CB_SelectedIndexChanged, applied again when the list
        ' closes.
        If m_CurrentIndex > -1 And m_CurrentIndex <> Me.SelectedIndex And Me.Read_Only And m_InternalIndexChange = False Then
            Me.SelectedIndex = m_CurrentIndex
        End If
    End Sub

    Private Sub CB_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        ' This index is what read-only mode keeps. For example, entering at index 2 and picking 5
        ' while read-only snaps back to 2.
        m_CurrentIndex = Me.SelectedIndex
    End Sub

    Private Sub CB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SelectedIndexChanged
        ' The revert goes through the SelectedIndex setter, which sets the flag. The nested
        ' SelectedIndexChanged it raises therefore does not revert again.
        If m_CurrentIndex > -1 And m_CurrentIndex <> Me.SelectedIndex And Me.Read_Only And m_InternalIndexChange = False Then
            Me.SelectedIndex = m_CurrentIndex
        End If
    End Sub

    Private Sub EvrorenCombobox_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DropDown
        AllowAutoDrop = True
    End Sub

    Private Sub EvrorenCombobox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        AllowAutoDrop = True
        ' Puts back the color that GotFocus saved before it applied the highlight.
        Me.BackColor = m_MyDefaultColors
    End Sub

    Private Sub EvrorenCombobox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        AllowAutoDrop = False
    End Sub

    Private Sub EvrorenCombobox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        AllowAutoDrop = True
    End Sub

    Private Sub on_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        m_MyDefaultColors = Me.BackColor
        Me.BackColor = mEvroren.g_DisplayColors.SelectedColor
        ' When focus arrives without the mouse over the control, e.g. by Tab, the list opens if
        ' DropMeDownOnFocus is True and is closed if it is False.
        If AllowAutoDrop Then
            Me.DroppedDown = Me.DropMeDownOnFocus
        End If
    End Sub

    Private Sub EvrorenCombobox_GiveFeedback(sender As Object, e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback

    End Sub
    Sub New()
        Me.TabOnEnter = True
        ' The corner image is a hidden 14 by 7 child of the combo, placed at the top-right at once
        ' so SetInError only has to show it.
        Me.RedCorner = New PictureBox
        Me.RedCorner.Width = 14
        Me.RedCorner.Height = 7
        Me.RedCorner.Image = My.Resources.CBCornerError
        Me.RedCorner.Visible = False
        Me.RedCorner.BackColor = Color.Transparent
        Me.Controls.Add(Me.RedCorner)
        Me.RedCorner.BringToFront()
        Me.PlaceCorner()
    End Sub
    Private Sub EvrorenCombobox_DisplayMemberChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DisplayMemberChanged
        AutoOrderMe()
    End Sub

    Private Sub PlaceCorner()
        Me.RedCorner.Top = 2
        ' The image sits 2 pixels from the top and 16 from the right edge. At width 120 its left
        ' is 104, so 2 pixels remain to the right of the 14-pixel image.
        Me.RedCorner.Left = Me.Width - 16
    End Sub

    ''' <summary>
    ''' Each move and each resize places the image again, so it follows the right edge.
    ''' </summary>
    Private Sub me_moved() Handles Me.Move
        Me.PlaceCorner()
    End Sub

    Private Sub me_resize() Handles Me.Resize
        Me.PlaceCorner()

    End Sub

    Private Sub EvrorenTextCombobox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    Private Sub EvrorenCombobox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not IsNothing(Me.RedCorner) Then
            Me.RedCorner.Dispose()
            ' Clearing the reference makes a second Disposed call skip the dispose.
            Me.RedCorner = Nothing
        End If

    End Sub

    Public Sub SetDataSource(ByRef dataTable As DataTable, ByRef displayMember As String, ByRef valueMember As String)
        ' The data source is assigned first, so the sort attempt from DataSourceChanged runs
        ' before DisplayMemberChanged sorts by the new column when AutoOrder is on.
        Me.DataSource = dataTable
        Me.DisplayMember = displayMember
        Me.ValueMember = valueMember
    End Sub
End Class
