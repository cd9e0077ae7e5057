' A filterable combo box built from a search text box, a button and a reusable popup list form
' bound to a DataTable's DefaultView. Typing sets a LIKE row filter on SearchMember and opens the
' popup under the control. Picking a popup row flows back through SelectedIndexChanged into the
' selected text and value, which raise PropertyChanged for data binding. A one-second timer closes
' the popup when the control moves on screen or loses focus. The popup's event handlers are
' attached when it opens and detached when it closes, so opening and closing must stay paired.
Option Strict On
Imports System.ComponentModel

Public Class ucFilterCombobox
    Implements INotifyPropertyChanged

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private LastTextChanges As String = ""
    Dim m_Data As New DataTable
    ''' <summary>
    ''' Set by a field initializer, so it takes the control's width before InitializeComponent runs,
    ''' not the width the designer gives it.
    ''' </summary>
    Dim m_DropDownWidth As Integer = Me.Width
    Dim m_Value As Object = New Object
    Private mColors As New Colors
    ''' <summary>
    ''' True while Show_mfrm moves and shows the popup, so focus loss caused by showing it does not
    ''' close it again.
    ''' </summary>
    Private mCreating_mfrm As Boolean = False
    ''' <summary>
    ''' Created once with the control and only hidden or shown afterwards, never rebuilt.
    ''' </summary>
    Private WithEvents mFrm As New frmDropDownList
    Private mOriginalPos As Point
    Private WithEvents mTimerCheckMove As New Timer
    Private TextChangedinternal As Boolean = False
#Region "Properties"
    Public Property ScanMyChildrenForTraduction As Boolean
    Public Property MyDefaultColors As System.Drawing.Color
    Public Property MyStatus As e_ControlStatus
    Public Shadows Property Text() As String
        Get
            Return txtSearch.Text
        End Get
        Set(ByVal Value As String)
            txtSearch.Text = Value
        End Set
    End Property

#End Region
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        mColors.SelectedColor = Color.LightBlue
        mColors.ErrorColor = Color.Red
        ScanMyChildrenForTraduction = False
        ' The timer is started only when the popup opens and stopped when a tick closes it.
        mTimerCheckMove.Interval = 1000
    End Sub

    ''' <summary>
    ''' Returns False when the popup is Nothing or disposed, so callers never read Visible on a dead
    ''' form.
    ''' </summary>
    Private Function Check_mfrmShowed() As Boolean
        Dim ret As Boolean = False
        If Not IsNothing(mFrm) Then
            If Not mFrm.IsDisposed Then
                ret = mFrm.Visible
            End If
        End If
        Return ret
    End Function

    Public Sub ChangeLang(ByVal NewLang As String, ByVal NewLandCode As String)
    End Sub

    ''' <summary>
    ''' Shows the popup once, fully transparent, with this control as owner, so the form gets
    ''' created before first use. It is then hidden and made opaque again.
    ''' </summary>
    Private Sub CreateForm()

        With mFrm
            .Opacity = 0
            .Show(Me)
            .PointToClient(mOriginalPos)
            ' Places the popup two pixels below the control: a control at screen (200, 300) that
            ' is 22 high gives top 324 and left 200.
            .Top = mOriginalPos.Y + Me.Height + 2
            .Left = mOriginalPos.X
            .Visible = False
            .Opacity = 100
            .Width = Me.Width
        End With

    End Sub

    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        txtSearch.SelectAll()
    End Sub

    ''' <summary>
    ''' Shared by the popup, the text box and the button. It closes the popup only when focus has
    ''' gone to none of them or the list, and not while the popup is being shown.
    ''' </summary>
    Private Sub frm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFrm.LostFocus, txtSearch.LostFocus, btnPopupCalendar.LostFocus
        If Not Check_mfrmShowed() Then Exit Sub
        If txtSearch.Focused Or btnPopupCalendar.Focused Or mFrm.Focused Or mCreating_mfrm Or mFrm.ListBox1.Focused Then Exit Sub
        mFrmClose()
    End Sub

    ''' <summary>
    ''' Wraps *, %, [ and ] in brackets so the DataView LIKE filter matches them literally. For
    ''' example, "50%" becomes "50[%]". The caller doubles single quotes first.
    ''' </summary>
    Private Shared Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            Select Case c
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("["c).Append(c).Append("]"c)
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Runs when the popup raises GiveFocusBack. It puts the caret after the last character instead
    ''' of selecting the text.
    ''' </summary>
    Private Sub GiveFocus()
        txtSearch.Focus()
        txtSearch.Select(txtSearch.Text.Length, 0)
    End Sub

    Private Sub Me_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        txtSearch.Enabled = Me.Enabled
        'setbackcolor
        If Not IsNothing(txtSearch.Tag) Then
            MyDefaultColors = SystemColors.Window
        End If
    End Sub

    ''' <summary>
    ''' Detaching the handlers here keeps the next Show_mfrm from subscribing them twice.
    ''' DataChanged is raised on every call, with the text box as sender, even when the popup was
    ''' already hidden.
    ''' </summary>
    Public Sub mFrmClose()

        If IsNothing(mFrm) Then Exit Sub
        If mFrm.Disposing Or mFrm.IsDisposed Then Exit Sub
        RemoveHandler mFrm.SelectedIndexChanged, AddressOf SelectedIndexChanged
        RemoveHandler mFrm.GiveFocusBack, AddressOf GiveFocus
        mFrm.Visible = False
        RaiseEvent DataChanged(txtSearch, New System.EventArgs())

    End Sub

    Private Sub MyTimerTick() Handles mTimerCheckMove.Tick
        If IsNothing(Me) Then Exit Sub
        If Me.Disposing Or Me.IsDisposed Then Exit Sub
        ' Closes the popup when the control's screen origin differs from the one captured on
        ' opening, for example because the parent form moved. It also closes when neither the
        ' control parts nor the list hold focus.
        If mOriginalPos <> Me.PointToScreen(New Point(0, 0)) Or Not (Focused Or mFrm.ListBox1.Focused) Then
            mFrmClose()
            mTimerCheckMove.Stop()
        End If
    End Sub

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' The index refers to the filtered DefaultView, so rows are read through it. An index of -1 or
    ''' one past the end is ignored.
    ''' </summary>
    Private Sub SelectedIndexChanged(ByVal sender As Object, ByVal e As Integer)
        If e > -1 And e < m_Data.DefaultView.Count Then
            Me.internSelectedText = m_Data.DefaultView(e)(Me.DisplayMember).ToString
        End If
    End Sub

    ''' <summary>
    ''' Clears every existing binding first, so the control holds only this binding. It writes back
    ''' to the source as soon as the property's change notification fires.
    ''' </summary>
    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String)
        If Not IsNothing(Me.DataBindings) Then
            Me.DataBindings.Clear()
        End If

        Me.DataBindings.Add(PorpertyName, Datasource, Datamember, True, DataSourceUpdateMode.OnPropertyChanged)

    End Sub

    ''' <summary>
    ''' Does nothing if the popup is already visible or the text box is read-only. Otherwise it
    ''' records the screen origin used by the timer and attaches the popup handlers.
    ''' </summary>
    Private Sub Show_mfrm()
        If mFrm.Visible = False And txtSearch.ReadOnly = False Then
            mOriginalPos = Me.PointToScreen(New Point(0, 0))
            mTimerCheckMove.Start()
            mCreating_mfrm = True
            AddHandler mFrm.SelectedIndexChanged, AddressOf SelectedIndexChanged
            AddHandler mFrm.GiveFocusBack, AddressOf GiveFocus
            With mFrm
                .PointToClient(mOriginalPos)
                .Top = mOriginalPos.Y + Me.Height + 2
                .Left = mOriginalPos.X
                .Visible = True
                ' A 120-wide control with DropDownWidth 200 gets a 200-wide popup, and with
                ' DropDownWidth 80 it gets a 120-wide popup.
                .Width = Math.Max(Me.Width, Me.DropDownWidth)
            End With
            mCreating_mfrm = False
        End If
    End Sub

    Private Sub ShowPopupButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPopupCalendar.Click
        If Check_mfrmShowed() Then
            mFrmClose()
        Else
            Show_mfrm()
        End If
    End Sub

    Private Sub txtSearch_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.FontChanged
        ' Keeps the control the same size as the text box when a font change resizes it.
        Size = txtSearch.Size
    End Sub

    Private Sub txtSearch_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.SizeChanged
        Size = txtSearch.Size
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        ' Only typing by the user filters. Text set in code while the box has no focus leaves the
        ' filter and selection alone.
        If txtSearch.Focused Then

            ' With SearchMember "Name", typing O'Brien gives Name like '%O''Brien%', after
            ' RemoveDiactrics runs on the text.
            m_Data.DefaultView.RowFilter = Me.SearchMember & " like '%" & EscapeLikeValue(txtSearch.Text.Replace("'", "''").RemoveDiactrics) & "%'"
            mFrm.NumItem = m_Data.DefaultView.Count
            mFrm.ClearSelected()
            ' Drops the previous selection, so setting SelectedValue back to the old value later
            ' counts as a change and reselects it.
            m_Value = "nothing"
            Show_mfrm()
            txtSearch.Focus()
            txtSearch.SelectionStart = txtSearch.Text.Length
            RaiseEvent DataChanged(Me, New System.EventArgs())
        End If
    End Sub

    Private Sub ucFilterCombobox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown

        ' The Down arrow opens the popup and moves focus into it for keyboard selection.
        If e.KeyCode = Keys.Down Then

            Show_mfrm()
            mFrm.Focus()

        End If
    End Sub

    Private Sub ucFilterCombobox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The popup is created at load and then sized from DropDownWidth. Show_mfrm widens it
        ' again if needed.
        CreateForm()
        mFrm.Width = Me.DropDownWidth
    End Sub

    Public Property CurrentLangCode As String = "FR"

    Public Property DataSource As DataTable
        Get
            Return m_Data
        End Get
        Set(ByVal value As DataTable)
            m_Data = value
            ' Binding the popup to DefaultView means the RowFilter set while typing narrows the
            ' list directly.
            mFrm.DataSource = m_Data.DefaultView
        End Set
    End Property

    Public Property DisplayMember As String
        Get
            Return mFrm.DisplayMember
        End Get
        Set(ByVal value As String)
            mFrm.DisplayMember = value
        End Set
    End Property

    Public Property DropDownWidth As Integer
        Get
            Return m_DropDownWidth
        End Get
        Set(ByVal value As Integer)
            m_DropDownWidth = value
            mFrm.Width = value
        End Set
    End Property

    ''' <summary>
    ''' Counts the popup as part of the control, so the timer and focus checks treat focus inside it
    ''' as still focused.
    ''' </summary>
    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            If txtSearch.Focused Or btnPopupCalendar.Focused Or mFrm.Focused Then Return True
            Return False
        End Get
    End Property

    Private Property internSelectedText() As String
        Get
            Return txtSearch.Text
        End Get
        Set(ByVal value As String)
            ' Skips the update when the list has no selected value, so the text never changes
            ' without a matching value. Setting SelectedValue here can re-enter this property, and
            ' the inequality check stops that.
            If txtSearch.Text <> value Then
                If IsNothing(mFrm.ListBox1.SelectedValue) Then Exit Property
                txtSearch.Text = value
                Me.SelectedValue = mFrm.ListBox1.SelectedValue.ToString
                NotifyPropertyChanged("SelectedText")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same as SelectedValue, except the display text is copied through internSelectedText, which
    ''' requires a selected list value.
    ''' </summary>
    Private Property InternSelectedValue() As String
        Get
            Return m_Value.ToString
        End Get
        Set(ByVal Value As String)
            If Me.DesignMode Then Exit Property
            If m_Value.ToString <> Value Then
                m_Value = Value
                mFrm.ListBox1.SelectedValue = Value
                internSelectedText = mFrm.ListBox1.Text
                NotifyPropertyChanged("SelectedValue")
            End If
        End Set
    End Property

    Public Property MskBackColor() As Color
        Get
            Return txtSearch.BackColor
        End Get
        Set(ByVal value As Color)
            txtSearch.BackColor = value
        End Set
    End Property

    Public Property Read_Only() As Boolean
        Get
            Return txtSearch.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txtSearch.ReadOnly = value
        End Set
    End Property

    Public Property SearchMember As String

    Public Property SelectedText() As String
        Get
            Return txtSearch.Text
        End Get
        Set(ByVal value As String)
            ' Clears the row filter so the list searches all rows for the text. Setting the list's
            ' Text selects the matching item, whose value then updates SelectedValue.
            If txtSearch.Text <> value Then
                txtSearch.Text = value
                m_Data.DefaultView.RowFilter = ""
                mFrm.ListBox1.Text = value
                If Not IsNothing(mFrm.ListBox1.SelectedValue) Then Me.SelectedValue = mFrm.ListBox1.SelectedValue.ToString
                NotifyPropertyChanged("SelectedText")
            End If
        End Set
    End Property

    Public Property SelectedValue() As String
        Get
            Return m_Value.ToString
        End Get
        Set(ByVal Value As String)
            ' Values are compared as strings. Selecting the value in the list picks the row, and
            ' its display text goes to SelectedText. The two setters call each other, and the
            ' inequality checks end the loop.
            If Me.DesignMode Then Exit Property
            If m_Value.ToString <> Value Then
                m_Value = Value
                mFrm.ListBox1.SelectedValue = Value
                SelectedText = mFrm.ListBox1.Text
                NotifyPropertyChanged("SelectedValue")
            End If
        End Set
    End Property

    Public Property UiColors() As Colors
        Get
            Return Me.mColors
        End Get
        Set(ByVal value As Colors)
            Me.mColors = value
        End Set
    End Property

    Public Property ValueMember As Object
        Get
            Return mFrm.ListBox1.ValueMember
        End Get
        Set(ByVal value As Object)
            ' The value is stored as a string through ToString.
            mFrm.ListBox1.ValueMember = value.ToString
        End Set
    End Property

    Private Sub ucFilterCombobox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the button inside a one-pixel border, right-aligned and at most 30 wide. A 200x22
        ' control gets a 20x20 button at left 179.
        btnPopupCalendar.Top = 1
        btnPopupCalendar.Height = Me.Height - 2
        btnPopupCalendar.Width = System.Math.Min(30, Me.Height - 2)
        btnPopupCalendar.Left = Me.Width - btnPopupCalendar.Width - 1
    End Sub

End Class
