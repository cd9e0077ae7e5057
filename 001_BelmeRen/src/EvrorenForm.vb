Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Data
Partial Public Class EvrorenForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once InitializeTextes has finished, so Load skips a second pass. ForceInitializeTextes
    ''' clears it so colour, change tracking, resizer setup and translations run again.
    ''' </summary>
    Private m_TextesInitialized As Boolean = False

    ''' <summary>
    ''' Backing value for ssBotomVisible; the setter copies it onto the bottom status strip.
    ''' </summary>
    Private ssBotomHisVisible As Boolean = True
    ''' <summary>
    ''' Primary key of this form's row in PossibleFormNameSizePreference. VerifSizeForm or the first
    ''' save fills it. 0 means no row is known yet, so saving must insert one first.
    ''' </summary>
    Private FKPossibleFormNameSizePreference As Integer = 0
    ''' <summary>
    ''' Primary key of the current user's FormSizePreference row for this form. 0 makes
    ''' SavePreferenceForm insert a row; any other value makes it update that row.
    ''' </summary>
    Private FKFormSizePreference As Integer = 0

    ''' <summary>
    ''' Nothing until Load sets it to True. The first Activated event after that sets it to False
    ''' and runs the one-time enlargement and saved-size restore, so that work happens once per form
    ''' instance.
    ''' </summary>
    Public FirstPass As Boolean?

    Public EstComptabilite As Boolean = False

    ''' <summary>
    ''' Change log keyed by control Name, each value a four-string array. [0] is the text at first
    ''' focus, [1] the text at the last focus loss, [2] the time of first focus, [3] the time of the
    ''' last focus loss. Controls sharing a Name share one entry.
    ''' </summary>
    Public m_ListeChangement As New Dictionary(Of String, String())
    Public m_LoadingState As Boolean = True

    ''' <summary>
    ''' Translation entries for this form. SurChargeLangue reloads them and ChangerLangue walks them
    ''' on every language switch.
    ''' </summary>
    Public m_lstLangueControl As New List(Of cLangue)
    ''' <summary>
    ''' Typed as Control but iterated by ChangerLangue as ListControl, so only list controls may be
    ''' added; their DisplayMember is rewritten on each language change.
    ''' </summary>
    Public m_lstListBoxDeLaForm As New List(Of Control)
    Public m_lstDetagridDeLaForm As New List(Of EvrorenDataGridView)
    Public m_lstDropDownDate As New List(Of ucDropDownCalandar)

    Public Const CypherKey As String = "CIPHER_KEY_PLACEHOLDER"
    ''' <summary>
    ''' getCipheringKey builds its result from this value by replacing each lowercase "e" with the
    ''' name of the m_keyextra enum member.
    ''' </summary>
    Public m_cypherKey As String = CypherKey
    ''' <summary>
    ''' While this equals KeyCipher.Yes, the instance getCipheringKey replaces it with a value from
    ''' the Licences table; any other value is used as it stands.
    ''' </summary>
    Public m_keyextra As KeyCipher
    Private m_ResiserMe As Resizer

    ''' <summary>
    ''' Radio buttons grouped by the Name of their parent container. ChangeRadiosForgroundColor
    ''' recolours the whole group of the sender's parent, so that parent's name must be a key.
    ''' </summary>
    Public m_lstGroupRadioButton As New Dictionary(Of String, List(Of RadioButton))
    ''' <summary>
    ''' Translations whose code contains "CustomString", kept by code for the form's own messages.
    ''' ChangerLangue overwrites every value on each language switch.
    ''' </summary>
    Public m_CustomString As New Dictionary(Of String, String)

    Public m_LangueCourrante As e_Langue
    Public WithEvents m_user As New cEmployee()
    Public m_CodeLangueCourrante As String

    ''' <summary>
    ''' Per-control Resizer snapshots filled by setAjoutEventPoncFC. LeResize clears it before and
    ''' after each rescale, so it holds entries only while one resize runs.
    ''' </summary>
    Public arrItemResize As New Dictionary(Of Control, Resizer)
    Friend MyFormresizer As Resizer
    ''' <summary>
    ''' Scale passed to the last LeResize call; the zoom menu items use 1, 1.15 and 1.28.
    ''' </summary>
    Friend CurrentScale As Decimal = 1.0

    ''' <summary>
    ''' Information sur le sauvegarde de format de la fiche
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure InfoGrosseur
        Public f As Font
        Public s As Drawing.Size

        Public l As Point
        Public ctr As Control
        Public c As List(Of InfoGrosseur)
    End Structure

