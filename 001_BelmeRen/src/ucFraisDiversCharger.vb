' A user control showing an amount box and a drop-down button that opens a frmFraisDiversCharger
' popup placed just under the control. The popup is built lazily by InitializeMe, which copies the
' cached settings (hidden percent, policy status, read-only) into it and subscribes to its
' ValuesChanges. The control re-raises those values and shows the total in txtHonMontant. Settings
' given before the popup exists are kept in fields and applied at creation. Moving the outermost
' form realigns the popup, and closing the parent form disposes both the popup and this control.
Imports System.Windows.Forms

Public Class ucFraisDiversCharger

    ''' <summary>
    ''' Re-raised unchanged from the popup's ValuesChanges, and the fourth argument is the total
    ''' that frmValuesChanges writes into txtHonMontant.
    ''' </summary>
    Public Event ValuesChanges(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Decimal), ByVal HonTotal As Decimal, ByVal Taxes As List(Of Decimal))

    ''' <summary>
    ''' True between MouseDown and MouseUp on the label, and OnPaint reads it to choose the pushed
    ''' or pressed look.
    ''' </summary>
    Private btnEtatPress As Boolean = False
    Public CurrentLangCode As String = ""
    Public DontReopent As Boolean = False

    Private m_enabled As Boolean = True
    Private m_PolisStatus As Integer = 0
    Private m_Read_Only As Boolean = False
    Private mColors As mEvroren.Colors
    Private mCreatingCalader As Boolean = False
    Private WithEvents mFrm As frmFraisDiversCharger
    Public Mode As e_Mode
    Private mOriginalPos As Point
    Private WithEvents m_parentForm As Form
    Private WithEvents m_TopParentForm As Form

    Public PKCabinet As Integer = 0
    Public PKSuccursale As Integer = 0
    Public PrimeTerme As Decimal = 0

    Private CacherPourcent As Boolean = False

    ''' <summary>
    ''' True only when the popup exists and is visible, which lets ShowHonCharger toggle it closed
    ''' and GotFocused avoid reopening it.
    ''' </summary>
    Private Function CheckCalandarShowed() As Boolean
        Dim tmpFlag As Boolean = False
        If Not IsNothing(mFrm) Then
            If mFrm.Visible = True Then
                tmpFlag = True
            End If
        End If
        Return tmpFlag
    End Function

    ''' <summary>
    ''' Cached in CacherPourcent so InitializeMe can apply it to a popup created later.
    ''' </summary>
    Public WriteOnly Property NoPourcent() As Boolean
        Set(ByVal Value As Boolean)
            If Not IsNothing(mFrm) Then
                mFrm.HidePourcent = Value
            End If
            CacherPourcent = Value
        End Set
    End Property

    Private Sub btnPopupCalendar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPopupCalendar.Click
        Call ShowHonCharger()
    End Sub

    ''' <summary>
    ''' Before the popup exists the value is only stored, and InitializeMe passes it to the
    ''' constructor. Afterwards it goes straight to the popup and the PrimeTerme field is left
    ''' unchanged.
    ''' </summary>
    Public Sub ChangePrimeTerme(ByVal Value As Decimal)
        If IsNothing(mFrm) Then
            PrimeTerme = Value
        Else
            mFrm.PrimeTermValueChanged(Value)
        End If
    End Sub

    ''' <summary>
    ''' Attached to the popup's ValuesChanges in InitializeMe.
    ''' </summary>
    Private Sub frmValuesChanges(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Decimal), ByVal FDTotal As Decimal, ByVal Taxes As List(Of Decimal))
        RaiseEvent ValuesChanges(Pourcent, Montant, Types, FDTotal, Taxes)

        ' Toucher au Read_Only de la textbox pour quelle recharge la couleur adéquate
        Dim tmpEnabled As Boolean = txtHonMontant.Enabled
        ' Setting Read_Only also forwards the value to the popup, so the popup briefly turns
        ' writable and is restored together with the box.
        Dim tmpReadOnly As Boolean = Read_Only
        Read_Only = False
        txtHonMontant.Enabled = True
        txtHonMontant.Value = FDTotal
        txtHonMontant.Enabled = tmpEnabled
        Read_Only = tmpReadOnly
    End Sub

    ''' <summary>
    ''' Focusing the box, by tab for example, moves focus to the button label and opens the popup,
    ''' so the amount comes only from the popup. Nothing happens when the popup already shows.
    ''' </summary>
    Private Sub GotFocused() Handles txtHonMontant.GotFocus
        If Not CheckCalandarShowed() Then
            lblPopupCalendar.Focus()
            Call ShowHonCharger()
        End If
    End Sub

    ''' <summary>
    ''' PKCabinet, PKSuccursale, CurrentLangCode, PrimeTerme and Mode must be set before this runs,
    ''' because they go to the popup's constructor. ShowHonCharger also calls it when no popup
    ''' exists yet.
    ''' </summary>
    Public Sub InitializeMe()
        mFrm = New frmFraisDiversCharger(Me, Me.PKCabinet, Me.PKSuccursale, Me.CurrentLangCode, Me.PrimeTerme, Mode)
        mFrm.HidePourcent = CacherPourcent
        mFrm.PoliceStatus = m_PolisStatus
        mFrm.Read_Only = m_Read_Only
        AddHandler mFrm.ValuesChanges, AddressOf Me.frmValuesChanges
        mFrm.Opacity = 0 'Ca fait donc quand aucun event de gotfocus (via tabulation) l'utilisateur ne voit pas le formulaire
        mFrm.Show(Me)
        mFrm.Visible = False ' Hacher pour quil cree le frame
        mFrm.Opacity = 100
        m_parentForm = Me.ParentForm
        ' Walks the ParentForm chain to the outermost form so its Move event, hooked through
        ' WithEvents, can realign the popup.
        m_TopParentForm = Me.ParentForm
        If Not IsNothing(m_TopParentForm) Then
            Do While Not IsNothing(m_TopParentForm.ParentForm)
                m_TopParentForm = m_TopParentForm.ParentForm
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Refresh repaints through OnPaint with the pressed state.
    ''' </summary>
    Private Sub lblPopupCalendar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblPopupCalendar.MouseDown
        btnEtatPress = True
        Refresh()
    End Sub

    Private Sub lblPopupCalendar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblPopupCalendar.MouseUp
        btnEtatPress = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Does nothing until the popup has been created by InitializeMe or a first opening.
    ''' </summary>
    Public Sub LoadFrais(ByVal FKCabinet As Integer, ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal DateDebu As String, ByVal DateFin As String)
        If Not IsNothing(mFrm) Then
            mFrm.LoadFrais(FKCabinet, FKFicheClient, FKPolice, DateDebu, DateFin)
        End If
    End Sub

    ''' <summary>
    ''' Draws over the label's bounds as a combo drop-down button, with the visual-style renderer
    ''' when supported and the classic ControlPaint look otherwise. A disabled label is always drawn
    ''' normal.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim rect As Rectangle = New Rectangle(lblPopupCalendar.Left, lblPopupCalendar.Top, lblPopupCalendar.Width, lblPopupCalendar.Height)

        If Not ComboBoxRenderer.IsSupported Then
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
    ''' Toggles the popup, hiding it when visible and otherwise creating or reshowing it. It stays
    ''' at opacity 0 until it is placed below the control. Example: control origin on screen
    ''' (300,200) and height 22 gives Left 300 and Top 224.
    ''' </summary>
    Private Sub ShowHonCharger()
        ' Me.Enabled reads the cached m_enabled. DontReopent blocks closing through this path as
        ' well as opening.
        If Me.Enabled AndAlso Not DontReopent Then
            If CheckCalandarShowed() Then
                mFrm.Visible = False
            Else
                mOriginalPos = PointToScreen(New Point(0, 0))
                mCreatingCalader = True
                If IsNothing(mFrm) Then
                    InitializeMe()
                    mFrm.Opacity = 0
                    mFrm.Visible = True
                Else
                    mFrm.Opacity = 0
                    mFrm.Visible = True
                    ' Only a reused popup gets its number box selected.
                    mFrm.SelectNumBox()
                End If

                With mFrm
                    .PointToClient(mOriginalPos)
                    .Top = mOriginalPos.Y + Me.Height + 2
                    .Left = mOriginalPos.X
                    .Opacity = 100
                End With
                mCreatingCalader = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The getter returns the cached flag, and the setter enables or disables both the label and
    ''' the amount box.
    ''' </summary>
    Public Property Enabled() As Boolean
        Set(ByVal value As Boolean)
            m_enabled = value
            lblPopupCalendar.Enabled = value
            txtHonMontant.Enabled = value
        End Set
        Get
            Return m_enabled
        End Get
    End Property

    ''' <summary>
    ''' The getter reads from the popup, so it returns 0 before the popup exists even though the
    ''' setter keeps the value in m_PolisStatus for InitializeMe.
    ''' </summary>
    Public Property PoliceStatus() As Integer
        Set(ByVal Value As Integer)
            m_PolisStatus = Value
            If Not IsNothing(mFrm) Then mFrm.PoliceStatus = Value
        End Set
        Get
            If Not mFrm Is Nothing Then
                Return mFrm.PoliceStatus
            Else
                Return 0
            End If

        End Get
    End Property

    ''' <summary>
    ''' The value is cached for a popup created later and forwarded to an existing one.
    ''' </summary>
    Public Property Read_Only() As Boolean
        Set(ByVal Value As Boolean)
            m_Read_Only = Value
            If Not IsNothing(mFrm) Then mFrm.Read_Only = Value
        End Set
        Get
            Return m_Read_Only
        End Get
    End Property

    ''' <summary>
    ''' Only hides the popup, so the next ShowHonCharger reuses the same instance.
    ''' </summary>
    Public Shadows Sub HideForm()
        If Not mFrm Is Nothing Then mFrm.Hide()
    End Sub

    ''' <summary>
    ''' The popup's NoMoreFocus event hides it.
    ''' </summary>
    Private Sub mFrm_NoMoreFocus() Handles mFrm.NoMoreFocus
        mFrm.Visible = False
    End Sub

    ''' <summary>
    ''' Closing the immediate parent form closes and disposes the popup, detaches this handler and
    ''' disposes the control itself.
    ''' </summary>
    Private Sub m_parentForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles m_parentForm.FormClosing
        If Not mFrm Is Nothing Then
            mFrm.Close()
            mFrm.Dispose()
        End If
        RemoveHandler m_parentForm.FormClosing, AddressOf m_parentForm_FormClosing
        m_parentForm = Nothing
        Me.Dispose()
    End Sub

    Private Sub m_TopParentForm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TopParentForm.Move
        AlignDropDown()
    End Sub

    ''' <summary>
    ''' Applies the same placement as ShowHonCharger, left aligned and 2 pixels below the control's
    ''' bottom edge, and only while the popup is visible.
    ''' </summary>
    Public Sub AlignDropDown()
        If Not mFrm Is Nothing Then
            If mFrm.Visible Then
                With mFrm
                    mOriginalPos = PointToScreen(New Point(0, 0))

                    .PointToClient(mOriginalPos)
                    .Left = mOriginalPos.X
                    .Top = mOriginalPos.Y + Me.Height + 2
                    .Opacity = 100
                End With
            End If
        End If
    End Sub

    Private Sub ucFraisDiversCharger_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Dim AA As Integer = 0
    End Sub
End Class
