' A user control that shows one phone number in a text box and opens a frmPhoneClient drop-down of
' the client's numbers just below itself. ShowNumber creates the drop-down on first use at zero
' opacity and owned by this control. AlignDropDown then places it and makes it opaque, and later
' opens only make it visible again. The drop-down reports the chosen number through PhoneChange,
' which rewrites the text box and enables the call and SMS buttons. Call and SMS requests, from
' either the buttons or the drop-down, are re-raised as CallNumber and ShowSMSConvo.
Imports System.Windows.Forms
Imports BelmeRen.Windows

Public Class ucPhoneCB
    Public Event CallNumber(ByVal Number As String)
    Public Event ShowSMSConvo(ByVal Number As String)
    Public Event PhoneSearchStarted(ByVal Letter As String)

    Private MainNumber As String
    Private CanEdit As Boolean = False
    Private PKClient As Integer = 0
    Private mOriginalPos As Point
    Private WithEvents mfrm As frmPhoneClient
    Private m_user As cEmployee
    ''' <summary>
    ''' Starts at 1000 so that, until a number has been shown, the text is shorter than this and a
    ''' click selects all of it.
    ''' </summary>
    Private NumberLength As Integer = 1000

    Public WriteOnly Property IsInEditMode As Boolean
        Set(value As Boolean)
            CanEdit = value
            If Not mfrm Is Nothing Then mfrm.IsEditable = CanEdit
            ChangeImage()
        End Set
    End Property

    ''' <summary>
    ''' Client PK
    ''' </summary>
    Public WriteOnly Property SetClient As Integer
        Set(value As Integer)
            ' An existing drop-down that already had a client (PKClient > 0) is switched, and a
            ' first client goes through updateNewClient. With no drop-down yet, only PKClient is
            ' kept, and ShowNumber passes it to the constructor.
            If Not mfrm Is Nothing AndAlso PKClient > 0 Then
                PKClient = value
                mfrm.SwitchClient(value)
            Else
                PKClient = value
                If Not mfrm Is Nothing Then mfrm.updateNewClient(value)
            End If
        End Set
    End Property

    Public WriteOnly Property SetUser As cEmployee
        Set(value As cEmployee)
            m_user = value
        End Set
    End Property

    Private WithEvents m_parent As Form

    Private WithEvents m_TopParent As Form

    ''' <summary>The hosting form, whose closing closes the numbers' drop-down (as ucEmailCB does).</summary>
    Private Sub ucPhoneCB_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_parent = Me.ParentForm
    End Sub

    ''' <summary>
    ''' m_TopParent is the outermost form found by getParentForm, so the open drop-down follows when
    ''' that window moves.
    ''' </summary>
    Private Sub m_TopParent_Move(sender As Object, e As EventArgs) Handles m_TopParent.Move
        AlignDropDown()
    End Sub

    Private Sub m_parent_FormClosing(sender As Object, e As FormClosingEventArgs) Handles m_parent.FormClosing
        If Not mfrm Is Nothing Then
            mfrm.Close()
            mfrm.Dispose()
        End If
        m_parent = Nothing
        Me.Dispose()
    End Sub

    Private Sub getParentForm()
        m_TopParent = Me.ParentForm

        ' Climbs the ParentForm chain, for example from an MDI child to its container, so moves of
        ' the outermost window are caught.
        While m_TopParent.ParentForm IsNot Nothing
            m_TopParent = m_TopParent.ParentForm
        End While
    End Sub

    Public Sub removeParent()
        ' Stops move tracking while the drop-down is hidden; getParentForm sets it again on the
        ' next open.
        m_TopParent = Nothing
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call if needed

    End Sub

    Public Sub ChangeImage()
        If CanEdit Then
            btEdit.Image = My.Resources.Edit_16
        Else
            btEdit.Image = My.Resources.Down
        End If
    End Sub

    ''' <summary>
    ''' Opens the drop-down, creating it if needed, and hides it at once, so that it exists before
    ''' LoadMainNumber is called.
    ''' </summary>
    Public Sub LoadPhoneForm()
        ShowNumber()
        mfrm.Visible = False
        mfrm.LoadMainNumber()
    End Sub

    Public Sub AlignDropDown()
        If Not mfrm Is Nothing AndAlso mfrm.Visible Then
            With mfrm
                ' For example, a control at screen point (300, 200) with a height of 24 puts the
                ' drop-down at (300, 226). It was shown at zero opacity and becomes visible only
                ' here, once it is positioned.
                mOriginalPos = Me.PointToScreen(New Point(0, 0))
                .PointToClient(mOriginalPos)
                .Left = mOriginalPos.X
                .Top = mOriginalPos.Y + Me.Height + 2
                .Opacity = 100
            End With
        End If
    End Sub

    ''' <summary>
    ''' Before the drop-down is first opened there are no numbers, so an empty list is returned.
    ''' </summary>
    Public Function GetNumberList() As Generic.List(Of String)
        If Not mfrm Is Nothing Then
            Return mfrm.listOfNumber
        Else
            Return New Generic.List(Of String)
        End If
    End Function

    Private Function CheckFormShowed() As Boolean
        CheckFormShowed = False

        If Not IsNothing(mfrm) Then
            If mfrm.Visible Then CheckFormShowed = True
        End If

    End Function

    Private Sub btEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEdit.Click
        If CheckFormShowed() Then
            mfrm.Visible = False
            removeParent()
        Else
            ShowNumber()
        End If
    End Sub

    Private Sub ShowNumber()
        ' Does nothing while the control is disabled or the drop-down is already open.
        If Me.Enabled AndAlso Not CheckFormShowed() Then
            If IsNothing(mfrm) Then
                mfrm = New frmPhoneClient(m_user, PKClient)
                ' Edit mode reaches the dropdown here, when it is created, and in IsInEditMode.
                mfrm.IsEditable = CanEdit
                mfrm.ssBotomVisible = False
                mfrm.Opacity = 0
                mfrm.Show(Me)
                ' The parent form must be a EvrorenForm or this cast throws.
                mfrm.BackColor = CType(Me.ParentForm, EvrorenForm).DarkBackColor
                AddHandler mfrm.PhoneChange, AddressOf PhoneTextChanged
                AddHandler mfrm.CallNumber, AddressOf ClickToCall
                AddHandler mfrm.StartSMSChat, AddressOf SMSConvo
            Else
                mfrm.Opacity = 0
                mfrm.Visible = True
            End If

            getParentForm()

            AlignDropDown()
        End If
    End Sub

    Private Sub PhoneTextChanged(ByVal PhoneNumber As String, ByVal TypePhoneText As String, ByVal Poste As String, ByVal CanCall As Boolean, ByVal CanSMS As Boolean)
        Dim Number As String
        ' Numbers of 10 or more characters are formatted, and shorter ones are shown as typed.
        If PhoneNumber.Length >= 10 Then
            Number = PhoneNumber.FormatedPhoneNumber
        Else
            Number = PhoneNumber
        End If
        NumberLength = Number.Length + Poste.Length

        txtPhoneNumber.Text = TypePhoneText & Number & Poste
        ' The call and SMS buttons use this form of the number, not the displayed text.
        MainNumber = PhoneNumber.PhoneNumber()
        btClick2CallTel.Enabled = CanCall
        btSMSTel.Enabled = CanSMS

    End Sub

    Private Sub btSMSTel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSMSTel.Click
        SMSConvo(MainNumber)
    End Sub

    Private Sub btClick2CallTel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClick2CallTel.Click
        ClickToCall(MainNumber)
    End Sub

    Private Sub ClickToCall(ByVal PhoneNumber As String)
        RaiseEvent CallNumber(PhoneNumber)
    End Sub

    Private Sub SMSConvo(ByVal PhoneNumber As String)
        RaiseEvent ShowSMSConvo(PhoneNumber)
    End Sub

    ''' <summary>
    ''' Losing focus hides the drop-down the same way a second click on btEdit does.
    ''' </summary>
    Private Sub mFrm_NoMoreFocused() Handles mfrm.NoMoreFocused
        If CheckFormShowed() Then
            mfrm.Visible = False
            removeParent()
        End If
    End Sub

    ''' <summary>
    ''' Hides the drop-down and stops move tracking before saving. Nothing is saved if the drop-down
    ''' was never created.
    ''' </summary>
    Public Sub SaveNumbers()
        If Not mfrm Is Nothing Then
            mfrm.Visible = False
            removeParent()
            mfrm.SavePhone()
        End If
    End Sub

    Private Sub txtPhoneNumber_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPhoneNumber.MouseClick
        ' The text is prefix, number and extension, so this selects only the last NumberLength
        ' characters. For example, text of 18 characters with NumberLength 12 gives Select(6, 12),
        ' which leaves out a 6-character prefix.
        If txtPhoneNumber.Text.Length > NumberLength Then
            txtPhoneNumber.Select(txtPhoneNumber.Text.Length - NumberLength, NumberLength)
        Else
            txtPhoneNumber.SelectAll()
        End If
    End Sub

End Class
