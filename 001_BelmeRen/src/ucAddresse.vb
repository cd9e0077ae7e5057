' Shows a one-line address summary in a text box and edits its parts (street, apartment, city,
' province, postal code) in a popup frmAddresse that the control creates once, hides rather than
' closes, and disposes with itself. Focusing the text box or clicking the drop-down label shows
' the popup just below the control and attaches its DataChanged event. Each edit then rebuilds the
' summary into Value and raises PropertyChanged. The lost-focus handlers and a one-second timer
' hide the popup once focus leaves both windows or the control moves on screen. The part
' properties read and write the popup's fields, so the popup must exist before any of them is
' used.
Imports System.ComponentModel
Public Class ucAddresse
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Base of the maps search URL. StartBrowserForThisAdress appends the address with its spaces
    ''' turned into plus signs.
    ''' </summary>
    Private Shared ReadOnly _GoogleMapPath As String = "https://maps.google.ca/maps?q="
    ''' <summary>
    ''' Executable that receives the URL as an argument when the shell cannot open the URL directly.
    ''' </summary>
    Private Shared ReadOnly _IEPath As String = "IEXPLORE.exe"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised with the current Value when the text box loses focus.
    ''' </summary>
    Public Event ValueChange(sender As Object, ByVal Value As String)
    ''' <summary>
    ''' Raised on every text box change, with the text box as sender. This includes changes made by
    ''' the Value setter.
    ''' </summary>
    Public Event ValueChanged(sender As Object, ByVal Value As String)

    ''' <summary>
    ''' True while the mouse is held on the drop-down label, so OnPaint draws the button pushed.
    ''' </summary>
    Private btnEtatPress As Boolean = False
    Public m_user As cEmployee
    Private mColors As New mEvroren.Colors()
    ''' <summary>
    ''' Set only during ShowForm, so the focus shifts that showing causes do not make the lost-focus
    ''' handlers or the timer hide the popup at once.
    ''' </summary>
    Private mCreatingForm As Boolean = False
    ''' <summary>
    ''' Trimmed summary captured in Load, which IsDefaultAdress compares against.
    ''' </summary>
    Private DefaultAdress As String


    Private WithEvents mFrm As frmAddresse
    ''' <summary>
    ''' Screen position of the control's top-left corner when the popup was shown. The timer
    ''' compares against it to detect movement.
    ''' </summary>
    Private mOriginalPos As Point
    Private mValue As String


    Public Sub New()

        If Me.DesignMode Then
            Exit Sub
        End If
        ' Created before InitializeComponent. The bindings keep the popup's background colour,
        ' read-only state and width following this control's own properties.
        mFrm = New frmAddresse(Me, True)
        mFrm.DataBindings.Add("BackgroundColor", Me, "BackColor")
        mFrm.DataBindings.Add("Read_Only", Me, "Read_Only")
        mFrm.DataBindings.Add("Width", Me, "Width")
        Me.InitializeComponent()

        mColors.SelectedColor = Color.LightBlue
        mColors.ErrorColor = Color.Red
        mTimerCheckMove.Interval = 1000
        mFrm.Width = txtValue.Width

        If Me.DesignMode Then
            Exit Sub
        End If
        txtValue.SetDatabindings("BackColor", Me, "BackColor")
    End Sub

    Public ReadOnly Property GetFullAddresse As String
        Get
            GetFullAddresse = txtValue.Text
        End Get
    End Property


    Public ReadOnly Property IsDefaultAdress As Boolean
        Get
            ' True while the trimmed text still equals the summary built at load. This includes
            ' load-time defaults for province and city.
            Return txtValue.Text.Trim() = DefaultAdress

        End Get
    End Property

    ''' <summary>
    ''' False when the popup is missing or disposed, otherwise the popup's visibility.
    ''' </summary>
    Private Function CheckFormShowed() As Boolean
        Dim bret As Boolean = False
        If Not IsNothing(mFrm) AndAlso Not mFrm.IsDisposed Then
            bret = mFrm.Visible
        End If
        Return bret
    End Function

    Public Sub ChangeLang(ByVal NewLang As String, ByVal NewLangCode As String)
        mFrm.ChangeLang(NewLang, NewLangCode)
    End Sub

    Public Sub Clear()
        Me.Value = ""
    End Sub

    ''' <summary>
    ''' A sender of frmAddresse means the popup reported an edit without naming the field, so change
    ''' events go out for all five parts. Property setters pass Me and Load passes Nothing, which
    ''' skips those events.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As Object)
        Dim ValeurAfficher As String

        If TypeOf sender Is frmAddresse Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Rue"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("APP"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Ville"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Province"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CPPostal"))
        End If

        ' Example: Rue "12 Main", APP "", Ville "Laval", Province "QC", CPPostal "" gives "12
        ' Main, , Laval, QC, ". The loop turns that into "12 Main, Laval, QC, ", and the
        ' trailing-comma step yields "12 Main, Laval, QC".
        ValeurAfficher = Me.Rue & ", " & Me.APP & ", " & Me.Ville & ", " & Me.Province & ", " & Me.CPPostal
        While ValeurAfficher.IndexOf(", ,") > -1
            ValeurAfficher = ValeurAfficher.Replace(", ,", ",")
        End While
        ' An empty street leaves the text starting with a comma. The leading space left behind is
        ' trimmed below.
        If ValeurAfficher.IndexOf(",") = 0 Then
            ValeurAfficher = ValeurAfficher.Substring(1)
        End If
        ' The length guard leaves a string of one character untouched.
        If ValeurAfficher.Trim.LastIndexOf(",") = ValeurAfficher.Trim.Length - 1 And ValeurAfficher.Trim.Length > 1 Then
            ValeurAfficher = ValeurAfficher.Trim.Substring(0, ValeurAfficher.Trim.Length - 1)
        End If
        ' Goes through the Value setter, so the text box and the Value change event follow.
        Me.Value = ValeurAfficher.Trim
    End Sub

    ''' <summary>
    ''' Handles focus loss on both the popup and the text box. It hides the popup only when neither
    ''' holds focus and ShowForm is not running.
    ''' </summary>
    Private Sub frm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFrm.LostFocus, txtValue.LostFocus
        If CheckFormShowed() AndAlso Not (Me.txtValue.Focused Or mFrm.Focused Or mCreatingForm) Then
            mFrmClose()
        End If
    End Sub

    ''' <summary>
    ''' Runs alongside frm_LostFocus on the same text box event.
    ''' </summary>
    Private Sub InternalLostFocus() Handles txtValue.LostFocus
        RaiseEvent ValueChange(Me, Me.Value)
    End Sub

    Private Sub lblPopupCalendar_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblPopupCalendar.MouseDown
        btnEtatPress = True
        Me.Refresh()
    End Sub

    Private Sub lblPopupCalendar_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblPopupCalendar.MouseUp
        btnEtatPress = False
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The popup is a separate form and not a child control, so it must be detached and disposed
    ''' here or it would outlive the control.
    ''' </summary>
    Private Sub ucAddresse_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not IsNothing(mFrm) Then
            If Not mFrm.Disposing And Not mFrm.IsDisposed Then
                RemoveHandler mFrm.DataChanged, AddressOf DataChanged
                mFrm.Dispose()
            End If
            mFrm = Nothing
        End If
    End Sub

    Private Sub me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblGoogle.DataBindings.Add("BackColor", txtValue, "BackColor")
        ' Empty province and city get the preferred defaults before the first summary is built, so
        ' those defaults count as part of the default address.
        If String.IsNullOrEmpty(mFrm.Province) Then mFrm.Province = mEvroren.GetPreferedProvince()
        If String.IsNullOrEmpty(mFrm.Ville) Then mFrm.Ville = mEvroren.GetPreferedVille()
        ' Nothing as sender suppresses the per-part change events during load.
        DataChanged(Nothing)
        txtValue.Text = Me.Value
        DefaultAdress = Me.Value.Trim()
    End Sub

    ''' <summary>
    ''' Hides without disposing, so the entered parts survive for the next ShowForm. Detaching
    ''' DataChanged stops edits from rebuilding the summary while hidden, and ShowForm attaches it
    ''' again. The city combo's own popup is closed first.
    ''' </summary>
    Private Sub mFrmClose()

        If Not IsNothing(mFrm) AndAlso (Not mFrm.Disposing And Not mFrm.IsDisposed) Then
            RemoveHandler mFrm.DataChanged, AddressOf DataChanged
            mFrm.cbVille.mFrmClose()
            mFrm.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Moves focus to the label and then sends Tab, so focus leaves both the text box and the popup
    ''' and the lost-focus logic hides it.
    ''' </summary>
    Public Sub CloseMe()
        lblPopupCalendar.Focus()
        SendKeys.Send("{TAB}")
    End Sub

    Private Sub mskCalandarText_FontChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Size = txtValue.Size
    End Sub

    Private Sub mskCalandarText_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Size = txtValue.Size
    End Sub

    ''' <summary>
    ''' Hides the popup and stops ticking once the control has moved on screen, for example when its
    ''' window is dragged, or once focus has left both windows. ShowForm restarts the timer.
    ''' </summary>
    Private Sub MyTimerTick() Handles mTimerCheckMove.Tick
        If Not IsNothing(Me) AndAlso (Not Me.Disposing And Not Me.IsDisposed) Then
            If Me.mOriginalPos <> Me.PointToScreen(New System.Drawing.Point(0, 0)) Or Not (Me.txtValue.Focused Or mFrm.Focused Or mCreatingForm) Then
                mFrmClose()
                mTimerCheckMove.Stop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints a combo-style drop-down button over the label's bounds. It uses the visual-style
    ''' renderer when supported, otherwise the classic ControlPaint drawing, and a disabled label is
    ''' drawn in the normal state.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim mRect As New Rectangle(Me.lblPopupCalendar.Left, Me.lblPopupCalendar.Top, Me.lblPopupCalendar.Width, Me.lblPopupCalendar.Height)

        'dessiner le bouton du menu contextuel du combo box
        If System.Windows.Forms.ComboBoxRenderer.IsSupported = False Then

            If Me.lblPopupCalendar.Enabled = True Then  'Enabled

                If btnEtatPress = True Then   'PRESSED
                    ControlPaint.DrawComboButton(e.Graphics, mRect, ButtonState.Pushed)
                Else                       'NORMAL
                    ControlPaint.DrawComboButton(e.Graphics, mRect, ButtonState.Normal)
                End If
            Else  'DISABLED
                ControlPaint.DrawComboButton(e.Graphics, mRect, ButtonState.Normal)
            End If
        Else
            If Me.lblPopupCalendar.Enabled = True Then  'Enabled
                If btnEtatPress = True Then   'PRESSED
                    System.Windows.Forms.ComboBoxRenderer.DrawDropDownButton(e.Graphics, mRect, System.Windows.Forms.VisualStyles.ComboBoxState.Pressed)
                Else                       'NORMAL
                    System.Windows.Forms.ComboBoxRenderer.DrawDropDownButton(e.Graphics, mRect, System.Windows.Forms.VisualStyles.ComboBoxState.Normal)
                End If
            Else  'DISABLED
                System.Windows.Forms.ComboBoxRenderer.DrawDropDownButton(e.Graphics, mRect, System.Windows.Forms.VisualStyles.ComboBoxState.Normal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears every existing binding on the control first unless AddMe is True, so by default it
    ''' leaves exactly one binding.
    ''' </summary>
    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String, Optional ByVal AddMe As Boolean = False)
        If Not IsNothing(Me.DataBindings) And AddMe = False Then Me.DataBindings.Clear()
        Me.DataBindings.Add(PorpertyName, Datasource, Datamember)
    End Sub

    ''' <summary>
    ''' The popup is shown owned by this control while transparent, then placed 2 pixels below the
    ''' control's bottom edge and aligned to its left edge. DataChanged is attached here and removed
    ''' by mFrmClose, so each show pairs with one close.
    ''' </summary>
    Private Sub ShowForm()
        Me.mOriginalPos = Me.PointToScreen(New System.Drawing.Point(0, 0))
        mTimerCheckMove.Start()
        mCreatingForm = True
        AddHandler mFrm.DataChanged, AddressOf DataChanged
        With mFrm
            .Opacity = 0
            .Show(Me)
            .PointToClient(Me.mOriginalPos)
            .Top = mOriginalPos.Y + Me.Height + 2
            .Left = mOriginalPos.X
            .Opacity = 100
            .Visible = True
        End With
        mCreatingForm = False
        mFrm.txtRue.Focus()
    End Sub

    ''' <summary>
    ''' Toggles the popup: hides it if visible, otherwise shows it.
    ''' </summary>
    Private Sub ShowPopupButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPopupCalendar.Click
        If CheckFormShowed() Then
            mFrmClose()
        Else
            ShowForm()
        End If
    End Sub

    Private Sub txtValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.Click
    End Sub

    ''' <summary>
    ''' The text box is only an entry point. Focusing it opens the popup and sends focus to the
    ''' street field, where typing happens.
    ''' </summary>
    Private Sub txtValue_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.GotFocus
        If Not CheckFormShowed() Then
            ShowForm()
            mFrm.txtRue.Focus()
        End If
    End Sub

    Private Sub txtValue_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.KeyPress
    End Sub

    ''' <summary>
    ''' Keeps the text box's enabled state in step with the control and resets its default colour to
    ''' the system window colour.
    ''' </summary>
    Private Sub ucDropDownCalandar_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Me.txtValue.Enabled = Me.Enabled
        Me.txtValue.MyDefaultColors = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Reads straight from the popup. The setter does nothing without a popup, ignores values that
    ''' differ only in surrounding spaces, and turns Nothing into an empty string. A change rebuilds
    ''' the summary through DataChanged before raising its own event.
    ''' </summary>
    Public Property APP() As String
        Get
            Return mFrm.App
        End Get
        Set(ByVal value As String)
            If Not IsNothing(mFrm) AndAlso Not IsNothing(value) AndAlso mFrm.App.Trim <> value.Trim Then
                mFrm.App = value
                DataChanged(Me)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("APP"))
            Else
                If Not IsNothing(mFrm) AndAlso IsNothing(value) Then
                    mFrm.App = ""
                    DataChanged(Me)
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("APP"))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as APP, backed by the popup's CodePostal field.
    ''' </summary>
    Public Property CPPostal() As String
        Get
            Return mFrm.CodePostal
        End Get
        Set(ByVal value As String)
            If Not IsNothing(mFrm) AndAlso Not IsNothing(value) AndAlso mFrm.CodePostal.Trim <> value.Trim Then
                mFrm.CodePostal = value
                DataChanged(Me)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CPPostal"))
            Else
                If Not IsNothing(mFrm) AndAlso IsNothing(value) Then
                    mFrm.CodePostal = ""
                    DataChanged(Me)
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CPPostal"))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting has no effect unless the text box's Tag is set.
    ''' </summary>
    Public Property MyStatus() As BelmeRen.e_ControlStatus
        Get
            Return txtValue.MyStatus
        End Get
        Set(ByVal Value As e_ControlStatus)
            If Not IsNothing(txtValue.Tag) Then
                txtValue.MyStatus = Value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("MyStatus"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as APP, backed by the popup's Province field.
    ''' </summary>
    Public Property Province() As String
        Get
            Return mFrm.Province
        End Get
        Set(ByVal value As String)
            If Not IsNothing(mFrm) AndAlso Not IsNothing(value) AndAlso mFrm.Province.Trim <> value.Trim Then
                mFrm.Province = value
                DataChanged(Me)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Province"))
            Else
                If Not IsNothing(mFrm) AndAlso IsNothing(value) Then
                    mFrm.Province = ""
                    DataChanged(Me)
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Province"))
                End If
            End If
        End Set
    End Property

    Private _Read_Only As Boolean

    Public Property Read_Only() As Boolean
        Get
            Return _Read_Only
        End Get
        Set(ByVal Value As Boolean)
            _Read_Only = Value
        End Set
    End Property


    ''' <summary>
    ''' Same pattern as APP, backed by the popup's Rue field.
    ''' </summary>
    Public Property Rue() As String
        Get
            Return mFrm.Rue
        End Get
        Set(ByVal value As String)
            If Not IsNothing(mFrm) AndAlso Not IsNothing(value) AndAlso mFrm.Rue.Trim <> value.Trim Then
                mFrm.Rue = value
                DataChanged(Me)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Rue"))
            Else
                If Not IsNothing(mFrm) AndAlso IsNothing(value) Then
                    mFrm.Rue = ""
                    DataChanged(Me)
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Rue"))
                End If
            End If
        End Set
    End Property

    Public Property txtBackColor() As Color
        Get
            Return txtValue.BackColor
        End Get
        Set(ByVal value As Color)
            txtValue.BackColor = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("txtBackColor"))
        End Set
    End Property

    Public Property UiColors() As mEvroren.Colors
        Get
            Return mColors
        End Get
        Set(ByVal Value As mEvroren.Colors)
            mColors = Value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("UiColors"))
        End Set
    End Property

    ''' <summary>
    ''' The setter writes the text box directly and does not split the text back into parts, so Rue
    ''' and the other parts keep their values.
    ''' </summary>
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal Value As String)
            mValue = Value
            txtValue.Text = Value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End Set
    End Property


    ''' <summary>
    ''' Same pattern as APP, backed by the popup's Ville field.
    ''' </summary>
    Public Property Ville() As String
        Get
            Return mFrm.Ville
        End Get
        Set(ByVal value As String)
            If Not IsNothing(mFrm) AndAlso Not IsNothing(value) AndAlso mFrm.Ville.Trim <> value.Trim Then
                mFrm.Ville = value
                DataChanged(Me)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Ville"))
            Else
                If Not IsNothing(mFrm) AndAlso IsNothing(value) Then
                    mFrm.Ville = ""
                    DataChanged(Me)
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Ville"))
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds the search text like DataChanged but leaves out the apartment, and only when a
    ''' summary exists.
    ''' </summary>
    Private Sub lblGoogle_Click(sender As Object, e As System.EventArgs) Handles lblGoogle.Click
        Dim ValeurAfficher As String

        If Not String.IsNullOrEmpty(Me.Value) Then
            ValeurAfficher = Me.Rue & ", " & Me.Ville & ", " & Me.Province & ", " & Me.CPPostal
            While ValeurAfficher.IndexOf(", ,") > -1
                ValeurAfficher = ValeurAfficher.Replace(", ,", ",")
            End While
            If ValeurAfficher.IndexOf(",") = 0 Then
                ValeurAfficher = ValeurAfficher.Substring(1)
            End If
            If ValeurAfficher.Trim.LastIndexOf(",") = ValeurAfficher.Trim.Length - 1 And ValeurAfficher.Trim.Length > 1 Then
                ValeurAfficher = ValeurAfficher.Trim.Substring(0, ValeurAfficher.Trim.Length - 1)
            End If
            StartBrowserForThisAdress(ValeurAfficher.Trim())
        End If
    End Sub


    ''' <summary>
    ''' Example: "12  Main St" becomes "12 Main St" and then "12+Main+St" after the base URL. A
    ''' Win32Exception from the shell launch falls back to starting the browser executable with the
    ''' URL.
    ''' </summary>
    Public Shared Sub StartBrowserForThisAdress(ByVal adress As String)
        If Not String.IsNullOrEmpty(adress.Trim()) Then
            Dim newaddress As String = _GoogleMapPath & adress.Replace("  ", " ").Replace(" ", "+")
            Try
                System.Diagnostics.Process.Start(newaddress)
            Catch ex As System.ComponentModel.Win32Exception
                System.Diagnostics.Process.Start(_IEPath, newaddress)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each assignment goes through the target's setter, so the target rebuilds its own summary and
    ''' raises its events part by part.
    ''' </summary>
    Public Sub CopyValueTo(ByRef toValue As ucAddresse)
        toValue.Rue = Me.Rue
        toValue.APP = Me.APP
        toValue.Ville = Me.Ville
        toValue.Province = Me.Province
        toValue.CPPostal = Me.CPPostal
    End Sub

    ''' <summary>
    ''' The sender passed on is the text box, not this control.
    ''' </summary>
    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        RaiseEvent ValueChanged(sender, txtValue.Text)
    End Sub
End Class
