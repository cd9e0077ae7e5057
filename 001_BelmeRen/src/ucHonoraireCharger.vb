''' <summary>
''' A user control that shows a fee total in a text box and, beside it, a drawn drop-down button
''' that opens a separate frmHonoraireCharger form positioned just below the control. That popup
''' raises ValuesChanges; frmValuesChanges re-raises it to the control's own listeners and copies
''' the total back into the text box. In automatic mode the popup stays hidden, the text box becomes
''' editable, and each typed amount is split by a percentage into the popup's two amount fields.
''' Settings assigned before the popup exists are kept in fields and copied in by InitializeMe,
''' while later assignments are forwarded straight to it. Closing the parent form closes and
''' disposes the popup, unhooks the form events and disposes this control.
''' </summary>
Public Class ucHonoraireCharger

    ''' <summary>
    ''' Re-raised from frmValuesChanges. Types is a Decimal list here, although SetValues takes an
    ''' Integer list. In automatic mode the lists hold two entries: zero percentages, the amounts
    ''' {HonC, HonP}, types {1, 2} and zero taxes.
    ''' </summary>
    Public Event ValuesChanges(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Decimal), ByVal HonTotal As Decimal, ByVal Taxes As List(Of Decimal))

    ''' <summary>
    ''' True between MouseDown and MouseUp on the button label, so OnPaint draws it in the pressed
    ''' state.
    ''' </summary>
    Private btnEtatPress As Boolean = False
    ''' <summary>
    ''' Passed to the popup's constructor, so it must be set before InitializeMe runs.
    ''' </summary>
    Public CurrentLangCode As String = ""
    ''' <summary>
    ''' While True, ShowHonCharger neither opens nor closes the popup.
    ''' </summary>
    Public DontReopent As Boolean = False

    ''' <summary>
    ''' Cached so that InitializeMe can copy these values into a popup created after they were set.
    ''' </summary>
    Private m_enabled As Boolean = True, m_PoliceStatus As Integer = 0, m_Read_Only As Boolean = False
    Private mColors As mEvroren.Colors
    Private mCreatingCalader As Boolean = False
    Private m_portionHonProd As Decimal

    ''' <summary>
    ''' m_HonDivision is the percentage of the typed amount that goes to the second portion in
    ''' automatic mode.
    ''' </summary>
    Private m_HonDivision As Decimal = 0.0, m_isAutomatique As Boolean = False, m_ShowJustMoney As Boolean = False
    ''' <summary>
    ''' Can only be True when the Cabinets table's ShowByCie value is true (see SetHisDirect).
    ''' </summary>
    Private HisDirect As Boolean = False

    Private WithEvents mFrm As frmHonoraireCharger
    Public Mode As e_Mode

    ''' <summary>
    ''' Screen coordinates of this control's top-left corner, used to place the popup 2 pixels below
    ''' the control.
    ''' </summary>
    Private mOriginalPos As Point
    ''' <summary>
    ''' The direct parent's FormClosing starts the teardown. The outermost form's Move re-aligns the
    ''' popup so it follows the window.
    ''' </summary>
    Private WithEvents m_ParentForm As Form
    Private WithEvents m_TopParentForm As Form

    ''' <summary>
    ''' PKCabinet, PKSuccursale and PrimeTerme are handed to the popup's constructor, so set them
    ''' before InitializeMe.
    ''' </summary>
    Public PKCabinet As Integer = 0
    Public PKSuccursale As Integer = 0
    Public PrimeTerme As Decimal = 0.0
    ''' <summary>
    ''' Set by NoPourcent and copied to the popup's HidePourcent.
    ''' </summary>
    Private MoneyOnly As Boolean
    
    Public Property HonnoraireProf() As Boolean
        Get
            Return _HonnoraireProf
        End Get
        Set(ByVal value As Boolean)
            _HonnoraireProf = value
        End Set
    End Property

    Private _HonnoraireProf As Boolean
    Public WriteOnly Property NoPourcent() As Boolean
        Set(ByVal value As Boolean)
            MoneyOnly = value

            If Not (mFrm Is Nothing) Then
                mFrm.HidePourcent = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the popup field directly, so InitializeMe must have created the popup first.
    ''' </summary>
    Public ReadOnly Property GetHon1Montant() As Decimal
        Get
            Return mFrm.txtHon1.Value
        End Get
    End Property

    Public ReadOnly Property GetHon2Montant() As Decimal
        Get
            Return mFrm.txtHon2.Value
        End Get
    End Property
    Public Property Automatique() As Boolean
        Get
            Return m_isAutomatique
        End Get
        Set(ByVal value As Boolean)
            m_isAutomatique = value
            SettingChanged()
        End Set
    End Property

    ''' <summary>
    ''' Calls the ValueChanged handler with Nothing arguments so the split is recomputed at once.
    ''' This has an effect only in automatic mode.
    ''' </summary>
    Public WriteOnly Property SetHonPourcent() As Decimal
        Set(ByVal value As Decimal)
            m_HonDivision = value
            txtHonMontant_ValueChanged(Nothing, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Copied into the popup only at the end of InitializeMe, so setting it afterwards does not
    ''' reach an existing popup.
    ''' </summary>
    Public WriteOnly Property setJustMontant() As Boolean
        Set(ByVal value As Boolean)
            m_ShowJustMoney = value
        End Set
    End Property

    ''' <summary>
    ''' Ignored until the popup exists. The same applies to SetHonProd.
    ''' </summary>
    Public WriteOnly Property SetHonCabinet() As Decimal
        Set(ByVal value As Decimal)
            If Not IsNothing(mFrm) Then mFrm.txtHon1.Value = value
        End Set
    End Property
    Public WriteOnly Property SetHonProd() As Decimal
        Set(ByVal value As Decimal)
            If Not IsNothing(mFrm) Then mFrm.txtHon2.Value = value
        End Set
    End Property

    Public WriteOnly Property SetHisDirect() As Boolean
        Set(ByVal value As Boolean)
            ' Queries the first Cabinets row on every assignment. If its ShowByCie value is false,
            ' the requested value is forced to False.
            If Not CBool(G_DBConnection.GetDataScalar("SELECT ShowByCie FROM Cabinets LIMIT 1;")) Then
                value = False
            End If
            HisDirect = value
            ' The layout is refreshed here only once the popup exists. Before that, InitializeMe
            ' passes the value on when it builds the popup.
            If Not (mFrm Is Nothing) Then
                mFrm.SetHisDirect = value
                SettingChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property IgnorerHonPolice() As Boolean
        Get
            If mFrm Is Nothing Then Return False

            Return (mFrm.IgnoreHonOnPol)
        End Get
    End Property

    'Return if the calendar is visible or not
    Private Function CheckCalandarShowed() As Boolean
        Dim ShowedCalandar As Boolean = False
        If Not IsNothing(mFrm) Then
            If mFrm.Visible Then ShowedCalandar = True
        End If
        Return ShowedCalandar
    End Function

    ''' <summary>
    ''' In automatic mode the drop-down button is hidden and the text box is editable; the paid
    ''' checkbox appears only when HisDirect is set. Otherwise the text box is read-only and only
    ''' the popup can change it. The 17-pixel narrowing leaves room for the button or the checkbox.
    ''' The equality test keeps repeated calls from shrinking the box again.
    ''' </summary>
    Private Sub SettingChanged()
        If m_isAutomatique Then
            lblPopupCalendar.Enabled = False
            lblPopupCalendar.Visible = False
         
            txtHonMontant.ReadOnly = False

            If HisDirect Then
                chkAssPaid.Visible = True
                chkAssPaid.Enabled = True

                If txtHonMontant.Width = Me.Width Then txtHonMontant.Width = Me.Width - 17
            Else
                chkAssPaid.Visible = False
                chkAssPaid.Enabled = False
                txtHonMontant.Width = Me.Width
            End If
        Else
            chkAssPaid.Visible = False
            chkAssPaid.Enabled = False
            lblPopupCalendar.Enabled = True
            lblPopupCalendar.Visible = True

            txtHonMontant.ReadOnly = True
            If txtHonMontant.Width = Me.Width Then txtHonMontant.Width = Me.Width - 17
        End If
    End Sub

    Private Sub btnPopupCalendar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPopupCalendar.Click
        ShowHonCharger(HonnoraireProf)
    End Sub

    ''' <summary>
    ''' Before the popup exists, the value is stored for the constructor call in InitializeMe;
    ''' afterwards it is forwarded to the popup.
    ''' </summary>
    Public Sub ChangePrimeTerme(ByVal Value As Decimal)
        If IsNothing(mFrm) Then
            PrimeTerme = Value
        Else
            mFrm.PrimeTermValueChanged(Value)
        End If
    End Sub

    'Event when the Honnoraire is closing the Global Control
    Private Sub mFrm_NoMoreFocus() Handles mFrm.NoMoreFocus
        mFrm.Visible = False

        Dim val As Decimal
        val = txtHonMontant.Value
        txtHonMontant.Text = val.ToString("### ### ##0.00 $")
    End Sub

    ''' <summary>
    ''' Listeners are notified first, then the total is written back. DoEvents lets pending messages
    ''' run before the text is re-formatted, which happens only in manual mode, where the box is
    ''' read-only.
    ''' </summary>
    Private Sub frmValuesChanges(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Decimal), ByVal HonTotal As Decimal, ByVal Taxes As List(Of Decimal))
        RaiseEvent ValuesChanges(Pourcent, Montant, Types, HonTotal, Taxes)

        txtHonMontant.Value = HonTotal
        Application.DoEvents()

        If Not m_isAutomatique Then
            txtHonMontant.Text = HonTotal.ToString("# ##0.00 $")
        End If
    End Sub

    ''' <summary>
    ''' In automatic mode the box is typed into directly. The visibility check stops a second focus
    ''' event from toggling an open popup shut. Focus moves to the button label so the read-only box
    ''' does not keep the caret.
    ''' </summary>
    Private Sub GotFocused() Handles txtHonMontant.GotFocus
        If m_isAutomatique Then Exit Sub
        If CheckCalandarShowed() Then Exit Sub

        lblPopupCalendar.Focus()

        ShowHonCharger(HonnoraireProf)
    End Sub

    ''' <summary>
    ''' Must run once the control sits on a form; otherwise ParentForm is Nothing and the closing
    ''' and move handlers have no form to watch. The ParentForm chain is walked to reach the
    ''' outermost form.
    ''' </summary>
    Public Sub InitializeMe(ByVal isHonnoraireProf As Boolean)
        HonnoraireProf = isHonnoraireProf

        mFrm = New frmHonoraireCharger(Me, PKCabinet, PKSuccursale, CurrentLangCode, PrimeTerme, Mode)
        mFrm.PoliceStatus = m_PoliceStatus
        mFrm.Read_Only = m_Read_Only

        mFrm.HidePourcent = MoneyOnly

        mFrm.SetHisDirect = HisDirect
     
        AddHandler mFrm.ValuesChanges, AddressOf frmValuesChanges

        m_ParentForm = Me.ParentForm
        m_TopParentForm = Me.ParentForm

        If Not IsNothing(m_TopParentForm) Then
            While (m_TopParentForm.ParentForm IsNot Nothing)
                m_TopParentForm = m_TopParentForm.ParentForm
            End While
        End If

        ' The popup is shown once while fully transparent, with this control as owner, then
        ' hidden, so it is created without a visible flash. A NotImplementedException from Show is
        ' ignored.
        mFrm.Opacity = 0
        Try
            mFrm.Show(Me)
        Catch ex As NotImplementedException
            'Do nothing
        End Try

        mFrm.Visible = False
        mFrm.Opacity = 100
        mFrm.justMoney = m_ShowJustMoney
    End Sub

    Private Sub lblPopupCalendar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblPopupCalendar.MouseDown
        btnEtatPress = True

        Refresh()
    End Sub

    Private Sub lblPopupCalendar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblPopupCalendar.MouseUp
        btnEtatPress = False

        Refresh()
    End Sub
    ''' <summary>
    ''' Paints a combo-box style drop-down button over the label's rectangle, using visual styles
    ''' when supported and the classic ControlPaint look otherwise. A disabled label always gets the
    ''' Normal state.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim rect As New Rectangle(lblPopupCalendar.Left, lblPopupCalendar.Top, lblPopupCalendar.Width, lblPopupCalendar.Height)

        If Not System.Windows.Forms.ComboBoxRenderer.IsSupported Then
            If lblPopupCalendar.Enabled Then
                If btnEtatPress Then
                    ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Pushed)
                Else
                    ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Normal)
                End If
            Else
                ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Normal)
            End If
        Else
            If lblPopupCalendar.Enabled Then
                If btnEtatPress Then
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, rect, System.Windows.Forms.VisualStyles.ComboBoxState.Pressed)
                Else
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, rect, System.Windows.Forms.VisualStyles.ComboBoxState.Normal)
                End If
            Else
                ComboBoxRenderer.DrawDropDownButton(e.Graphics, rect, System.Windows.Forms.VisualStyles.ComboBoxState.Normal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ignored until the popup exists.
    ''' </summary>
    Public Sub SetValues(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Integer), ByVal Taxes As List(Of Decimal))
        If Not IsNothing(mFrm) Then
            mFrm.SetValues(Pourcent, Montant, Types, Taxes)
        End If
    End Sub

    ''' <summary>
    ''' Toggles the popup: it is hidden if visible, otherwise created if needed and placed 2 pixels
    ''' below this control. Me.Enabled here reads this class's own Enabled property, i.e. m_enabled.
    ''' </summary>
    Private Sub ShowHonCharger(ByVal honoraireProf As Boolean)
        If Not Me.Enabled Then Exit Sub

        If DontReopent Then Exit Sub

        If CheckCalandarShowed Then
            mFrm.Visible = False
        Else
            mOriginalPos = Me.PointToScreen(New Point(0, 0))

            mCreatingCalader = True

            ' Built as InitializeMe builds it, when it has not run yet.
            If IsNothing(mFrm) Then InitializeMe(honoraireProf)
            ' Made transparent before becoming visible, so it does not appear at its old position
            ' before being moved.
            mFrm.Opacity = 0
            mFrm.Visible = True

            With mFrm
                .PointToClient(mOriginalPos)
                .Top = mOriginalPos.Y + Me.Height + 2
                .Left = mOriginalPos.X
                .Opacity = 100
            End With
            mCreatingCalader = False
        End If
    End Sub

    ''' <summary>
    ''' Declared on this class, so it enables or disables only the two child controls, not the base
    ''' control.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return m_enabled
        End Get
        Set(ByVal value As Boolean)
            m_enabled = value
            lblPopupCalendar.Enabled = value
            txtHonMontant.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 until the popup exists, even if a value was assigned and cached.
    ''' </summary>
    Public Property PoliceStatus() As Integer
        Get
            If mFrm Is Nothing Then
                Return 0
            Else
                Return mFrm.PoliceStatus
            End If
        End Get
        Set(ByVal value As Integer)
            m_PoliceStatus = value
            If Not IsNothing(mFrm) Then mFrm.PoliceStatus = value
        End Set
    End Property

    Public Property Read_Only() As Boolean
        Get
            Return m_Read_Only
        End Get
        Set(ByVal value As Boolean)
            m_Read_Only = value
            If Not IsNothing(mFrm) Then mFrm.Read_Only = value
        End Set
    End Property

    Public Sub HideForm()
        If Not mFrm Is Nothing Then mFrm.Hide()
    End Sub
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        HonnoraireProf = False
    End Sub

    Public Sub New(ByVal isHonnoraireProf As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        HonnoraireProf = isHonnoraireProf
    End Sub


    ''' <summary>
    ''' HonP is the rounded percentage share and HonC the remainder, so the two always add up to the
    ''' typed amount. Example: 333.33 at 15% gives 49.9995, rounded to 50.00, with HonC 283.33.
    ''' Requires the popup to exist.
    ''' </summary>
    Private Sub txtHonMontant_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHonMontant.ValueChanged
        If m_isAutomatique Then

            Dim HonP As Decimal = Math.Round((txtHonMontant.Value * m_HonDivision) / 100, 2)

            Dim HonC As Decimal = txtHonMontant.Value - HonP

            ' Detached while the popup fields are written, so those writes do not reach
            ' frmValuesChanges. One synthesized notification follows instead.
            RemoveHandler mFrm.ValuesChanges, AddressOf frmValuesChanges
            mFrm.txtHon1.Value = HonC
            mFrm.txtHon2.Value = HonP
            AddHandler mFrm.ValuesChanges, AddressOf frmValuesChanges
            frmValuesChanges(New List(Of Decimal) From {0D, 0D}, New List(Of Decimal) From {HonC, HonP}, New List(Of Decimal) From {1, 2}, txtHonMontant.Value, New List(Of Decimal) From {0D, 0D})

        End If
    End Sub

    ''' <summary>
    ''' Closes and disposes the popup, drops both form references and disposes this control, so it
    ''' cannot be used after its parent form closes.
    ''' </summary>
    Private Sub m_ParentForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles m_ParentForm.FormClosing
        If Not IsNothing(mFrm) Then
            RemoveHandler mFrm.ValuesChanges, AddressOf frmValuesChanges
            mFrm.Close()
            mFrm.Dispose()
        End If

        RemoveHandler m_ParentForm.FormClosing, AddressOf m_ParentForm_FormClosing
        RemoveHandler m_TopParentForm.Move, AddressOf m_TopParentForm_Move

        m_ParentForm = Nothing
        m_TopParentForm = Nothing

        Me.Dispose()
    End Sub

    Private Sub m_TopParentForm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TopParentForm.Move
        AlignDropDown()
    End Sub

    ''' <summary>
    ''' Re-positions the popup only while it is visible, using the same placement as ShowHonCharger.
    ''' </summary>
    Public Sub AlignDropDown()
        If Not IsNothing(mFrm) Then
            If mFrm.Visible Then
                With mFrm
                    mOriginalPos = Me.PointToScreen(New Point(0, 0))
                    .PointToClient(mOriginalPos)
                    .Left = mOriginalPos.X
                    .Top = mOriginalPos.Y + Me.Height + 2
                    .Opacity = 100
                End With

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs ChargerHonoraire for portions 1 and 2, the same numbers the automatic split reports as
    ''' Types.
    ''' </summary>
    Public Sub ReloadDefaultHon()
        If Not IsNothing(mFrm) Then
            mFrm.ChargerHonoraire(1)
            mFrm.ChargerHonoraire(2)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into the popup's chkNoPolice. The checkbox is shown only in automatic
    ''' mode with HisDirect set, and the popup must already exist.
    ''' </summary>
    Private Sub chkAssPaid_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAssPaid.CheckedChanged
        Me.mFrm.chkNoPolice.Checked = Me.chkAssPaid.Checked
    End Sub
End Class
