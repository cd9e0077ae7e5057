''' <summary>
''' Shows a list of emails as pairs of type labels and clickable addresses, and edits them in a
''' popup frmEmails form. SetData splits the packed data string into entries, creates or reuses one
''' Label and LinkLabel per entry, looks up each type's description in the Types table, then lays
''' the pairs out left to right and hides any pair that would overflow. The popup is created lazily
''' by ShowEmails or InitialiseMe and sits just below the control. A timer hides it when the control
''' moves on screen, and losing focus or clicking the drop-down button hides it too. Edits come back
''' through frmValuesChanges, which raises ValuesChanges and reloads the display, while GetData asks
''' the form to push its current values into m_Data before returning it.
''' </summary>
Public Class ucEmails

    Public Event ValuesChanges(pData As String)

    Private btnEtatPress As Boolean = False
    Public CurrentLangCode As String = String.Empty
    Public DontReopent As Boolean = False
    Private InternalDataChange As Boolean = False
    ''' <summary>
    ''' Holds the controls in pairs: the type Label at even index i - 1 and its address LinkLabel at
    ''' odd index i, so the count stays even.
    ''' </summary>
    Private ListOfLabel As New List(Of Control)
    Private m_CodeLang As String = "FR"
    Public m_Data As String = String.Empty
    Private m_enabled As Boolean = True

    Private m_Read_Only As Boolean = False


    Private mColors As mEvroren.Colors
    ''' <summary>
    ''' Set while ShowEmails creates or reopens the form, so frm_LostFocus does not hide a form that
    ''' is still being placed.
    ''' </summary>
    Private mCreatingForm As Boolean = False
    Private WithEvents mFrm As frmEmails
    Public Mode As e_Mode

    ''' <summary>
    ''' Screen position of the control's top-left corner when the form was opened, compared by the
    ''' timer each second.
    ''' </summary>
    Private mOriginalPos As Point
    Public PKCabinet As Integer = 0
    Public PKSuccursale As Integer = 0
    ''' <summary>
    ''' True while SetData rebuilds the controls, so the SizeChanged events they raise do not
    ''' trigger a layout on each change.
    ''' </summary>
    Private SettingData As Boolean = False
    ''' <summary>
    ''' Rows of email type codes, loaded on Load and searched by SetData for the description in the
    ''' current language.
    ''' </summary>
    Private Types As cEvrorenDataTable


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.mTimerCheckMove.Interval = 1000

    End Sub

    ' checks to see if the form is visible on screen
    Private Function CheckFormShowed() As Boolean
        Dim bFormShowed As Boolean = False

        If Not IsNothing(mFrm) Then
            If mFrm.Visible = True Then
                bFormShowed = True
            End If
        End If

        Return bFormShowed
    End Function

    ' Returns the emails in a string format
    Public Function GetData() As String
        ' When the form exists, UpdateParentData runs so m_Data holds its values before it is
        ' returned.
        If Not mFrm Is Nothing Then
            ' Without this call, edits still in the form would not be in the returned string.
            mFrm.UpdateParentData()
        End If

        Return m_Data
    End Function

    ' Changes the backcolor of the textbox control
    Private Sub BackgroundColor(ByVal NewColor As Color)
        txtbackground.BackColor = NewColor
    End Sub

    ' Shows the calendar of email
    Private Sub btnPopupCalendar_Click(sender As Object, e As EventArgs) Handles lblPopupCalendar.Click
        lblPopupCalendar.Focus()

        If CheckFormShowed() = True Then
            ' Hiding comes before the data update, so the same click closes the popup and saves
            ' its values.
            mFrm.Visible = False

            ' Updates parent data
            mFrm.UpdateParentData()
        Else ' Shows form
            ShowEmails()
        End If
    End Sub

    ' Shows email calendar on textbox got focus
    Private Sub EvrorenTextbox1_GotFocus() Handles txtbackground.GotFocus
        If Not m_Read_Only Then
            ShowEmails()
            ' Focus goes to the first cell of the form's grid, so typing starts in the form rather
            ' than the textbox.
            If Not IsNothing(mFrm) Then mFrm.SetFocus1Cell()
        End If
    End Sub

    ' Hides form if we lost focus from the new position form.
    Private Sub frm_LostFocus(sender As Object, e As EventArgs) Handles mFrm.LostAllFocus
        lblPopupCalendar.Focus()

        If CheckFormShowed() = True Then
            ' The form is kept open if focus is still on it, it is still being created, or the
            ' user went back to the textbox.
            If mFrm.Focused = True Or mCreatingForm = True Or txtbackground.Focused = True Then
                Exit Sub
            End If

            mFrm.Visible = False

            ' Updates parent data
            mFrm.UpdateParentData()
        End If
    End Sub

    Private Sub frmValuesChanges(pData As String)
        ' Marks the change as coming from the form for as long as SetData runs.
        InternalDataChange = True

        RaiseEvent ValuesChanges(pData)

        ' Passing through the one-argument SetData also refreshes the form's grid with the same
        ' string.
        SetData(pData)

        InternalDataChange = False
    End Sub

    Private Sub HideOver()
        ' Only show links we seen between buttons
        Dim i As Integer = 0
        ' Walks the list two at a time, checking each address and hiding or showing it together
        ' with its type label.
        While i <= ListOfLabel.Count - 1
            ' A pair is hidden when the address's right edge plus a 20-pixel margin passes the
            ' control width; for example, Left 180 and Width 90 give 290, so in a 280-wide control
            ' both controls are hidden.
            If ListOfLabel.Item(i + 1).Left + ListOfLabel.Item(i + 1).Width + 20 > Width Then
                ListOfLabel.Item(i + 1).Visible = False
                ListOfLabel.Item(i).Visible = False
            Else
                ListOfLabel.Item(i + 1).Visible = True
                ListOfLabel.Item(i + 1).BringToFront()
                ListOfLabel.Item(i + 1).TabStop = False
                ListOfLabel.Item(i).Visible = True
                ListOfLabel.Item(i).BringToFront()
            End If
            i += 2
        End While

        ' If all the controls are hidden
        If ListOfLabel.Any() AndAlso Not ListOfLabel.Any(Function(item) item.Visible) Then
            txtbackground.Text = "..."
            ' With nothing visible, the full data string is offered as the textbox tooltip.
            ttEmail.SetToolTip(txtbackground, m_Data)
            txtbackground.ReadOnly = True
        Else
            ' Only undoes the "..." state if it was set, so other textbox text is left alone.
            If txtbackground.Text = "..." Then
                txtbackground.Text = String.Empty
                txtbackground.ReadOnly = False
            End If
            ttEmail.SetToolTip(txtbackground, String.Empty)
        End If
    End Sub

    ' Delete form, reinitialise with the data
    Public Sub InitialiseMe()
        ' Disposing of the form, because there is new calendar structure
        If Not mFrm Is Nothing Then
            ' The old form is closed and disposed first, so no handlers or windows stay alive from
            ' the earlier instance.
            mFrm.Close()
            mFrm.Dispose()
            mFrm = Nothing
        End If

        ' mFrm is already Nothing here, so GetData just returns m_Data without asking a form.
        mFrm = New frmEmails(Me, GetData(), m_CodeLang, m_Read_Only)
        AddHandler mFrm.ValuesChanges, AddressOf frmValuesChanges
        ' Showing at opacity 0 and then hiding creates the form's window without it flashing on
        ' screen.
        mFrm.Opacity = 0
        mFrm.Show(Me)
        mFrm.Visible = False
        mFrm.Opacity = 100
    End Sub

    Private Sub lblEmail_Click(sender As Object, e As EventArgs)
        ShowEmails()
        mFrm.SetFocus1Cell()
    End Sub

    Private Sub lblEmail_LinkClicked(sender As Object, e As EventArgs)
        txtbackground.Focus()

        ' The name of the label
        Dim LinkLabelName As String = CType(sender, Label).Name
        ' correspond to the linklabel name
        LinkLabelName = LinkLabelName.Replace("labelAutoLink1", "labelAutoLink")

        Try
            ' I try to put the linklabel content inside the Clibord
            Dim Value As String = CType(Controls(LinkLabelName), LinkLabel).Text

            ' Blank addresses are never put on the clipboard; a missing control or a clipboard
            ' failure is ignored by the Catch below.
            If Not Value.Trim = String.Empty Then
                Clipboard.SetText(Value)
            End If
        Catch ex As Exception
            ' Do nothing
        End Try
    End Sub

    Private Sub lblEmail_SizeChanged(sender As Object, e As EventArgs)
        If Not SettingData Then
            'Setting control position.
            Dim i As Integer = 0

            ' Places each control right after the one before it in list order, with the whole
            ' chain starting from the first label.
            While i <= ListOfLabel.Count - 2
                ' autolink after 1 label ?
                ListOfLabel.Item(i + 1).Left = ListOfLabel.Item(i).Left + ListOfLabel.Item(i).Width

                ' An even index is a type label, so its address follows 5 pixels after it; an odd
                ' index is an address, so the next type follows 10 pixels after it. For example, a
                ' label at Left 3 with Width 40 puts its address at 48, and an address 100 wide
                ' then puts the next label at 158.
                If i Mod 2 = 0 Then
                    ' Add Link 1
                    ListOfLabel.Item(i + 1).Left = ListOfLabel.Item(i + 1).Left + 5
                Else
                    'Add Link 2
                    ListOfLabel.Item(i + 1).Left = ListOfLabel.Item(i + 1).Left + 10
                End If

                i += 1
            End While

            'Hide the labels that go past the edge.
            HideOver()
        End If
    End Sub

    ' Changes state of image to pressed
    Private Sub lblPopupCalendar_MouseDown(sender As Object, e As MouseEventArgs) Handles lblPopupCalendar.MouseDown
        btnEtatPress = True
        ' Repaints at once so OnPaint draws the button in its pressed state.
        Refresh()

    End Sub

    ' Changes state of image to unpressed
    Private Sub lblPopupCalendar_MouseUp(sender As Object, e As MouseEventArgs) Handles lblPopupCalendar.MouseUp
        btnEtatPress = False
        Refresh()
    End Sub

    Private Sub llblEmail_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        If m_Read_Only Then
            ' In read-only mode, clicking an address opens the default mail handler through a
            ' mailto link; otherwise it opens the editor form.
            Process.Start("mailto:" & CType(sender, LinkLabel).Text)    'http://technet.microsoft.com/fr-fr/library/bb490711.aspx
        Else
            ShowEmails()
        End If
    End Sub

    Private Sub ucEmails_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If Not IsNothing(mFrm) Then
            If (mFrm.Disposing = False And mFrm.IsDisposed = False) Then
                RemoveHandler mFrm.ValuesChanges, AddressOf frmValuesChanges
                mFrm.Dispose()
                mFrm.DisposeInternal()
            End If
            mFrm = Nothing
        End If

        ' Runs backward so each RemoveAt does not shift the indices still to be visited.
        For i As Integer = ListOfLabel.Count - 1 To 0 Step -1
            If TypeOf ListOfLabel.Item(i) Is LinkLabel Then
                RemoveHandler DirectCast(ListOfLabel.Item(i), LinkLabel).LinkClicked, AddressOf llblEmail_LinkClicked
            End If

            If TypeOf ListOfLabel.Item(i) Is Label Then
                ' Both a Label and a LinkLabel match TypeOf ... Is Label, so this check runs for
                ' every entry.
                RemoveHandler ListOfLabel.Item(i).Click, AddressOf lblEmail_LinkClicked
            End If

            If Not IsNothing(ListOfLabel.Item(i)) Then
                If (ListOfLabel.Item(i).Disposing = False And ListOfLabel.Item(i).IsDisposed = False) Then
                    ListOfLabel.Item(i).Dispose()
                End If
                ListOfLabel.Item(i) = Nothing
            End If
            ListOfLabel.RemoveAt(i)
        Next
    End Sub

    Private Sub me_gotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        BackgroundColor(mEvroren.g_DisplayColors.SelectedColor)
    End Sub

    Private Sub mfrm_visiblechange(sender As Object, e As EventArgs) Handles mFrm.VisibleChanged
        If mFrm.Visible Then
            BackgroundColor(mEvroren.g_DisplayColors.SelectedColor)
        Else
            BackgroundColor(SystemColors.Window)
        End If
    End Sub

    Private Sub MyTimerTick() Handles mTimerCheckMove.Tick
        If Not IsNothing(Me) Then

            If Not (Me.Disposing Or Me.IsDisposed) Then
                ' A point of (0, 0) counts as not set, so nothing is compared before ShowEmails
                ' records a position.
                If Not mOriginalPos = Nothing Then
                    If Not mOriginalPos = Me.PointToScreen(New Point(0, 0)) Then
                        ' After the control moves, for example when its parent window is dragged
                        ' or scrolled, the popup is hidden rather than left floating, and checks
                        ' stop until the next ShowEmails.
                        If Not mFrm Is Nothing Then mFrm.Visible = False
                        If Not IsNothing(mTimerCheckMove) Then
                            mTimerCheckMove.Stop()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Change 22/02/2011 - newicon ucEmails
        MyBase.OnPaint(e)

        ' Only if the ComboBoxRenderer class is not
        ' supported do we attempt to
        ' draw the combo button manually.
        Dim buttonRectangle As Rectangle = New Rectangle(lblPopupCalendar.Left, lblPopupCalendar.Top, lblPopupCalendar.Width, lblPopupCalendar.Height)

        ' Without visual styles, the classic ControlPaint button is drawn instead.
        If Not ComboBoxRenderer.IsSupported Then
            If lblPopupCalendar.Enabled Then
                ' btnEtatPress is set by MouseDown and cleared by MouseUp, so the pressed look
                ' lasts only while the button is held.
                If btnEtatPress Then
                    ControlPaint.DrawComboButton(e.Graphics, buttonRectangle, ButtonState.Pushed)
                Else
                    ControlPaint.DrawComboButton(e.Graphics, buttonRectangle, ButtonState.Normal)
                End If
            Else
                ControlPaint.DrawComboButton(e.Graphics, buttonRectangle, ButtonState.Normal)
            End If
            Return
        End If

        ' A ComboBoxRenderer class exists
        ' so we will use it to draw the combo button.
        If lblPopupCalendar.Enabled Then
            If btnEtatPress Then
                ComboBoxRenderer.DrawDropDownButton(e.Graphics, buttonRectangle, VisualStyles.ComboBoxState.Pressed)
            Else
                ComboBoxRenderer.DrawDropDownButton(e.Graphics, buttonRectangle, VisualStyles.ComboBoxState.Normal)
            End If
        Else
            ComboBoxRenderer.DrawDropDownButton(e.Graphics, buttonRectangle, VisualStyles.ComboBoxState.Normal)
        End If

    End Sub

    ' Modify the language of the current calendar
    Public Sub SetCodeLangCourrante(ByVal value As String, ByVal idNewLangue As Integer)
        ' The code picks the Desc column read by SetData, so labels already shown keep their old
        ' language until the next SetData.
        m_CodeLang = value

        If Not IsNothing(mFrm) Then
            'Modify the language of the current calendar
            mFrm.CodeLangCourrante = m_CodeLang
            'Updatte the calendar
            mFrm.ChangerLangue(idNewLangue)
        End If
    End Sub

    Public Sub SetData(ByVal value As String)
        SetData(value, True)
    End Sub

    ' Summary:
    '     Retrieves and sets information about the emails
    '
    ' Parameters:
    '   value: A branch of information about the emails
    Public Sub SetData(ByVal value As String, ByVal forceEmailRefresh As Boolean)
        ' Entries are split on "|||||", and within each entry the type code comes before "\\\\\"
        ' and the address after it. An empty string still gives one entry, so one pair of controls
        ' always exists, with both texts blank.
        m_Data = value
        ' 0 means email, 1 means type

        Dim AllEmails As String() = Split(value, "|||||")
        Dim anEmail() As String
        ' i points at the LinkLabel of the current pair and goes up by 2 per entry, so entries 1,
        ' 2 and 3 use indices 0/1, 2/3 and 4/5.
        Dim i As Integer = 1

        SettingData = True

        For Each element As String In AllEmails
            anEmail = Split(element, "\\\\\")

            ' Controls already in the list are reused; a new pair is created only when the list is
            ' too short for this entry.
            If ListOfLabel.Count < i + 1 Then
                ' Creating the variable.
                Dim lblEmail As New Label
                ' Adding the control.
                Me.Controls.Add(lblEmail)
                ' Setting size and name
                lblEmail.Location = New System.Drawing.Point(3, 4)
                ' The "1" prefix is what lblEmail_LinkClicked removes to find the paired
                ' LinkLabel.
                lblEmail.Name = "labelAutoLink1" & i
                lblEmail.AutoSize = True
                ' Binding to the textbox's BackColor makes the labels follow the focus highlight
                ' set by BackgroundColor.
                lblEmail.DataBindings.Add("BackColor", txtbackground, "BackColor")
                lblEmail.Visible = False

                'Set Handler.
                AddHandler lblEmail.Click, AddressOf Me.lblEmail_LinkClicked
                AddHandler lblEmail.SizeChanged, AddressOf Me.lblEmail_SizeChanged

                'Set front
                lblEmail.BringToFront()

                ' set always invisible
                lblEmail.TabStop = False

                ListOfLabel.Add(lblEmail)

                ' Creating the variable.
                Dim lblEmailValue As New LinkLabel
                ' Adding the control.
                Me.Controls.Add(lblEmailValue)
                ' Setting size and name
                lblEmailValue.Location = New System.Drawing.Point(3, 4)
                lblEmailValue.Visible = False
                lblEmailValue.AutoSize = True
                lblEmailValue.TabStop = False
                lblEmailValue.DataBindings.Add("BackColor", txtbackground, "BackColor")
                lblEmailValue.Name = "labelAutoLink" & i
                lblEmailValue.BringToFront()
                ' Setting the handler
                AddHandler lblEmailValue.LinkClicked, AddressOf Me.llblEmail_LinkClicked
                AddHandler lblEmailValue.SizeChanged, AddressOf Me.lblEmail_SizeChanged

                ' Keep track of the link
                ListOfLabel.Add(lblEmailValue)
            End If

            ' Entries that do not split into exactly two parts show blank type and address.
            If anEmail.Length = 2 Then
                If Not anEmail(0) = "" Then
                    ' Single quotes are doubled to escape them in the DataTable filter, and the
                    ' first match's column is chosen by language, for example "DescFR".
                    DirectCast(ListOfLabel.Item(i - 1), Label).Text = Types.Select("Code = '" + anEmail(0).Replace("'", "''") + "'")(0)("Desc" & m_CodeLang).ToString
                Else
                    DirectCast(ListOfLabel.Item(i - 1), Label).Text = String.Empty
                End If

                DirectCast(ListOfLabel.Item(i), LinkLabel).Text = anEmail(1)
            Else
                DirectCast(ListOfLabel.Item(i - 1), Label).Text = String.Empty
                DirectCast(ListOfLabel.Item(i), LinkLabel).Text = String.Empty
            End If

            i += 2
        Next

        'Reduce list number of control
        If i - 2 < ListOfLabel.Count Then

            For j As Integer = i - 3 To ListOfLabel.Count - 1

                ' Removing the add address item
                Dim ctrlRemove As Control = ListOfLabel.Item(i - 3)

                ' remove handler and dispose
                If TypeOf ctrlRemove Is LinkLabel Then
                    RemoveHandler DirectCast(ctrlRemove, LinkLabel).LinkClicked, AddressOf llblEmail_LinkClicked
                End If

                If TypeOf ctrlRemove Is Label Then
                    RemoveHandler DirectCast(ctrlRemove, Label).Click, AddressOf lblEmail_LinkClicked
                End If

                Me.Controls.Remove(ctrlRemove)
                ctrlRemove.Dispose()
                ctrlRemove = Nothing

                ListOfLabel.RemoveAt(i - 3)
            Next
        End If

        SettingData = False

        ' Runs the layout once after all texts are set, since SettingData blocked it during the
        ' loop.
        lblEmail_SizeChanged(Nothing, New EventArgs)

        If Not IsNothing(mFrm) Then
            ' frmValuesChanges passes true because the form's grid must match the new value.
            If forceEmailRefresh Then
                mFrm.RefresDataTableAndGridValue(value)
            End If
        End If
    End Sub

    Public Sub SetRead_Only(ByVal value As Boolean)
        m_Read_Only = value

        If Not IsNothing(mFrm) Then
            mFrm.Read_Only = value
        End If
    End Sub

    Private Sub ShowEmails()
        ' Disabled or DontReopent controls never open the form.
        If Not Me.Enabled Then
            Exit Sub
        End If

        If DontReopent Then
            Exit Sub
        End If

        If CheckFormShowed() = False Then

            ' The screen position is saved before the form is shown, so the timer can detect a
            ' later move.
            mOriginalPos = Me.PointToScreen(New Point(0, 0))
            mTimerCheckMove.Start()

            mCreatingForm = True

            If IsNothing(mFrm) Then
                ' The form is given the current m_Data directly; unlike InitialiseMe, GetData is
                ' not used here.
                mFrm = New frmEmails(Me, m_Data, m_CodeLang, m_Read_Only)

                ' show bottom or not the "add new email linklabel"
                mFrm.ssBotomVisible = False

                mFrm.Opacity = 0
                mFrm.Show(Me)

                AddHandler mFrm.ValuesChanges, AddressOf frmValuesChanges

            Else
                mFrm.Opacity = 0
                mFrm.Visible = True
            End If


            With mFrm
                .PointToClient(mOriginalPos)

                ' align right case
                If Me.AlignFormRight Then
                    ' Right alignment lines up the right edges; for example, X 200 with control
                    ' width 150 and form width 300 gives Left 50.
                    .Left = mOriginalPos.X + Me.Width - .Width
                Else
                    .Left = mOriginalPos.X
                End If

                ' The form opens 2 pixels below the control's bottom edge.
                .Top = mOriginalPos.Y + Me.Height + 2

                .Opacity = 100
            End With

            ' put the var back to false
            mCreatingForm = False
        End If
    End Sub

    Private Sub ucEmails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not IsNothing(mEvroren.G_DBConnection) Then
            ' Without a database connection Types stays Nothing, and SetData can only fill entries
            ' that have an empty type code.
            Types = mEvroren.G_DBConnection.GetDataTable("Select * from EvrorenPublic.CodeNonCSIO where Groupe = 'TypeEmail'", False)
        End If
    End Sub

    ''' <summary>
    ''' When True, ShowEmails aligns the popup's right edge with the control's right edge instead of
    ''' its left edge.
    ''' </summary>
    Public Property AlignFormRight As Boolean = False
End Class
