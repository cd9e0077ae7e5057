''' <summary>
''' Shows a client's or a property's email addresses as a row of type labels and clickable link
''' labels, with a drop-down editor window (frmEMail) that opens just below the control. The Client,
''' FKProp and TypeFace setters store their keys and pass them on to the window if it exists.
''' LoadEmailMain and the window's EmailChange event both send address lists to emailTextChanged,
''' which rebuilds the labels through Addlabel. In Read_Only mode, clicks open the cbEmails list
''' (filled by LoadCB) or send mail; otherwise they open the drop-down. User must be set before any
''' label loading, and the drop-down follows the outermost form's Move events while it is open.
''' </summary>
Public Class ucEmailCB


    ''' <summary>
    ''' Pressed look of the drop-down button drawn by OnPaint; MouseDown sets it and MouseUp clears
    ''' it.
    ''' </summary>
    Private btnEtatPress As Boolean = False
    ''' <summary>
    ''' Created on the first ShowEmails and then reused by toggling Visible; LoadEmailMain releases
    ''' it unless LoadEmailForm set m_loadForm.
    ''' </summary>
    Private WithEvents mFrm As frmEMail


    Private m_fkClient As Integer = 0
    Private m_fkFace As Integer = 0
    Private m_TypeFace As e_TypeFace = e_TypeFace.Aucun
    Private m_user As cEmployee

    Private mOriginalPos As System.Drawing.Point
    ''' <summary>
    ''' Labels this control generated, in the order they were added: normally a type Label then its
    ''' LinkLabel. hasAddress and lblEmail_SizeChanged depend on that pairing.
    ''' </summary>
    Private ListOfLabel As New List(Of Control)
    Private m_loadForm As Boolean = False

    Private WithEvents m_parent As Windows.Forms.Form
    ''' <summary>
    ''' Outermost form, tracked only while the drop-down is open so its Move event can realign the
    ''' window; removeParent clears it whenever the window is hidden.
    ''' </summary>
    Private WithEvents m_TopParent As Windows.Forms.Form
    Public Property Read_Only As Boolean = False

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        m_parent = Me.ParentForm()
    End Sub

    Public Sub LoadCB()
        ' Lists the client's active addresses that are not tied to a property (FKProp = 0), with
        ' each type description given a trailing colon in both languages.
        Dim query As String = "SELECT e.PKeMail, e.eMail, CONCAT(ET.DescFR,':') AS TypeFR, CONCAT(ET.DescEN,':') AS TypeEN FROM eMail AS e
LEFT JOIN eMailType AS ET
  ON ET.PKeMailType = e.FKeMailType
WHERE e.FKCLient = {0} AND e.Actif AND FKProp = 0;"
        Dim mainEmailQuery As String = "SELECT PKeMail FROM eMail WHERE FKCLient = {0} AND Actif AND Main;"
        Dim table As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(query, m_fkClient), False)
        Dim mainEmail As Integer = CInt(G_DBConnection.GetDataScalar(String.Format(mainEmailQuery, m_fkClient), 0))
        cbEmails.DataSource = table
        cbEmails.DisplayMember = "eMail"
        cbEmails.ValueMember = "PKeMail"
        ' Set after DataSource and ValueMember so the main address is matched on PKeMail; changing
        ' the selection raises SelectedIndexChanged, which redraws the labels in Read_Only mode.
        cbEmails.SelectedValue = mainEmail
    End Sub

    Public WriteOnly Property FKProp As Integer
        Set(value As Integer)
            ' Property key used by LoadEmailMain for the Auto, Habi and Comm face types.
            m_fkFace = value
            If mFrm IsNot Nothing Then
                mFrm.SetFKFace = value
            End If

        End Set
    End Property

    Public WriteOnly Property TypeFace As e_TypeFace
        Set(value As e_TypeFace)
            m_TypeFace = value
            If mFrm IsNot Nothing Then
                mFrm.SetTypeFace = value
            End If

        End Set
    End Property

    Public Property User As cEmployee
        Set(value As cEmployee)
            m_user = value
        End Set
        Get
            Return m_user
        End Get
    End Property
    Public Property Client As Integer
        Set(value As Integer)
            m_fkClient = value
            If mFrm IsNot Nothing Then
                mFrm.ChangePKClient = value
            End If

        End Set
        Get
            Return m_fkClient
        End Get
    End Property
#Region "Image"

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        MyBase.OnPaint(e)
        ' The arrow is drawn on this control's own surface, inside the bounds of lblPopupCalendar.
        Dim rect As Rectangle = New Rectangle(Me.lblPopupCalendar.Left, Me.lblPopupCalendar.Top, Me.lblPopupCalendar.Width, Me.lblPopupCalendar.Height)

        ' Visual styles are unavailable, so ControlPaint draws a classic button; a disabled button
        ' is drawn in its Normal state in both branches.
        If ComboBoxRenderer.IsSupported = False Then 'For Windows XP, Windows classic
            If lblPopupCalendar.Enabled = True Then
                If btnEtatPress = True Then
                    ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Pushed)
                Else
                    ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Normal)
                End If
            Else
                ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Normal)
            End If
        Else
            If lblPopupCalendar.Enabled = True Then
                If btnEtatPress = True Then
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, rect, Windows.Forms.VisualStyles.ComboBoxState.Pressed)
                Else
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, rect, Windows.Forms.VisualStyles.ComboBoxState.Normal)
                End If
            Else
                ComboBoxRenderer.DrawDropDownButton(e.Graphics, rect, Windows.Forms.VisualStyles.ComboBoxState.Normal)
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Toggles the drop-down open or closed; in Read_Only mode it opens the cbEmails list instead.
    ''' </summary>
    Private Sub btnPopupCalendar_Click(sender As Object, e As EventArgs) Handles lblPopupCalendar.Click
        lblPopupCalendar.Focus()
        If Not Read_Only Then
            If CheckFormShowed() Then
                mFrm.Visible = False
                removeParent()
            Else
                ShowEmails()
            End If
        Else
            cbEmails_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lblPopupCalendar_MouseDown(sender As Object, e As MouseEventArgs) Handles lblPopupCalendar.MouseDown
        btnEtatPress = True
        ' Refresh repaints at once, so the pressed look shows while the mouse button is held down.
        Me.Refresh()
    End Sub

    Private Sub lblPopupCalendar_MouseUp(sender As Object, e As MouseEventArgs) Handles lblPopupCalendar.MouseUp
        btnEtatPress = False
        Me.Refresh()
    End Sub

    Private Function CheckFormShowed() As Boolean
        Dim IsFormShowed As Boolean = False
        If Not IsNothing(mFrm) Then
            If mFrm.Visible = True Then
                IsFormShowed = True
            End If
        End If
        Return IsFormShowed
    End Function

    ''' <summary>
    ''' Does nothing when the control is disabled or the window is already visible.
    ''' </summary>
    Private Sub ShowEmails()
        If Me.Enabled Then
            If Not CheckFormShowed() Then

                If IsNothing(mFrm) Then
                    mFrm = New frmEMail(m_user, m_fkClient)
                    mFrm.SetFKFace = m_fkFace
                    mFrm.SetTypeFace = m_TypeFace
                    mFrm.ssBotomVisible = False
                    ' The window is shown fully transparent until AlignDropDown has moved it under
                    ' the control and sets its Opacity.
                    mFrm.Opacity = 0
                    mFrm.Show(Me)
                    ' This cast requires the hosting form to be a EvrorenForm.
                    mFrm.BackColor = CType(Me.ParentForm, EvrorenForm).DarkBackColor

                    ' Subscribed only when the window is created, so reopening it never attaches a
                    ' second handler.
                    AddHandler mFrm.EmailChange, AddressOf emailTextChanged
                Else
                    mFrm.Opacity = 0
                    mFrm.Visible = True
                End If
                ' Records the outermost form before aligning, so later moves of that form keep the
                ' window attached.
                getParentForm()
                AlignDropDown()
            End If

        End If

    End Sub
    Sub LoadEmailMain()
        Dim dt As cEvrorenDataTable
        ' Each branch takes the active addresses whose PKeMail appears in the owning record's
        ' comma-separated list (Courriel for a client, Internet for a property), using
        ' FIND_IN_SET.
        Select Case m_TypeFace
            Case Is = e_TypeFace.Aucun
                dt = mEvroren.G_DBConnection.GetDataTable("SELECT CONCAT(ET.DescFR,':') AS TypeFR, CONCAT(ET.DescEN,':') AS TypeEN, E.`eMail` FROM Clients AS C " & _
              "  LEFT JOIN eMail AS E ON E.FKClient = C.PKClient" & _
                                                          " LEFT JOIN eMailType AS ET ON ET.PKeMailType = E.FKeMailType" & _
              " WHERE C.PKClient = " & m_fkClient _
              & " AND E.FaceType = 0 AND E.FKProp = 0 AND E.Actif <> 0 AND FIND_IN_SET(E.PKeMail, C.Courriel) > 0;", False)
            Case Is = e_TypeFace.Auto
                dt = mEvroren.G_DBConnection.GetDataTable("SELECT CONCAT(ET.DescFR,':') AS TypeFR, CONCAT(ET.DescEN,':') AS TypeEN, E.`eMail` FROM AutoProp AS AP" & _
              " LEFT JOIN eMail AS E ON E.FaceType = " & e_TypeFace.Auto & " AND E.FKProp = AP.`PKAutoProp`" & _
              " LEFT JOIN eMailType AS ET ON ET.`PKeMailType` = E.`FKeMailType`" & _
              " WHERE AP.PKAutoProp = " & m_fkFace _
              & " AND E.Actif <> 0 AND FIND_IN_SET(E.`PKeMail`, AP.`Internet`) > 0;", False)
            Case Is = e_TypeFace.Habi
                dt = mEvroren.G_DBConnection.GetDataTable("SELECT CONCAT(ET.DescFR,':') AS TypeFR, CONCAT(ET.DescEN,':') AS TypeEN, E.`eMail` FROM HabiProp AS HP" & _
              " LEFT JOIN eMail AS E ON E.FaceType = " & e_TypeFace.Habi & " AND E.FKProp = HP.`PKHabiProp`" & _
              " LEFT JOIN eMailType AS ET ON ET.`PKeMailType` = E.`FKeMailType`" & _
              " WHERE HP.PKHabiProp = " & m_fkFace _
              & " AND E.Actif <> 0 AND FIND_IN_SET(E.`PKeMail`, HP.`Internet`) > 0;", False)
            Case Is = e_TypeFace.Comm
                dt = mEvroren.G_DBConnection.GetDataTable("SELECT CONCAT(ET.DescFR,':') AS TypeFR, CONCAT(ET.DescEN,':') AS TypeEN, E.`eMail` FROM CommProp AS HP" & _
              " LEFT JOIN eMail AS E ON E.FaceType = " & e_TypeFace.Comm & " AND E.FKProp = HP.`PKCommProp`" & _
              " LEFT JOIN eMailType AS ET ON ET.`PKeMailType` = E.`FKeMailType`" & _
              " WHERE HP.PKCommProp = " & m_fkFace _
              & " AND E.Actif <> 0 AND FIND_IN_SET(E.`PKeMail`, HP.`Internet`) > 0;", False)
        End Select
        ' Parallel lists; the type column is chosen from the user's current language code, e.g.
        ' "FR" reads TypeFR.
        Dim eLst As New List(Of String)
        Dim tLst As New List(Of String)
        For Each dr As DataRow In dt.Rows
            eLst.Add(dr("eMail").ToString)
            tLst.Add(dr("Type" & m_user.CodeLangueCourrante).ToString)

        Next
        If eLst.Count > 0 Then
            emailTextChanged(eLst, tLst)
        Else
            ' With no rows, one empty pair still replaces the old labels, so stale addresses
            ' disappear and hasAddress reads empty text.
            emailTextChanged(New List(Of String) From {""}, New List(Of String) From {""})
        End If
        ' The window is closed here unless LoadEmailForm asked for it to stay loaded.
        If Not m_loadForm And Not mFrm Is Nothing Then
            mFrm.Close()
            mFrm = Nothing

        End If
    End Sub
    Private Sub emailTextChanged(EmailText As List(Of String), TypeEmail As List(Of String))
        Dim lbl As Label
        Dim llbl As LinkLabel
        ' 3-pixel left margin for the first label.
        Dim widthUsed As Integer = 3
        ' Old labels are unhooked, unbound and disposed before the new ones are built.
        For Each lblEmail In ListOfLabel
            Me.Controls.Remove(lblEmail)
            If TypeOf lblEmail Is LinkLabel Then
                RemoveHandler CType(lblEmail, LinkLabel).LinkClicked, AddressOf llblEmail_LinkClicked
            Else
                RemoveHandler CType(lblEmail, Label).Click, AddressOf lbl_Clicked
            End If
            lblEmail.DataBindings.Clear()
            lblEmail.Dispose()
        Next
        ListOfLabel.Clear()
        ' TypeEmail must hold at least as many items as EmailText, because it is indexed by the
        ' same i.
        For i As Integer = 0 To EmailText.Count - 1
            lbl = New Label()
            lbl.AutoSize = True
            lbl.Text = TypeEmail(i).ToString.Replace(Chr(31), "")
            ' Type labels are named labelAutoLink1 followed by i, and link labels labelAutoLink
            ' followed by i. For i = 2, lbl_Clicked turns labelAutoLink12 into labelAutoLink2 to
            ' find the paired link.
            lbl.Name = "labelAutoLink1" & i
            lbl.AutoSize = True
            ' Labels share txtbackground's BackColor through data binding, so they follow its
            ' colour.
            lbl.DataBindings.Add("BackColor", Me.txtbackground, "BackColor")
            lbl.Visible = True
            lbl.TabStop = False
            llbl = New LinkLabel()
            llbl.AutoSize = True
            llbl.Text = EmailText(i).ToString.Replace(Chr(31), "")
            llbl.Visible = True
            llbl.AutoSize = True
            llbl.TabStop = False
            llbl.DataBindings.Add("BackColor", Me.txtbackground, "BackColor")
            llbl.Name = "labelAutoLink" & i
            ' Stops at the first pair that does not fully fit.
            If Addlabel(lbl, llbl, widthUsed) = False Then
                Exit For
            End If
        Next
    End Sub

    Private Function Addlabel(ByRef lbl As Label, ByRef llbl As LinkLabel, ByRef widthUsed As Integer) As Boolean
        Dim add As Boolean = True
        ' Places a pair if it fits within 6 pixels of the right edge. Each label moves widthUsed
        ' on by its width minus 3. With Width 300, start 3, type 40 and link 150, the check is 193
        ' < 294: type at x 3, link at 40, widthUsed becomes 187.
        If widthUsed + lbl.Width + llbl.Width < Me.Width - 6 Then
            Me.Controls.Add(lbl)
            lbl.Location = New Point(widthUsed, 4)
            lbl.BringToFront()
            AddHandler lbl.Click, AddressOf lbl_Clicked
            ListOfLabel.Add(lbl)
            widthUsed = widthUsed + (lbl.Width - 3)
            Me.Controls.Add(llbl)
            llbl.Location = New Point(widthUsed, 4)
            llbl.BringToFront()
            AddHandler llbl.LinkClicked, AddressOf llblEmail_LinkClicked
            ListOfLabel.Add(llbl)
            widthUsed = widthUsed + (llbl.Width - 3)
        ElseIf widthUsed + llbl.Width < Me.Width - 3 Then
            Me.Controls.Add(llbl)
            llbl.Location = New Point(widthUsed, 4)
            AddHandler llbl.LinkClicked, AddressOf llblEmail_LinkClicked
            ListOfLabel.Add(llbl)
            add = False
        Else
            add = False
        End If
        Return add
    End Function

    Private Sub lblEmail_SizeChanged()
        ' Re-packs labels edge to edge, leaving 5 px after even indexes (type labels) and 10 px
        ' after odd ones (links).
        For i As Integer = 0 To ListOfLabel.Count - 2 Step 1
            ListOfLabel(i + 1).Left = ListOfLabel(i).Left + ListOfLabel(i).Width
            If i Mod 2 = 0 Then
                ListOfLabel(i + 1).Left += 5
            Else
                ListOfLabel(i + 1).Left += 10
            End If
        Next
    End Sub

    Private Sub llblEmail_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        ' In Read_Only mode a link sends mail; otherwise a click only opens the drop-down editor.
        If Read_Only Then
            ' Only if both the licence and the employee setting allow it, a built-in message form
            ' opens for the client's FKFIcheClient record; a key of 0 or less opens nothing.
            If g_Licence.HasAccessEmailPersonalise AndAlso m_user.GetDataEmployer("EmailPersonalise") Then
                Dim PKFiche As Integer = CInt(G_DBConnection.GetDataScalarNumeric("SELECT FKFIcheClient FROM Clients WHERE PKClient = " & m_fkClient & ";", 0))
                If PKFiche > 0 Then
                    Dim newForm As New frmCourriel(m_user, PKFiche, 0, "", "", Nothing, DirectCast(sender, LinkLabel).Text)
                    GS_OpenForm(newForm, newForm.Name & PKFiche.ToString, True)
                End If
            Else
                Try
                    ' Hands a mailto: URI to the shell; if nothing handles it, the address is
                    ' shown so it can be copied by hand.
                    System.Diagnostics.Process.Start("mailto:" & DirectCast(sender, LinkLabel).Text)
                Catch ex As Exception
                    MsgBox("Aucune association pour envoyer les courriel." & vbCrLf & _
                           "SVP envoyer manuellement" & vbCrLf &
                           DirectCast(sender, LinkLabel).Text)
                End Try
            End If
        Else
            ShowEmails()
        End If
    End Sub

    Private Sub lbl_Clicked(sender As Object, e As EventArgs)
        If Not Read_Only Then
            ShowEmails()

        End If

        ' Copies the paired link's address to the clipboard in either mode. If the pair is
        ' missing, the lookup fails inside the Try and the click is ignored.
        Dim LinkLabelname = DirectCast(sender, Label).Name
        LinkLabelname = LinkLabelname.Replace("labelAutoLink1", "labelAutoLink")


        Try
            Dim [text] = DirectCast(Me.Controls(LinkLabelname), LinkLabel).Text
            If [text].Trim() <> String.Empty Then
                Clipboard.SetText([text])
            End If

        Catch exception As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Requires the control to be enabled, because ShowEmails does nothing otherwise and mFrm would
    ''' stay Nothing when it is hidden here.
    ''' </summary>
    Sub LoadEmailForm()
        ShowEmails()
        m_loadForm = True
        mFrm.Visible = False
    End Sub
    Sub AlignDropDown()

        If Not mFrm Is Nothing Then
            If mFrm.Visible Then
                With mFrm
                    ' Takes the control's top-left corner in screen coordinates and places the
                    ' window 2 pixels below the control's bottom edge.
                    mOriginalPos = PointToScreen(New Point(0, 0))
                    .PointToClient(mOriginalPos)
                    .Left = mOriginalPos.X
                    .Top = mOriginalPos.Y + Me.Height + 2
                    .Opacity = 100
                End With
            End If
        End If
    End Sub

    Private Sub txtbackground_GotFocus(sender As Object, e As EventArgs) Handles txtbackground.GotFocus
        If Not Read_Only Then
            lblPopupCalendar.Focus()
            ShowEmails()
        End If
    End Sub

    ''' <summary>
    ''' Hides and detaches the drop-down first, then lets the window save its addresses.
    ''' </summary>
    Public Sub SaveEmails()
        If Not mFrm Is Nothing Then

            mFrm.Visible = False
            removeParent()
            mFrm.SaveEmail()

        End If
    End Sub
    ''' <summary>
    ''' Needs a window that already exists (from ShowEmails or LoadEmailForm); it is hidden before
    ''' its addresses are added to PKClient.
    ''' </summary>
    Public Sub AddAllEmails(PKClient As Integer)
        mFrm.Visible = False
        removeParent()
        mFrm.AddEmails(PKClient)
    End Sub

    Private Sub ucEmailCB_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_parent = Me.ParentForm
    End Sub
    Private Sub m_TopParent_Move(sender As Object, e As EventArgs) Handles m_TopParent.Move
        ' Keeps the open drop-down anchored when the outermost form moves.
        AlignDropDown()
    End Sub
    ''' <summary>
    ''' Closes and disposes the drop-down together with the hosting form, then disposes this
    ''' control.
    ''' </summary>
    Private Sub m_parent_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles m_parent.FormClosing
        If mFrm IsNot Nothing Then
            mFrm.Close()
            mFrm.Dispose()
        End If
        m_parent = Nothing
        Me.Dispose()

    End Sub

    Private Sub getParentForm()
        ' Follows ParentForm upward until a form has no parent form.
        m_TopParent = Me.ParentForm()
        While Not m_TopParent.ParentForm Is Nothing
            m_TopParent = m_TopParent.ParentForm()
        End While

    End Sub
    Public Sub removeParent()
        m_TopParent = Nothing
    End Sub

    Private Sub mFrm_NoMoreFocused() Handles mFrm.NoMoreFocused
        ' The window reports losing focus, and the control hides it if it is shown.
        If CheckFormShowed() Then
            mFrm.Visible = False
            removeParent()
        End If
    End Sub

    Private Sub txtbackground_KeyDown(sender As Object, e As KeyEventArgs) Handles txtbackground.KeyDown
        ' Copies the last generated label, which is the last link when its pair fit; the list must
        ' not be empty.
        If (e.KeyCode = Keys.C AndAlso e.Modifiers = Keys.Control) AndAlso Read_Only Then
            My.Computer.Clipboard.SetText(ListOfLabel(ListOfLabel.Count - 1).Text)
        End If
    End Sub

    Private Sub cbEmails_Click(sender As Object, e As EventArgs) Handles cbEmails.Click
        cbEmails.DroppedDown = True
    End Sub

    Private Sub cbEmails_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbEmails.SelectedIndexChanged
        ' In Read_Only mode only the selected address is shown, as a single type and link pair.
        If Read_Only Then
            Dim ELst As New List(Of String)
            Dim TLst As New List(Of String)
            If cbEmails.SelectedItem IsNot Nothing Then
                ELst.Add(DirectCast(cbEmails.SelectedItem, DataRowView).Row("eMail").ToString)
                TLst.Add(DirectCast(cbEmails.SelectedItem, DataRowView).Row("Type" & m_user.CodeLangueCourrante).ToString)
                emailTextChanged(ELst, TLst)
            End If

        End If
    End Sub

    Public Function hasAddress() As Boolean
        Dim hasEmail As Boolean = False
        ' Once the window exists, it decides. Otherwise index 1 is the first link of a full pair,
        ' and a single entry is a lone link; the empty pair from LoadEmailMain gives False.
        If Not mFrm Is Nothing Then
            hasEmail = mFrm.HasEmail()
        Else
            If ListOfLabel.Count > 0 Then
                If ListOfLabel.Count = 1 Then
                    hasEmail = Not StringExtension.IsNullOrEmpty(ListOfLabel(0).Text.ToString())
                Else
                    hasEmail = Not StringExtension.IsNullOrEmpty(ListOfLabel(1).Text.ToString())
                End If
            End If
        End If
        Return hasEmail
    End Function
End Class