#Region "Control Behaviour"

    ''' <summary>
    ''' Help page address. The HelpPage setter enables tssAide only for a non-blank value.
    ''' </summary>
    Private m_HelpPage As String = ""
    Public Event TabControlFrameDeactivated(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TabControlFrameActivated(ByVal sender As Object, ByVal e As System.EventArgs)

    Public WriteOnly Property LanguageChanged As Integer
        Set(value As Integer)
            ' The handler attached in the constructor turns this SelectedIndexChanged into
            ' LangueBtn_Click, and so into ChangerLangue, when the value differs from the current
            ' selection.
            tsdbLangues.ComboBox.SelectedValue = value
        End Set
    End Property

    Public Event CreateNewLog(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Read in FormClosed to update and close the open-event record. SetLogParameter replaces it
    ''' with a fresh instance whose client, parent and policy IDs are empty.
    ''' </summary>
    Public Property LogInformation As New LogginInformation

    Public m_remouveFormClosing As Boolean = False

    Public Sub ParentFrameDeactivated(ByVal sender As Object, ByVal e As EventArgs)
        ' Relays the hosting tab control's deactivation to this form's subscribers.
        RaiseEvent TabControlFrameDeactivated(sender, e)
    End Sub
    Public Sub ParentFrameActivated(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent TabControlFrameActivated(sender, e)
        ' Calls the Activated handler directly, so a form shown inside a tab host still gets its
        ' one-time first-pass sizing when its tab is activated.
        Me.EvrorenForm_Activated(Nothing, Nothing)
    End Sub

    Public Overridable Sub SetLogParameter()
        ' Overridable; the base version resets the log data with no IDs.
        Me.LogInformation = New LogginInformation
        Me.LogInformation.ClientID = Nothing
        Me.LogInformation.ParentLogginID = Nothing
        Me.LogInformation.PoliceIDs = Nothing
    End Sub

    Public Overridable Sub UpdateMyData()
    End Sub

    Public m_CustomStringUsed As New List(Of String)
    Private CopyLangue As DataTable = New DataTable

    Public Property InTab As Boolean

    Private FocusedControl As Control

    Public m_TabMaster As EvrorenDockTabcontrol = Nothing

    Public Sub ForceInitializeTextes()
        ' Clearing the flag and calling InitializeTextes reruns every setup step, even after Load
        ' has already done them.
        m_TextesInitialized = False
        InitializeTextes()
    End Sub

    Public Sub InitializeTextes()
        ' Skipped in the designer and for the form named frmMain, which therefore never gets
        ' change tracking, a resizer or translations from here.
        If Me.DesignMode = True Or Me.Name = "frmMain" Then Exit Sub

        SetBackgroundColor()
        ' Every form type except the one named here gets the focus, leave and click
        ' change-tracking handlers on all its nested controls.
        If Me.GetType.ToString <> "Intermediare.frmFacePolice_Habi" Then

            Me.SetAjoutEventPonctuelNoInsert(Me)

        End If

        MyFormresizer = New Resizer(Me)

        ' Translations are applied last. The flag is set only after they return, so an exception
        ' leaves it False and a later Load or explicit call runs the whole setup again.
        SurChargeLangue()
        m_TextesInitialized = True
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        ' User painting with double buffering cuts flicker when the many child controls repaint.
        ' UpdateStyles applies the new styles at once.
        Me.DoubleBuffered = True

        ' Call Update
        Me.UpdateStyles()
        ' Everything below needs the global tables and the user, so construction stops here in the
        ' designer.
        If Me.DesignMode() = True Then Exit Sub

        ' The combo is bound to a private copy of g_Langue, so disposing or clearing it later in
        ' Disposed or DisposeInterne leaves the shared table untouched.
        If mEvroren.g_Langue.Rows.Count > 0 And Not IsNothing(m_user) Then
            ' Detached while DataSource, members and SelectedValue are set, because each can raise
            ' SelectedIndexChanged and would run ChangerLangue before translations are loaded. It
            ' is attached again at the end of this block.
            RemoveHandler tsdbLangues.SelectedIndexChanged, AddressOf LangueBtn_Click
            CopyLangue = mEvroren.g_Langue.Copy
            tsdbLangues.ComboBox.DataSource = CopyLangue
            tsdbLangues.ComboBox.DisplayMember = "Nom"
            tsdbLangues.ComboBox.ValueMember = "PKLangue"
            tsdbLangues.ComboBox.SelectedValue = m_user.IdLangueCourrant
            tsdbLangues.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            tsdbLangues.ComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
            AddHandler tsdbLangues.SelectedIndexChanged, AddressOf LangueBtn_Click
        End If

        ' Connection a la table des message
        If mEvroren.g_Messages.Columns.Count < 2 Then

            ' The shared message table gets its columns only from the first form built while it
            ' has fewer than two columns; later forms reuse that schema. g_DisplayedMessage
            ' receives a copy of the finished schema.
            Dim col As New DataColumn
            col.DataType = GetType(Integer)
            col.AutoIncrement = True
            col.ColumnName = "ID"
            mEvroren.g_Messages.Columns.Add(col)

            col = New DataColumn
            col.DataType = GetType(String)
            col.ColumnName = "Message"
            mEvroren.g_Messages.Columns.Add(col)

            col = New DataColumn
            col.DataType = GetType(Integer)
            col.ColumnName = "Duree"
            mEvroren.g_Messages.Columns.Add(col)

            col = New DataColumn
            col.DataType = GetType(Color)
            col.ColumnName = "Background"
            mEvroren.g_Messages.Columns.Add(col)

            col = New DataColumn
            col.DataType = GetType(Color)
            col.ColumnName = "Foreground"
            mEvroren.g_Messages.Columns.Add(col)

            col = New DataColumn
            col.DataType = GetType(mEvroren.g_FunctionStocker)
            col.ColumnName = "Function"
            mEvroren.g_Messages.Columns.Add(col)

            col = New DataColumn
            col.DataType = GetType(Object)
            col.ColumnName = "args"
            mEvroren.g_Messages.Columns.Add(col)

            mEvroren.g_DisplayedMessage = mEvroren.g_Messages.Copy

        End If
        ' Registers this form's status-strip writer in the shared dictionary keyed by the form.
        ' Disposed removes the entry again.
        mEvroren.g_ShowMessages.Add(Me, AddressOf ShowMessage)
    End Sub

    Private Sub EvrorenForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' FirstPass reads as False both while Nothing before Load and after the first activation,
        ' so this block runs once, on the first activation after Load.
        If (Me.FirstPass) Then
            Me.FirstPass = False

            ' Users with the enlargement option get one of two treatments. For one particular
            ' database name in G_Settings, text controls get the 1.28 font enlargement; otherwise
            ' the whole form is rescaled by 1.15 through LeResize.
            If (m_user IsNot Nothing AndAlso m_user.GetGrossirVELVOVO()) Then

                If G_Settings.ContainsKey("CurrentDBName") AndAlso G_Settings("CurrentDBName").ToString.ToUpper = "CABINETNORD" Then
                    GrossirFont(Me)
                Else
                    LeResize(1.15)
                End If

            End If


            ' Runs after any enlargement, so a saved size for this user replaces the enlarged
            ' size.
            VerifSizeForm()

        End If

    End Sub

    Private Sub EvrorenForm_BackColorChanged(sender As Object, e As EventArgs) Handles Me.BackColorChanged
        ' The binding Load adds from ssBottomData.BackColor to DarkBackColor gets no change
        ' notification. The darker strip colour is therefore pushed here whenever the form colour
        ' changes.
        If ssBottomData IsNot Nothing Then
            ssBottomData.BackColor = DarkBackColor
        End If
    End Sub

    Private Sub maForm_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed

        If m_ListeChangement IsNot Nothing Then
            For Each item As KeyValuePair(Of String, String()) In m_ListeChangement
                If item.Value(0).ToString <> item.Value(1).ToString Then
                End If
            Next
        End If

        If tsdbLangues IsNot Nothing Then
            RemoveHandler tsdbLangues.SelectedIndexChanged, AddressOf LangueBtn_Click
        End If

        ' Unregisters ShowMessage, so the shared message dispatcher no longer reaches this
        ' disposed form.
        mEvroren.g_ShowMessages.Remove(Me)

        ' Removes the form from the open-forms registry by its Name; sender is this form. Any
        ' error during removal is ignored.
        If mEvroren.g_OpenForms.ContainsKey(DirectCast(sender, Form).Name) Then
            Try
                mEvroren.g_OpenForms.Remove(DirectCast(sender, Form).Name)
            Catch ex As Exception

            End Try
        End If

        ' Disposes only the private language copy the combo was bound to; the shared g_Langue is
        ' untouched.
        If CopyLangue IsNot Nothing Then
            CopyLangue.Dispose()
        End If
        CopyLangue = Nothing

        ' Asks Windows to trim the process working set now that the form is gone; see SaveMemory.
        SaveMemory()

    End Sub

    ''' <summary>
    ''' Disposes item when it is set. The caller's variable keeps its reference.
    ''' </summary>
    Private Sub DisposeIfPossible(ByRef item As IDisposable)
        If item IsNot Nothing Then
            item.Dispose()
        End If
    End Sub

    Private Sub SetBackgroundColor()
        Try

            Dim formname As String = mEvroren.StripName(Me.Name)
            ' Forms of type frmCarteRose keep their designer background colour.
            If TypeName(Me) = "frmCarteRose" Then
                Exit Sub
            End If
            ' The user's saved colour wins; without a user a fixed colour is used. Any exception,
            ' such as a failure reading the user's colour, leaves the current colour in place.
            If Not IsNothing(m_user) Then
                Me.BackColor = m_user.GetBackFormColor

            Else
                Me.BackColor = Color.FromArgb(255, 247, 238, 212)


            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub maForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Fresh Resizer of the form as laid out when Load runs.
        m_ResiserMe = New Resizer(Me)
        ' Runs the setup only if nothing called InitializeTextes before Load.
        If m_TextesInitialized = False Then InitializeTextes()

        ' The guard stops a second Load from adding a duplicate BackColor binding, which
        ' DataBindings.Add rejects with an exception.
        If ssBottomData.DataBindings("BackColor") Is Nothing Then
            ssBottomData.DataBindings.Add("BackColor", Me, "DarkBackColor")
        End If

        ' The window-options button and the translation, colour and background-image items are
        ' shown only to users whose CodeUtil is "3F".
        If m_user.CodeUtil = "3F" Then

            tssWindowsOption.Visible = True
            TraductionToolStripMenuItem.Visible = True
            CouleurToolStripMenuItem.Visible = True
            BackGroundToolStripMenuItem.Visible = True
        End If

        If Not m_user Is Nothing Then
            ' Re-selects the user's language. Because the handler is attached, a value differing
            ' from the current selection runs ChangerLangue again.
            tsdbLangues.ComboBox.SelectedValue = m_user.IdLangueCourrant
        End If

        ' Only the first Load arms FirstPass. A value already set, such as False after the first
        ' activation, is kept.
        If Not FirstPass.HasValue Then
            FirstPass = True
        End If
    End Sub

    Public Sub SurChargeLangue()
        ' frmMain and frmSuperFrame get no translations. Rows are looked up by the stripped form
        ' name and applied in the user's current language. Afterwards every registered grid
        ' reloads its column display names.
        If Not (Me.Name = "frmMain") And Not (Me.Name = "frmSuperFrame") Then
            m_lstLangueControl = mEvroren.G_DBConnection.LoadingLangue(mEvroren.StripName(Me.Name))
            ChangerLangue(m_user.IdLangueCourrant)
            For Each item As EvrorenDataGridView In m_lstDetagridDeLaForm
                item.LoadDisplayNames()

            Next
        End If

    End Sub

    Private Sub setAjoutEventPoncFC(ByRef ctrl As Control, Optional ByVal Replace As Boolean = False)
        ' Depth-first walk that skips nested EvrorenForm instances with their children and does
        ' not enter DataGridView children. Each control gets its own Resizer in arrItemResize.
        ' With Replace an existing snapshot is replaced; otherwise the first one is kept.
        For Each item As Control In ctrl.Controls
            If TypeOf (item) Is EvrorenForm Then

            Else


                ' Assigning a copy of the current font makes it an explicit property of the
                ' control. The control then no longer inherits its parent's font when the parent
                ' is rescaled.
                item.Font = New Font(item.Font, item.Font.Style)
                Dim re As New Resizer(item)

                If arrItemResize.ContainsKey(item) Then
                    If Replace = True Then
                        arrItemResize.Remove(item)
                        arrItemResize.Add(item, re)
                    End If
                Else
                    arrItemResize.Add(item, re)

                End If
                If item.Controls.Count > 0 And TypeOf item Is DataGridView = False Then
                    setAjoutEventPoncFC(item, Replace)
                End If
            End If
        Next
    End Sub

    ''' <summary>Attaches the change-tracking handlers (AjoutEventPonctuel*) to the controls inside ctrl, once each unless Replace.</summary>
    Public Sub SetAjoutEventPonctuel(ByRef ctrl As Control, ByVal Parent As String, Optional ByVal Replace As Boolean = False)
        ' Recursion follows the same limits as setAjoutEventPoncFC: nested EvrorenForm instances
        ' are skipped with their children, and DataGridView children are not visited. Every
        ' attached handler is recorded in m_ListEventSupplementaire so DisposeEventSupplementaire
        ' can detach it when the form closes.
        For Each item As Control In ctrl.Controls
            If TypeOf (item) Is EvrorenForm Then Continue For
            ' A control counts as known when any record refers to it. This stops a second call
            ' from attaching duplicate handlers, which would then run twice per event.
            Dim Known As Boolean = m_ListEventSupplementaire.Exists(Function(x) x.ctr Is item)
            ' With Replace, the three handlers are detached and the control's records dropped, so
            ' the block below attaches and records them afresh. Removing a handler that was never
            ' attached does nothing.
            If Known And Replace Then
                RemoveHandler item.GotFocus, AddressOf AjoutEventPonctuelGotFocus
                RemoveHandler item.LostFocus, AddressOf AjoutEventPonctuelLostFocus
                RemoveHandler item.Click, AddressOf AjoutEventPonctuelClick
                m_ListEventSupplementaire.RemoveAll(Function(x) x.ctr Is item)
                Known = False
            End If
            If Not Known Then
                AddHandler item.GotFocus, AddressOf AjoutEventPonctuelGotFocus
                AddHandler item.LostFocus, AddressOf AjoutEventPonctuelLostFocus
                m_ListEventSupplementaire.Add(New MesEvents(item, MesHandles.GotFocus, AddressOf AjoutEventPonctuelGotFocus))
                m_ListEventSupplementaire.Add(New MesEvents(item, MesHandles.LostFocus, AddressOf AjoutEventPonctuelLostFocus))
                ' Only buttons and tab controls also log clicks.
                If TypeOf item Is EvrorenButton OrElse TypeOf item Is TabControl Then
                    AddHandler item.Click, AddressOf AjoutEventPonctuelClick
                    m_ListEventSupplementaire.Add(New MesEvents(item, MesHandles.Click, AddressOf AjoutEventPonctuelClick))
                End If
            End If
            If item.Controls.Count > 0 And TypeOf item Is DataGridView = False Then
                SetAjoutEventPonctuel(item, Parent, Replace)
            End If
        Next
    End Sub

    Public Sub SetAjoutEventPonctuelNoInsert(ByRef ctrl As Control, Optional ByVal Replace As Boolean = False)
        ' The control's own Name is passed as the Parent argument.
        SetAjoutEventPonctuel(ctrl, ctrl.Name, Replace)
    End Sub

    Public Sub AjoutEventPonctuelLostFocus(ByVal sender As Object, ByVal e As EventArgs)
        ' Completes the control's entry: [1] gets the current text and [3] the time. For a
        ' ListBox, [1] is its SelectedValue, or "" when nothing is selected. Buttons and tab
        ' controls with an entry get only the time. Example: a textbox focused holding "Dupont"
        ' and left holding "Durand" goes from {"Dupont", "", t1, ""} to {"Dupont", "Durand", t1,
        ' t2}.
        If Not IsNothing(sender) Then
            If m_ListeChangement.ContainsKey(DirectCast(sender, Control).Name) Then
                If TypeOf (DirectCast(sender, Control)) Is ListBox Then
                    If DirectCast(sender, ListBox).SelectedIndex > -1 And Not IsNothing(DirectCast(sender, ListBox).SelectedValue) Then
                        m_ListeChangement.Item(DirectCast(sender, Control).Name)(1) = DirectCast(sender, ListBox).SelectedValue.ToString
                    Else
                        m_ListeChangement.Item(DirectCast(sender, Control).Name)(1) = ""
                    End If
                Else
                    If TypeOf (DirectCast(sender, Control)) Is EvrorenButton Then
                        GoTo fin
                    End If
                    If TypeOf (DirectCast(sender, Control)) Is TabControl Then
                        GoTo fin
                    End If

                    m_ListeChangement.Item(DirectCast(sender, Control).Name)(1) = DirectCast(sender, Control).Text
                End If
fin:
                m_ListeChangement.Item(DirectCast(sender, Control).Name)(3) = Now.ToString


            Else
                ' A control with no entry yet gets one with "???" as its unknown starting text and
                ' the same time in [2] and [3]. ListBoxes always reach this path on their first
                ' focus loss; buttons are never added here.
                If TypeOf (DirectCast(sender, Control)) Is EvrorenButton Then
                    GoTo fin2
                End If
                m_ListeChangement.Add(DirectCast(sender, Control).Name, New String() {"???", DirectCast(sender, Control).Text, Now.ToString, Now.ToString})

            End If

fin2:
        End If

    End Sub

    Public Sub AjoutEventPonctuelGotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ' Creates the entry the first time a control gets focus, with its text in [0] and the time
        ' in [2]. Later focus events keep those values, so [0] stays the text from before the
        ' first edit. ListBoxes, buttons and tab controls get no entry here.
        If Not IsNothing(sender) Then
            If Not IsNothing(m_ListeChangement) Then
                If m_ListeChangement.ContainsKey(DirectCast(sender, Control).Name) Then
                Else
                    If TypeOf (DirectCast(sender, Control)) Is ListBox Then
                        If CType(sender, ListBox).SelectedIndex > -1 Then

                        End If
                    Else
                        If TypeOf (DirectCast(sender, Control)) Is EvrorenButton Then
                            GoTo fin

                        End If
                        If TypeOf (DirectCast(sender, Control)) Is TabControl Then
                            GoTo fin


                        End If
                        m_ListeChangement.Add(DirectCast(sender, Control).Name, New String() {DirectCast(sender, Control).Text, "", Now.ToString, ""})

                    End If
fin:
                End If

            End If
        End If

    End Sub

    Public Sub AjoutEventPonctuelClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Records only the first click of a tab control (its selected tab's caption) or a button
        ' (its text), with "ClickEvent" in [1]. Later clicks change nothing because the Name is
        ' already a key. Appending "" turns a Nothing caption into an empty string.
        If Not m_ListeChangement.ContainsKey(DirectCast(sender, Control).Name) Then
            If TypeOf (DirectCast(sender, Control)) Is TabControl Then
                m_ListeChangement.Add(DirectCast(sender, Control).Name, New String() {CType(DirectCast(sender, Control), TabControl).SelectedTab.Text & "", "ClickEvent", Now.ToString, ""})

            ElseIf TypeOf (DirectCast(sender, Control)) Is EvrorenButton Then
                m_ListeChangement.Add(DirectCast(sender, Control).Name, New String() {DirectCast(sender, Control).Text & "", "ClickEvent", Now.ToString, ""})

            End If
        End If

    End Sub


#End Region

#Region "Appareance"

    Public Sub ChangeBackgroundColor(ByVal sender As Object, ByVal e As EventArgs)
        ' Focus-highlight handler: remembers the focused control and paints it with the shared
        ' selected colour. ResetBackgroundColor clears the reference and sets white, not the
        ' previous colour.
        FocusedControl = sender
        DirectCast(sender, Control).BackColor = mEvroren.g_DisplayColors.SelectedColor
    End Sub

    Public Sub ChangeBackgroundColorComboBox(ByVal sender As Object, ByVal e As EventArgs)

        DirectCast(sender, Control).BackColor = mEvroren.g_DisplayColors.SelectedColor
    End Sub

    Protected Sub ChangeForgroundColor(ByVal sender As Object, ByVal e As EventArgs)
        ' Highlights the text: sets the shared selected colour and makes the font bold at the same
        ' name and size.
        Dim myLabel As Control = DirectCast(sender, Control)

        With myLabel
            .ForeColor = mEvroren.g_DisplayColors.SelectedColor
            .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
        End With

    End Sub

    Protected Sub ChangeRadiosForgroundColor(ByVal sender As Object, ByVal e As EventArgs)
        Dim myLabel As Control = DirectCast(sender, Control)

        ' Recolours every radio in the group keyed by the sender's parent Name. A parent name
        ' missing from m_lstGroupRadioButton throws KeyNotFoundException.
        For Each item As RadioButton In m_lstGroupRadioButton(myLabel.Parent.Name)
            With item
                .ForeColor = mEvroren.g_DisplayColors.SelectedColor
                .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
            End With
        Next

    End Sub

    Public Sub ResetBackgroundColor(ByVal sender As Object, ByVal e As EventArgs)
        FocusedControl = Nothing
        DirectCast(sender, Control).BackColor = Color.White
    End Sub

    Protected Sub ResetForgroundColor(ByVal sender As Object, ByVal e As EventArgs)
        ' Dispatches on the exact runtime type name, so subclasses of these controls fall to Case
        ' Else. Comboboxes are reset unless in error, the others only when their status is Normal,
        ' which keeps error colouring visible. Any other type shows a message naming it.
        Select Case TypeName(sender)
            Case "EvrorenButton"
                Dim mybutton As EvrorenButton = DirectCast(sender, EvrorenButton)
                If mybutton.MyStatus = e_ControlStatus.Normal Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If
            Case "EvrorenCheckBox"
                Dim mybutton As EvrorenCheckBox = DirectCast(sender, EvrorenCheckBox)
                If mybutton.MyStatus = e_ControlStatus.Normal Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If
            Case "EvrorenCombobox"
                Dim mybutton As EvrorenCombobox = DirectCast(sender, EvrorenCombobox)
                If Not mybutton.HisInError Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If
            Case "EvrorenTextbox"
                Dim mybutton As EvrorenTextbox = DirectCast(sender, EvrorenTextbox)
                If mybutton.MyStatus = e_ControlStatus.Normal Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If

            Case Else
                MsgBox("MissingControl" & vbNewLine & TypeName(sender))
        End Select
    End Sub

    Protected Sub ResetRadiosForgroundColor(ByVal sender As Object, ByVal e As EventArgs)
        ' Same rules as ResetForgroundColor, applied to the sender only; unlike
        ' ChangeRadiosForgroundColor it does not walk the radio group.
        Select Case TypeName(sender)
            Case "EvrorenButton"
                Dim mybutton As EvrorenButton = DirectCast(sender, EvrorenButton)
                If mybutton.MyStatus = e_ControlStatus.Normal Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If
            Case "EvrorenCheckBox"
                Dim mybutton As EvrorenCheckBox = DirectCast(sender, EvrorenCheckBox)
                If mybutton.MyStatus = e_ControlStatus.Normal Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If
            Case "EvrorenCombobox"
                Dim mybutton As EvrorenCombobox = DirectCast(sender, EvrorenCombobox)
                If Not mybutton.HisInError Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If
            Case "EvrorenTextbox"
                Dim mybutton As EvrorenTextbox = DirectCast(sender, EvrorenTextbox)
                If mybutton.MyStatus = e_ControlStatus.Normal Then
                    With mybutton
                        .ForeColor = .MyDefaultColors
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    End With
                End If

            Case Else
                MsgBox("MissingControl" & vbNewLine & TypeName(sender))
        End Select
    End Sub

    Public Sub SetLanguageButton(ByRef Menu As ToolStripDropDownButton)
    End Sub

#Region "Changement de langue"

    Protected Sub LangueBtn_Click(sender As Object, e As System.EventArgs) Handles tsdbLangues.SelectedIndexChanged
        Dim idLng As Integer
        ' SelectedValue can arrive as the bound DataRowView instead of the PKLangue value. The key
        ' column is then read from the row; otherwise the value is converted to Integer
        ' implicitly.
        Dim selSel = tsdbLangues.ComboBox.SelectedValue
        If TypeOf (selSel) Is DataRowView Then
            idLng = DirectCast(selSel, DataRowView)("PKLangue")
        Else
            idLng = selSel
        End If
        ChangerLangue(idLng)
    End Sub

    Public Sub ChangerLangue(ByVal idNewLangue As Integer)
        ' The user's language is set before the loop because every lookup below reads the user's
        ' current language properties.
        m_user.IdLangueCourrant = idNewLangue
        Dim myobjet As Control = Nothing
        Dim menuitem As ToolStripMenuItem = Nothing
        If m_lstLangueControl IsNot Nothing Then
            ' Each translation code picks a target. Codes containing "CustomString" go to
            ' m_CustomString. "MeText", "MeTextOnglet" and "HelpPage" set form properties. ""
            ' means the form itself, a dotted code is a path of control or menu names, and any
            ' other code names a direct child control.
            For Each item As cLangue In m_lstLangueControl

                ' Each entry has its own Try, so a missing control or a bad format string skips
                ' only that entry.
                Try

                    If InStr(item.Code, "CustomString") > 0 Then
                        If m_CustomString.ContainsKey(item.Code) Then
                            m_CustomString.Item(item.Code) = item.TextLng(m_user.LangueCourrante).ToString
                        Else
                            m_CustomString.Add(item.Code, item.TextLng(m_user.LangueCourrante).ToString)
                        End If
                        Continue For

                    ElseIf item.Code = "MeText" Then
                        If m_TextOngletParam.Length = 0 Then
                            Me.Text = item.TextLng(m_user.LangueCourrante).ToString

                        Else
                            ' String.Format fills the {0}, {1}… placeholders of the translation
                            ' from the tab parameters; "Client {0}" with {"42"} gives "Client 42".
                            Me.Text = String.Format(item.TextLng(m_user.LangueCourrante).ToString, m_TextOngletParam)

                        End If
                        myobjet = Nothing

                    ElseIf item.Code = "HelpPage" Then
                        If m_HelpPage.Length = 0 Then
                            Me.HelpPage = item.TextLng(m_user.LangueCourrante).ToString
                        Else
                            Me.HelpPage = String.Format(item.TextLng(m_user.LangueCourrante).ToString, m_HelpPage)
                        End If
                        myobjet = Nothing

                    ElseIf item.Code = "MeTextOnglet" Then
                        If m_TextOngletParam.Length = 0 Then
                            Me.TextOnglet = item.TextLng(m_user.LangueCourrante).ToString
                        Else
                            Me.TextOnglet = String.Format(item.TextLng(m_user.LangueCourrante).ToString, m_TextOngletParam)

                        End If
                        myobjet = Nothing
                    ElseIf item.Code = "" Then
                        myobjet = Me

                    ElseIf InStr(item.Code, ".") > 0 Then
                        ' Path example "MenuStrip1.mnuFichier.mnuOuvrir": the first part finds the
                        ' MenuStrip among the form's controls, the second takes its top-level
                        ' item, the third that item's drop-down child. From the MenuStrip on,
                        ' myobjet stays put while menuitem follows the path. A name that is not
                        ' found makes myobjet Nothing and ends the walk.
                        myobjet = Me
                        Dim codeParts() As String = Split(item.Code, ".")
                        For Each codePart As String In codeParts
                            If IsNothing(myobjet) Then
                                Exit For
                            End If

                            If TypeOf (myobjet) Is MenuStrip And IsNothing(menuitem) Then
                                menuitem = CType(myobjet, MenuStrip).Items(codePart)

                            ElseIf TypeOf (myobjet) Is MenuStrip Then
                                menuitem = menuitem.DropDownItems(codePart)

                            Else
                                myobjet = myobjet.Controls(codePart)

                            End If
                        Next

                    Else

                        myobjet = Me.Controls(item.Code)
                    End If


                    ' A resolved menu item takes the text, and myobjet is cleared so the MenuStrip
                    ' itself is not relabelled below. Resetting menuitem keeps it from leaking
                    ' into the next entry.
                    If IsNothing(menuitem) = False Then
                        menuitem.Text = item.TextLng(m_user.LangueCourrante).ToString
                        menuitem = Nothing
                        myobjet = Nothing


                    End If
                    If IsNothing(myobjet) = False Then

                        ' Composite controls translate themselves from the language code. List
                        ' controls switch DisplayMember to the column named after the language,
                        ' and web browsers are left alone. Every other control takes the
                        ' translated Text.
                        If TypeOf myobjet Is ucDropDownCalandar Then
                            DirectCast(myobjet, ucDropDownCalandar).ChangeLang(m_user.CodeLangueCourrante)
                        ElseIf TypeOf myobjet Is EvrorenDataGridView Then
                            DirectCast(myobjet, EvrorenDataGridView).ChangeLangue(m_user.CodeLangueCourrante)
                        ElseIf TypeOf (myobjet) Is BoundCheckedListBox Then
                            CType(myobjet, BoundCheckedListBox).ChangeLangue(m_user.CodeLangueCourrante)

                        ElseIf TypeOf myobjet Is System.Windows.Forms.ListControl Then
                            CType(myobjet, System.Windows.Forms.ListControl).DisplayMember = m_user.LangueCourrante.ToString
                        ElseIf TypeOf myobjet Is System.Windows.Forms.WebBrowser Then

                        Else


                            myobjet.Text = item.TextLng(m_user.LangueCourrante).ToString


                        End If
                    End If
                Catch ex As Exception

                End Try

            Next
        End If

        If m_lstListBoxDeLaForm IsNot Nothing Then
            ' For an ArrayList of cLangue, DisplayMember becomes the language name. For table or
            ' view sources, the two-character language suffix is swapped only when it equals the
            ' previous code in m_CodeLangueCourrante; moving from FR to EN turns "NomFR" into
            ' "NomEN".
            For Each mylist As ListControl In m_lstListBoxDeLaForm

                If TypeOf (mylist.DataSource) Is ArrayList Then
                    If DirectCast(mylist.DataSource, ArrayList).Count > 0 Then
                        If TypeOf (DirectCast(mylist.DataSource, ArrayList)(0)) Is cLangue Then
                            mylist.DisplayMember = m_user.LangueCourrante.ToString

                        End If
                    End If
                ElseIf TypeOf (mylist.DataSource) Is DataTable Or TypeOf (mylist.DataSource) Is cEvrorenDataTable Then
                    If mylist.DisplayMember.Length > 0 Then
                        If mylist.DisplayMember.Substring(mylist.DisplayMember.Length - 2) = m_CodeLangueCourrante Then
                            mylist.DisplayMember = mylist.DisplayMember.Substring(0, mylist.DisplayMember.Length - 2) & m_user.CodeLangueCourrante

                        End If
                    End If
                ElseIf TypeOf (mylist.DataSource) Is DataView Then
                    If mylist.DisplayMember.Length > 0 Then
                        If mylist.DisplayMember.Substring(mylist.DisplayMember.Length - 2) = m_CodeLangueCourrante Then
                            mylist.DisplayMember = mylist.DisplayMember.Substring(0, mylist.DisplayMember.Length - 2) & m_user.CodeLangueCourrante

                        End If
                    End If
                End If
            Next
        End If

        If m_lstDetagridDeLaForm IsNot Nothing Then
            For Each myGrid As EvrorenDataGridView In m_lstDetagridDeLaForm
                myGrid.ChangeLangue(m_user.CodeLangueCourrante)
            Next
        End If

        If m_lstDropDownDate IsNot Nothing Then

            For Each item As ucDropDownCalandar In m_lstDropDownDate
                item.ChangeLang(m_user.CodeLangueCourrante)
                item.Refresh()

            Next
        End If
        ' The log button text is set in code rather than from the translation table: French for
        ' Français, English for every other language.
        If Not tssLog Is Nothing Then
            If m_user.LangueCourrante = e_Langue.Français Then
                tssLog.Text = "Créer une archive"
            Else
                tssLog.Text = "Create a logs"

            End If

        End If

        ' Listeners are told the new ID, language name and code only after all controls are
        ' updated.
        RaiseEvent ChangingLanguage(idNewLangue, m_user.LangueCourrante.ToString(), m_user.CodeLangueCourrante)

        ' Stored last because the DisplayMember rewrite above compares suffixes against the
        ' previous code. Updating earlier would make this switch miss the old suffix.
        m_LangueCourrante = m_user.LangueCourrante
        m_CodeLangueCourrante = m_user.CodeLangueCourrante


    End Sub

    Protected Overridable Sub loadDroit(ByRef user As cEmployee)

    End Sub

    Public Event ChangingLanguage(idNewLangue As Integer, strNewLangue As String, strNewCode As String)

#End Region

    Private Sub EvrorenForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Shortcuts: Ctrl+Alt+U only shows a notice, and Enter moves to the next control. Ctrl+F
        ' raises RechercheClick, Alt+L raises CreateNewLog while the log button is visible, and
        ' Ctrl+F4 or Ctrl+W closes the form.
        If e.Alt = True And e.Control = True And e.KeyCode = Keys.U Then
            MessageBox.Show("Function De changement de User avenir!!")
            Exit Sub
        ElseIf e.KeyCode = Keys.Enter Then
            If Not IsNothing(Me.ActiveControl) Then

                ' Enter becomes Tab only for controls implementing ITabOnEnterPossible with
                ' TabOnEnter set. A multiline EvrorenTextbox keeps Enter for new lines. The key is
                ' marked handled and suppressed so the control does not also receive it.
                If TypeOf Me.ActiveControl Is ITabOnEnterPossible AndAlso CType(Me.ActiveControl, ITabOnEnterPossible).TabOnEnter Then

                    If TypeOf (Me.ActiveControl) IsNot EvrorenTextbox Or (TypeOf (Me.ActiveControl) Is EvrorenTextbox AndAlso CType(Me.ActiveControl, EvrorenTextbox).Multiline = False) Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        SendKeys.Send("{TAB}")

                    End If
                End If

            End If
            Exit Sub
        ElseIf e.Control = True AndAlso e.KeyCode = Keys.F Then

            RaiseEvent RechercheClick(Me, New EventArgs)
            Exit Sub
        ElseIf e.Alt = True AndAlso e.KeyCode = Keys.L Then
            If tssLog.Visible = True Then
                RaiseEvent CreateNewLog(Me, New EventArgs)
            End If

        ElseIf (e.Control = True AndAlso e.KeyCode = Keys.F4) Or (e.Control = True AndAlso e.KeyCode = Keys.W) Then
            ' Keyboard closing needs a tab host whose selected tab is not the first. A standalone
            ' form, or one whose host shows tab 0, stays open.
            If m_TabMaster IsNot Nothing AndAlso m_TabMaster.TabControl1.SelectedIndex > 0 Then
                Me.Close()
            End If

        End If


    End Sub


#End Region

#Region "Gestion des Informations de la fiche"

    Private Sub tsslMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsslMessage.Click
        ' Only a non-empty status message opens the task list.
        If Not tsslMessage.Text.IsNullOrEmpty Then
            mEvroren.ShowTaskListFuction.Invoke()

        End If

    End Sub


    Private Sub TraductionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TraductionToolStripMenuItem.Click

        ' The translation editor receives this form. GS_OpenForm gets a key made of this form's
        ' Name followed by "Traduction".
        Dim frmTraduisez As New frmTraduction(Me)

        mEvroren.GS_OpenForm(frmTraduisez, Me.Name & "Traduction", True)
    End Sub

    Public Sub ShowMe(ByVal Myself As String)

        ' Walks a dotted path of child control names from the form, such as
        ' "tabMain.tabPage1.txtNom", and focuses the control found.
        Dim [ctrl] As Control = Me
        For Each item As String In Split(Myself, ".")
            ctrl = [ctrl].Controls(item)

        Next
        If Not IsNothing(ctrl) Then
            ctrl.Focus()

        End If


    End Sub

    Private Sub ChangeMyBackColor(ByVal newcolor As Color)
        Me.BackColor = newcolor

    End Sub

    Public Sub ShowMessage(ByVal Args As Object)
        Try

            ' Runs as this form's entry in the shared g_ShowMessages dictionary and shows Args
            ' through ToString. An InvalidOperationException while writing the label is ignored.
            tsslMessage.Text = Args.ToString

        Catch ex As InvalidOperationException
        End Try
    End Sub

    Public Delegate Sub SetMessageDelegate(ByVal message As String)

    Public Delegate Sub SetColorsDelegate(ByVal BackColor As Color, ByVal ForeColor As Color)
    Private Sub SetColors(ByVal BackColor As Color, ByVal ForeColor As Color)
        Try
            ' A call from another thread is marshalled to the strip's UI thread by re-invoking
            ' this method, which then takes the direct path below. Any error is ignored.
            If ssBottomData.InvokeRequired = True Then
                ssBottomData.Invoke(New SetColorsDelegate(AddressOf SetColors), BackColor, ForeColor)
                Exit Sub
            End If

            tsslMessage.BackColor = BackColor
            tsslMessage.ForeColor = ForeColor
        Catch ex As Exception

        End Try
    End Sub

    Public Delegate Function GetColorsDelegate() As System.Drawing.Color()
    Private Function GetColors() As System.Drawing.Color()

        Try
            ' Same marshalling as SetColors. Index 0 holds the back colour and index 1 the fore
            ' colour. On any error the defaults SystemColors.Control and Black are returned.
            If ssBottomData.InvokeRequired = True Then
                Return ssBottomData.Invoke(New GetColorsDelegate(AddressOf GetColors))
            End If

            Dim colorArr(1) As System.Drawing.Color

            colorArr(0) = tsslMessage.BackColor
            colorArr(1) = tsslMessage.ForeColor

            Return colorArr

        Catch ex As Exception
            Dim colorArr(1) As System.Drawing.Color
            colorArr(0) = System.Drawing.SystemColors.Control
            colorArr(1) = System.Drawing.Color.Black
            Return colorArr
        End Try

    End Function


#End Region

#Region "Gestion de Detach-Attach"


    Private Sub DetachToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetachToolStripMenuItem.Click



        ' Hands the form and its current container to the tab host to float it; the Attach item
        ' docks it back.
        If Not IsNothing(m_TabMaster) Then
            m_TabMaster.UndockMe(Me, Me.Parent)
        End If
    End Sub

    Private Sub AtachToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AtachtToolStripMenuItem.Click

        If Not IsNothing(m_TabMaster) Then
            m_TabMaster.DocMe(Me)
        End If

    End Sub

    Private Sub EvrorenForm_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        ' A form without a parent is floating, so only Attach is offered; a form with a parent
        ' offers only Detach.
        If IsNothing(Me.Parent) Then
            AtachtToolStripMenuItem.Visible = True
            DetachToolStripMenuItem.Visible = False
        Else
            AtachtToolStripMenuItem.Visible = False
            DetachToolStripMenuItem.Visible = True
        End If
    End Sub

    Private Sub EvrorenForm_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        If TypeOf (sender) Is EvrorenTextbox AndAlso CType(sender, EvrorenTextbox).Multiline Then
            Exit Sub
        End If

        ' Enter is turned into Tab and waited for, except when the sender is a multiline
        ' EvrorenTextbox.
        If e.KeyCode = Keys.Enter Then

            SendKeys.SendWait("{TAB}")
        End If
    End Sub
#End Region

#Region "Tool Bar"

    Private Sub ToolStripSplitButton1_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tssWindowsOption.ButtonClick

    End Sub

    Private Sub CouleurToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CouleurToolStripMenuItem.Click
        Dim OldColor As Color = Me.BackColor
        ' The picker raises ColorChanged while open, which recolours the form live. OK saves the
        ' shown colour to the user's profile; cancel restores the colour captured before.
        ColorDialog1 = New frmColorPicker(OldColor.R, OldColor.G, OldColor.B)
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If m_user IsNot Nothing Then
                m_user.GetBackFormColor = Me.BackColor
                m_user.SaveBackFormColor()
            End If
        Else
            Me.BackColor = OldColor
        End If
    End Sub

    Private Sub ColorDialog1_ColorChanged(ByVal NewColor As System.Drawing.Color) Handles ColorDialog1.ColorChanged
        Me.BackColor = NewColor
    End Sub

    Private Sub BackGroundToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackGroundToolStripMenuItem.Click

        Dim myoFileDiag As New OpenFileDialog

        If myoFileDiag.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Dir returns "" for a missing file, so only an existing file is loaded. The image is
            ' read from the opened stream, and any failure shows a generic message.
            If Dir(myoFileDiag.FileName) <> "" Then
                Try
                    Dim myIm As Image = Image.FromStream(myoFileDiag.OpenFile())
                    Me.BackgroundImage = myIm

                Catch ex As Exception
                    MsgBox("Erreur")

                End Try
            End If


        End If


    End Sub

#End Region

    Private m_TextOnglet As String = ""
    Private m_TextOngletParam() As String = {}

    Public Property TextOnglet() As String
        Get
            Return m_TextOnglet

        End Get
        Set(ByVal value As String)
            m_TextOnglet = value
        End Set
    End Property

    Public Property TextOngletParam() As Object
        Get
            Return m_TextOngletParam
        End Get
        Set(ByVal value As Object)
            ' The property takes Object but stores it cast to String(), so only a String array or
            ' Nothing can be assigned. ChangerLangue formats MeText and MeTextOnglet with it.
            m_TextOngletParam = CType(value, String())
        End Set
    End Property

    Public Property HelpPage As String
        Get
            Return m_HelpPage
        End Get
        Set(value As String)
            ' A blank or whitespace value disables the help button, since tssAide_Click has
            ' nothing to open.
            If value.Trim <> "" Then
                Me.tssAide.Enabled = True
            Else
                Me.tssAide.Enabled = False
            End If
            m_HelpPage = value.ToString
        End Set
    End Property

    Public Property ssBotomVisible() As Boolean
        Get
            Return ssBotomHisVisible
        End Get
        Set(ByVal value As Boolean)
            ssBotomHisVisible = value
            ' Shows or hides the bottom status strip together with the stored flag.
            ssBottomData.Visible = ssBotomHisVisible
        End Set
    End Property

    Public ReadOnly Property DarkBackColor As Color
        Get
            ' Scales each colour channel to 90% and keeps alpha. The Double result is rounded when
            ' converted to Integer; R = 247 gives 222.3, stored as 222.
            Return Color.FromArgb(BackColor.A, BackColor.R * 0.9, BackColor.G * 0.9, BackColor.B * 0.9)
        End Get
    End Property



    Private Sub tssAide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tssAide.Click
        ' Opens the help page in its own viewer window with the help icon, passing the accounting
        ' flag.
        If m_HelpPage.Trim <> "" Then

            Dim newTab As New frmEvrorenWebViewer(m_HelpPage, EstComptabilite)
            newTab.Icon = My.Resources.Aide
            newTab.Show()

        End If
    End Sub
#Region "Dispose et Nettoyage"


    Private Sub EvrorenForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A tab-hosted form also closes its container tab page, unless it sits directly in the
        ' EvrorenDockTabcontrol.
        If Not IsNothing(m_TabMaster) AndAlso Me.InTab = True Then
            If Not IsNothing(Me.Parent) AndAlso TypeOf (Me.Parent) IsNot EvrorenDockTabcontrol Then

                m_TabMaster.CloseThisTab(Me.Parent)
            End If
        End If

        ' With open/close logging on and settings loaded, the open-event record is updated with
        ' the current IDs and then closed. Absent optional IDs are sent as the text "NULL". Policy
        ' IDs go as a comma list, so {4, 9} becomes "4,9".
        If Me.LogInformation IsNot Nothing AndAlso Me.LogInformation.LogOpenCloseEvent Then
            Dim UserID As Integer = 0
            If m_user IsNot Nothing Then
                UserID = m_user.ID
            End If
            If G_Settings.Count > 0 Then
                EvenementTemporel.UpdateEvenement(G_DBConnection, Me.LogInformation.OpenEventID, IIf(Me.LogInformation.ParentLogginID.HasValue, Me.LogInformation.ParentLogginID.GetValueOrDefault(0).ToString, "NULL").ToString, UserID, IIf(Me.LogInformation.ClientID.HasValue, Me.LogInformation.ClientID.GetValueOrDefault(0).ToString, "NULL").ToString, IIf(Me.LogInformation.FicheClientID.HasValue, Me.LogInformation.FicheClientID.GetValueOrDefault(0).ToString, "NULL").ToString, If(Me.LogInformation.PoliceIDs IsNot Nothing AndAlso Me.LogInformation.PoliceIDs.Any, String.Join(",", Me.LogInformation.PoliceIDs), "NULL").ToString, Me.Name)
                EvenementTemporel.FermerEvenement(G_DBConnection, Me.LogInformation.OpenEventID)

            End If

        End If
        ' Lets pending window messages, such as those from closing the tab page, be processed
        ' before the handler returns.
        Application.DoEvents()
    End Sub

    Private Sub DisposeInterne()
        ' Empties every tracking list and dictionary and disposes the status strip and toolbar
        ' items. It then drops the references to the tab host, the log data and the user.
        If m_ListeChangement IsNot Nothing Then
            m_ListeChangement.Clear()
        End If
        If m_lstLangueControl IsNot Nothing Then
            m_lstLangueControl.Clear()
        End If
        If m_lstListBoxDeLaForm IsNot Nothing Then
            m_lstListBoxDeLaForm.Clear()
        End If
        If m_lstDetagridDeLaForm IsNot Nothing Then
            m_lstDetagridDeLaForm.Clear()
        End If
        If m_lstDropDownDate IsNot Nothing Then
            m_lstDropDownDate.Clear()
        End If
        If m_lstGroupRadioButton IsNot Nothing Then
            m_lstGroupRadioButton.Clear()
        End If
        If m_CustomString IsNot Nothing Then
            m_CustomString.Clear()
        End If
        If m_CustomStringUsed IsNot Nothing Then
            m_CustomStringUsed.Clear()
        End If
        If arrItemResize IsNot Nothing Then
            arrItemResize.Clear()
        End If
        MyFormresizer = Nothing

        If ssBottomData IsNot Nothing Then
            Try
                ssBottomData.Dispose()
                ssBottomData = Nothing
            Catch ex As Exception
                ssBottomData = Nothing
            End Try
        End If

        If ssBottomData IsNot Nothing Then
            ssBottomData.Dispose()
            ssBottomData = Nothing
        End If
        If tssZoom IsNot Nothing Then
            tssZoom.Dispose()
            tssZoom = Nothing
        End If
        If ToolStripMenuItem4 IsNot Nothing Then
            ToolStripMenuItem4.Dispose()
            ToolStripMenuItem4 = Nothing
        End If
        If ToolStripMenuItem3 IsNot Nothing Then
            ToolStripMenuItem3.Dispose()
            ToolStripMenuItem3 = Nothing
        End If
        If tsdbLangues IsNot Nothing Then
            tsdbLangues.Dispose()
            tsdbLangues = Nothing
        End If
        If ToolStripMenuItem2 IsNot Nothing Then
            ToolStripMenuItem2.Dispose()
            ToolStripMenuItem2 = Nothing
        End If
        If tsslMessage IsNot Nothing Then
            tsslMessage.Dispose()
            tsslMessage = Nothing
        End If
        If tssWindowsOption IsNot Nothing Then
            tssWindowsOption.Dispose()
            tssWindowsOption = Nothing
        End If
        If TraductionToolStripMenuItem IsNot Nothing Then
            TraductionToolStripMenuItem.Dispose()
            TraductionToolStripMenuItem = Nothing
        End If
        If ColorDialog1 IsNot Nothing Then
            ColorDialog1.Dispose()
            ColorDialog1 = Nothing
        End If
        If CouleurToolStripMenuItem IsNot Nothing Then
            CouleurToolStripMenuItem.Dispose()
            CouleurToolStripMenuItem = Nothing
        End If
        If AtachtToolStripMenuItem IsNot Nothing Then
            AtachtToolStripMenuItem.Dispose()
            AtachtToolStripMenuItem = Nothing
        End If
        If DetachToolStripMenuItem IsNot Nothing Then
            DetachToolStripMenuItem.Dispose()
            DetachToolStripMenuItem = Nothing
        End If
        If m_TabMaster IsNot Nothing Then
            m_TabMaster = Nothing
        End If
        If BackGroundToolStripMenuItem IsNot Nothing Then
            BackGroundToolStripMenuItem.Dispose()
            BackGroundToolStripMenuItem = Nothing
        End If
        If tssAide IsNot Nothing Then
            tssAide.Dispose()
            tssAide = Nothing
        End If
        If tssRecherche IsNot Nothing Then
            tssRecherche.Dispose()
            tssRecherche = Nothing
        End If
        If tssLog IsNot Nothing Then
            tssLog.Dispose()
            tssLog = Nothing
        End If
        If CopyLangue IsNot Nothing Then
            CopyLangue.Clear()
            CopyLangue = Nothing
        End If
        If LogInformation IsNot Nothing AndAlso LogInformation.PoliceIDs IsNot Nothing Then
            LogInformation.PoliceIDs.Clear()
            LogInformation.PoliceIDs = Nothing
        End If
        LogInformation = Nothing
        m_TextOngletParam = Nothing
        FocusedControl = Nothing
        m_user = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Owner-draw handler for EvrorenCombobox. It draws the background, fills the bounds with the
    ''' combo's SelectColor when the item is selected, draws the item text and then the focus
    ''' rectangle. When TextColorColumn is set, each item must be a DataRowView whose column holds
    ''' the text colour as "A,R,G,B".
    ''' </summary>
    Private Sub EvrorenCombobox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Draw the background of the DropDownList at the current 
        ' item position and size.
        e.DrawBackground()
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            Using mySelectBrush As New SolidBrush(DirectCast(sender, EvrorenCombobox).SelectColor)
                e.Graphics.FillRectangle(mySelectBrush, e.Bounds)
            End Using

        End If

        ' Draw the current item's text.
        If e.Index > -1 Then
            Dim strFore As String = ""
            Dim myForeColor As Color
            If DirectCast(sender, EvrorenCombobox).TextColorColumn.Trim <> "" Then
                strFore = CType(DirectCast(sender, EvrorenCombobox).Items(e.Index), DataRowView)(DirectCast(sender, EvrorenCombobox).TextColorColumn).ToString
                myForeColor = GetColor(strFore)
            Else
                myForeColor = DirectCast(sender, EvrorenCombobox).ForeColor
            End If


            Using mybrushForFore As New SolidBrush(myForeColor)
                e.Graphics.DrawString(DirectCast(sender, EvrorenCombobox).GetItemText(DirectCast(sender, EvrorenCombobox).Items(e.Index)), e.Font, mybrushForFore, e.Bounds)
            End Using

        End If

        e.DrawFocusRectangle()
    End Sub

    Private Function GetColor(ByVal Couleur As String) As Color
        Dim myColor As Color
        ' Needs at least four comma-separated parts, read as alpha, red, green, blue;
        ' "255,0,0,128" gives opaque dark blue. Fewer parts give Black, extra parts are ignored,
        ' and a non-numeric part throws from CInt.
        Dim TableOfColor() = Split(Couleur, ",")
        If TableOfColor.Count > 3 Then
            myColor = Color.FromArgb(CInt(TableOfColor(0)), CInt(TableOfColor(1)), CInt(TableOfColor(2)), CInt(TableOfColor(3)))
        Else
            myColor = Color.Black

        End If
        Return myColor

    End Function

    Public Overridable Sub UpdateFicheClientFileUploading(ByVal p1 As String)

    End Sub

#Region "Recherche Global"

    Public Event RechercheClick(ByVal sender As Object, ByVal e As EventArgs)

    Public Property RechercheVisible As Boolean
        Get
            ' Shows or hides the global-search toolbar button; clicking it raises RechercheClick.
            Return tssRecherche.Visible
        End Get
        Set(value As Boolean)
            tssRecherche.Visible = value
        End Set
    End Property

#End Region

#Region "Recherche Police"
    Public Event RecherchePolice(NoPol As String)

    Public Sub RecherchePoliceSub(NoPol As String)
        ' Lets other code raise RecherchePolice through this form.
        RaiseEvent RecherchePolice(NoPol)
    End Sub
#End Region

    Private Sub tssRecherche_Click(sender As Object, e As System.EventArgs) Handles tssRecherche.Click
        RaiseEvent RechercheClick(sender, e)
    End Sub

    Private Sub EvrorenForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Clears any message written to the status strip during construction and loading.
        tsslMessage.Text = String.Empty
    End Sub

    Private Function GetFormName() As String
        Return mEvroren.StripName(Me.Name)
    End Function

    Public Sub VerifSizeForm()
        Dim mySQL As String
        Dim dt As cEvrorenDataTable

        mySQL = "SELECT PKPossibleFormNameSizePreference" & vbNewLine & _
                "FROM PossibleFormNameSizePreference" & vbNewLine & _
                "WHERE FormName = '{0}'"
        ' Two lookups: first the form's registered name row, then the current user's saved size
        ' for it. Nothing changes when the name is not registered or the user has no row. The name
        ' is embedded with single quotes doubled, so O'Brien becomes O''Brien.
        FKPossibleFormNameSizePreference = EvrorenCInt(G_DBConnection.GetDataScalar(String.Format(mySQL, GetFormName.Replace("'", "''")), 0), 0)
        If FKPossibleFormNameSizePreference > 0 Then
            'Verification si la fiche a deja un modele utlisateur
            mySQL = "SELECT PKFormSizePreference," & vbNewLine & _
            "Height," & vbNewLine & _
            "Width," & vbNewLine & _
            "PositionX," & vbNewLine & _
            "PositionY," & vbNewLine & _
            "IsFullScreen" & vbNewLine & _
            "FROM FormSizePreference" & vbNewLine & _
            "WHERE FKPossibleFormNameSizePreference = {0}" & vbNewLine & _
            "  AND FKEmployer = {1};"

            dt = G_DBConnection.GetDataTable(String.Format(mySQL, FKPossibleFormNameSizePreference, m_user.ID), False)

            If dt.Rows.Count > 0 Then
                FKFormSizePreference = EvrorenCInt(dt.Rows(0)("PKFormSizePreference"), 0)

                ' Full screen maximises the tab host's parent window for a hosted form, or the
                ' form itself otherwise. A normal state restores the size on the same window, but
                ' the position only for a standalone form.
                If CType(dt.Rows(0)("IsFullScreen"), Boolean) Then
                    If m_TabMaster IsNot Nothing Then
                        m_TabMaster.ParentForm.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Maximized
                    End If
                Else
                    If m_TabMaster IsNot Nothing Then
                        m_TabMaster.ParentForm.Height = EvrorenCInt(dt.Rows(0)("Height"), 0)
                        m_TabMaster.ParentForm.Width = EvrorenCInt(dt.Rows(0)("Width"), 0)
                    Else
                        Me.Height = EvrorenCInt(dt.Rows(0)("Height"), 0)
                        Me.Width = EvrorenCInt(dt.Rows(0)("Width"), 0)
                        Me.Location = New Point(EvrorenCInt(dt.Rows(0)("PositionX"), 0), EvrorenCInt(dt.Rows(0)("PositionY"), 0))
                    End If

                End If


            End If
            dt = Nothing

        End If


    End Sub


    Public Function getCipheringKey() As String
        ' The Licences lookup happens only while m_keyextra is Yes, and the ID modulo 5 replaces
        ' it. Later calls reuse that value unless the remainder maps back to Yes. ID 12 gives 12
        ' Mod 5 = 2, the KeyCipher member with value 2.
        If m_keyextra = KeyCipher.Yes Then
            m_keyextra = CType((CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT ID FROM Licences")) Mod 5), KeyCipher)

        End If
        Return m_cypherKey.Replace("e", m_keyextra.ToString)
    End Function
    ''' <summary>La même règle, le KeyCipher choisi par l'ID donné (ChangementIni de 002).</summary>
    Public Shared Function getCipheringKey(ByVal ID As Integer) As String
        ' ID 7 gives 7 Mod 5 = 2. A negative ID gives a negative remainder, so -7 gives -2.
        Return CypherKey.Replace("e", CType(ID Mod 5, KeyCipher).ToString)
    End Function

    Private Sub ToolStripStatusLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tssLog.Click
        RaiseEvent CreateNewLog(sender, e)

    End Sub

    Private Sub DisposeEventSupplementaire()
        If Not IsNothing(m_ListEventSupplementaire) Then
            ' Detaches each recorded handler using its stored delegate and event kind, then
            ' empties the list and sets it to Nothing. SetAjoutEventPonctuel must therefore not
            ' run after the form has closed.
            For i As Integer = 0 To m_ListEventSupplementaire.Count - 1 Step 1
                Dim item As MesEvents = m_ListEventSupplementaire(i)
                Select Case item.ev
                    Case MesHandles.GotFocus
                        RemoveHandler DirectCast(m_ListEventSupplementaire(i), MesEvents).ctr.GotFocus, DirectCast(m_ListEventSupplementaire(i), MesEvents).add
                    Case MesHandles.LostFocus
                        RemoveHandler DirectCast(m_ListEventSupplementaire(i), MesEvents).ctr.LostFocus, DirectCast(m_ListEventSupplementaire(i), MesEvents).add

                    Case MesHandles.Click
                        RemoveHandler DirectCast(m_ListEventSupplementaire(i), MesEvents).ctr.Click, DirectCast(m_ListEventSupplementaire(i), MesEvents).add

                    Case MesHandles.ColorChanged
                        MsgBox("comment remove colorchanged")
                End Select
                m_ListEventSupplementaire.Item(i).Clear()
                m_ListEventSupplementaire(i) = Nothing
            Next

            m_ListEventSupplementaire.Clear()
            m_ListEventSupplementaire = Nothing
        End If

    End Sub

    ''' <summary>
    ''' One attached handler: the control, which event, and the delegate. RemoveHandler needs all
    ''' three later.
    ''' </summary>
    Private Structure MesEvents

        ''Mes Event dans la fiche 
        Dim ctr As Control
        Dim ev As MesHandles
        Dim [add] As EventHandler

        Public Sub New(ByRef ctrl As Control, ByVal eve As MesHandles, ByVal addr As EventHandler)

            ctr = ctrl
            ev = eve
            add = addr
        End Sub

        Public Sub Clear()

            ctr = Nothing
            Me.ev = Nothing
            [add] = Nothing

        End Sub

    End Structure
    Private m_ListEventSupplementaire As New List(Of MesEvents)
    ''' <summary>
    ''' Event kinds recorded in MesEvents; DisposeEventSupplementaire picks the RemoveHandler target
    ''' from it.
    ''' </summary>
    Private Enum MesHandles
        GotFocus
        LostFocus
        Click
        ColorChanged

    End Enum

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        ' The base raises Closed first; the change-tracking handlers are detached afterwards.
        DisposeEventSupplementaire()


    End Sub

    Protected Sub SetDataBinding(propriete As String, ParamArray controls() As Control)
        ' Convenience overload taking the property name first and the controls as a parameter
        ' list, such as SetDataBinding("BackColor", lbl1, lbl2).
        SetDataBinding(controls.ToList, propriete)
    End Sub

    Protected Sub SetDataBinding(list As List(Of Control), propriete As String)
        For Each crt As Control In list
            ' Binds the named property of each control to the property of the same name on this
            ' form. Controls already binding that property are skipped, which avoids the exception
            ' a duplicate binding raises.
            If Not crt.DataBindings.Cast(Of Binding).ToList.Any(Function(i) i.PropertyName = propriete) Then
                crt.DataBindings.Add(propriete, Me, propriete)
            End If
        Next

    End Sub

    Protected Sub GrossirFont(ctr As Control)
        If TypeOf ctr Is Label Or TypeOf ctr Is TextBox Or TypeOf ctr Is ComboBox Or TypeOf ctr Is CheckBox Or TypeOf ctr Is RadioButton Or TypeOf ctr Is DataGridView Or TypeOf ctr Is ListBox Then
            ' Label, TextBox, ComboBox, CheckBox, RadioButton, DataGridView and ListBox controls
            ' get Microsoft Sans Serif at the rounded size times 1.28. Size 8.25 rounds to 8 and
            ' becomes 10.24; with banker's rounding 8.5 also gives 8.
            ctr.Font = New Font("Microsoft Sans Serif", CSng(Math.Round(ctr.Font.Size, 0) * 1.28), ctr.Font.Style)
        End If

        ' Recurses into every child, whatever its type, so nested text controls are enlarged too.
        For Each crt As Control In ctr.Controls
            GrossirFont(crt)
        Next

    End Sub
    Public Event ModifierTache(PkTache As Integer, ByRef m_LigneTache As DataRow)

    Friend Sub EditTache(PkTache As Integer, ByRef m_LigneTache As DataRow)
        RaiseEvent ModifierTache(PkTache, m_LigneTache)
    End Sub
    Public Event LesDroitsOnChanger()

    Private Sub m_user_MesDroitsOnChanger() Handles m_user.MesDroitsOnChanger
        ' Forwards the user object's rights change as this form's own event.
        RaiseEvent LesDroitsOnChanger()
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        LeResize(1)
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        LeResize(1.15)
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        LeResize(1.28)
    End Sub

    Private Sub LeResize(scale As Decimal)
        ' frmEMail and the five named form types are never rescaled.
        If TypeOf Me Is frmEMail Then
            Exit Sub
        End If

        Dim formname As String = TypeName(Me)
        If formname.[In](New String() {"frmGestionUser_Admin", "frmGestionUser_RapportRights", "frmGestionUser_User", "frmeDocs", "frmSomComptabiliteDiplay"}) Then
            Exit Sub
        End If
        ' Hidden while resizing so the intermediate layouts are not shown.
        Me.Visible = False

        ' A tab-hosted form is undocked first and docked back at the end.
        ' frmConsultationFicheClient is excluded and is instead resized through its parent form.
        If Not IsNothing(m_TabMaster) And TypeName(Me).ToUpper <> "frmConsultationFicheClient".ToUpper Then


            Application.DoEvents()
            m_TabMaster.UndockMe(Me, Me.Parent)
            Application.DoEvents()
        End If

        Me.SuspendLayout()
        ' Snapshots are retaken with Replace = True, so every Resizer reflects the current sizes
        ' before scaling.
        arrItemResize.Clear()


        setAjoutEventPoncFC(Me, True)

        Dim olddock As System.Windows.Forms.DockStyle = Me.Dock
        ' Docking is switched off on the form, and each control except TabPages is set to plain
        ' top-left anchoring. Growing one control then cannot move or stretch others before their
        ' own ratio is applied.
        If TypeName(Me).ToUpper <> "frmConsultationFicheClient".ToUpper Then
            Me.Dock = 0
        End If

        For Each item As KeyValuePair(Of Control, Resizer) In arrItemResize
            If Not TypeOf item.Key Is TabPage Then
                item.Key.Dock = 0
                item.Key.Anchor = AnchorStyles.Left Or AnchorStyles.Top
                If item.Key.Dock <> 0 Then


                    If TypeOf item.Key Is DataGridView Then
                        item.Key.Anchor = AnchorStyles.Left Or AnchorStyles.Top

                    ElseIf Not TypeOf item.Key Is ucPILigne Then
                        item.Key.Anchor = AnchorStyles.Left Or AnchorStyles.Top

                    End If

                End If

            End If

        Next
        If TypeName(Me).ToUpper = "frmConsultationFicheClient".ToUpper Then
            Me.ParentForm.Size = New System.Drawing.Size(CInt(Me.ParentForm.Width * scale), CInt(Me.ParentForm.Height * scale))
        End If
        ' Form size and minimum size grow by the same factor; 800 × 600 at 1.15 becomes 920 × 690.
        Me.Size = New System.Drawing.Size(CInt(Me.Width * scale), CInt(Me.Height * scale))
        Me.MinimumSize = New System.Drawing.Size(CInt(Me.MinimumSize.Width * scale), CInt(Me.MinimumSize.Height * scale))
        Application.DoEvents()


        ' Every control except the form is scaled through its Resizer. A ucPILigne's children
        ' first get the font stored in the ucPILigne's Resizer.
        For Each item As KeyValuePair(Of Control, Resizer) In arrItemResize
            If item.Key IsNot Me Then
                If TypeOf item.Key Is ucPILigne Then
                    For Each ctrl As Control In item.Key.Controls
                        ctrl.Font = New Font(item.Value.MyFontType, item.Value.MyFont)
                    Next

                End If
                item.Value.ResizeRatio(item.Key, scale)
            End If


        Next
        Application.DoEvents()
        ' Third pass restores each control's Anchor and Dock from its Resizer's myAnchor and
        ' myDock, so layout behaves as before once scaling is done.
        For Each item As KeyValuePair(Of Control, Resizer) In arrItemResize
            If Not TypeOf item.Key Is TabPage Then
                item.Key.Anchor = item.Value.myAnchor
                item.Key.Dock = item.Value.myDock
                If item.Key.Dock <> 0 Then
                    If Not TypeOf item.Key Is ucPILigne Then
                        item.Key.Anchor = item.Value.myAnchor
                    End If

                End If
            End If

        Next


        CurrentScale = scale


        If TypeName(Me).ToUpper <> "frmConsultationFicheClient".ToUpper Then
            Me.Dock = olddock
        End If

        Me.ResumeLayout()

        If Not IsNothing(m_TabMaster) And TypeName(Me).ToUpper <> "frmConsultationFicheClient".ToUpper Then

            Application.DoEvents()
            m_TabMaster.DocMe(Me)
            Application.DoEvents()
        End If
        ' The snapshots are released, and the zoom button is hidden after a rescale.
        arrItemResize.Clear()

        If Not tssZoom Is Nothing Then
            tssZoom.Visible = False
        End If

        Me.Visible = True
    End Sub


    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Int32, ByVal dwMaximumWorkingSetSize As Int32) As Integer
    Public Function SaveMemory() As Integer
        Try
            ' Passing -1 for both sizes asks Windows to trim the process working set. The API
            ' returns nonzero on success.
            Return SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)
        Catch ex As EntryPointNotFoundException
            ' Outside Windows (Mono) kernel32 has no working set to trim.
            Return 0
        End Try
    End Function

    Private Sub tssSaveFormPreference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tssSaveFormPreference.Click

        ' The first save for a form registers its name and keeps the new key. SavePreferenceForm
        ' then inserts or updates the per-user row.
        If FKPossibleFormNameSizePreference = 0 Then
            Dim colList As New Dictionary(Of String, String)
            colList.Add("FormName", GetFormName)
            FKPossibleFormNameSizePreference = G_DBConnection.Insert("PossibleFormNameSizePreference", colList)

        End If


        SavePreferenceForm()
    End Sub

    Private Sub SavePreferenceForm()
        Dim colList As New Dictionary(Of String, Object)
        ' A maximised form or maximised host window is saved as full screen only, so an update
        ' leaves the stored size and position unchanged. Otherwise size and location are saved
        ' with IsFullScreen False.
        If Me.WindowState = FormWindowState.Maximized Then
            colList.Add("IsFullScreen", True)
        ElseIf m_TabMaster IsNot Nothing AndAlso m_TabMaster.ParentForm.WindowState = FormWindowState.Maximized Then
            colList.Add("IsFullScreen", True)

        Else
            colList.Add("IsFullScreen", False)
            colList.Add("Width", Me.Width)
            colList.Add("Height", Me.Height)
            colList.Add("PositionX", Me.Location.X)
            colList.Add("PositionY", Me.Location.Y)
        End If

        ' The employee and form-name keys are written only on insert. Later saves update that row
        ' by its primary key.
        If FKFormSizePreference = 0 Then
            colList.Add("FKEmployer", m_user.ID)
            colList.Add("FKPossibleFormNameSizePreference", FKPossibleFormNameSizePreference)

            FKFormSizePreference = G_DBConnection.Insert("FormSizePreference", colList)

        Else
            G_DBConnection.Update("FormSizePreference", colList, "PKFormSizePreference = " & FKFormSizePreference, False)

        End If
        MsgBox("Préférence sauvegardé")
    End Sub
End Class
