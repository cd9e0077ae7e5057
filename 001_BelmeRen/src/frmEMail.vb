' Shows a list of email addresses as stacked ucEmailDisplay controls, loads them from the eMail
' table, lets the user add and remove entries, and writes them back. Rows belong to a client when
' the face type is Aucun, or otherwise to the record given by the face type and m_FKFace; this
' choice drives both LoadEmails and UpdateClientBD, so SetFKFace and SetTypeFace must be set
' before the form loads. AddRow subscribes the form to each control's events, and the form passes
' them on through its own events. SaveEmail saves every control, copies the main addresses to the
' owning table, then leaves active only the rows still shown.
Imports FonctionCSharp
Public Class frmEMail
    Inherits EvrorenForm

#Region "Declarations"
    ''' <summary>
    ''' Display order; RepositionUC recomputes every position from this order.
    ''' </summary>
    Private lstDisplay As New List(Of ucEmailDisplay)
    ''' <summary>
    ''' Removed controls that had a stored key (above zero), kept so their handlers are detached and
    ''' they are disposed when the form closes.
    ''' </summary>
    Private lstRemoved As New List(Of ucEmailDisplay)
    Private m_FKClient As Integer
    Private m_FKFace As Integer = 0
    Private m_FaceType As e_TypeFace = e_TypeFace.Aucun
    ''' <summary>
    ''' Y coordinate for the next control; zero means none placed yet, which AddRow uses to focus
    ''' the first one.
    ''' </summary>
    Private CurrentTop As Integer = 0
    Private LastSelectedMail As ucEmailDisplay
    Private MainMail As ucEmailDisplay
    Private minHeight As Integer = 80
    ''' <summary>
    ''' Negative keys for new unsaved rows (-1, then -2, ...), so they stay distinct and never match
    ''' a positive database key; removal uses the sign to tell stored rows from new ones.
    ''' </summary>
    Private fakeFKeMail As Integer = -1
#End Region

#Region "Events"
    Public Event mainModified(ByRef MailDisplay As ucEmailDisplay)

    Public Event EmailChange(ByVal eMail As List(Of String), ByVal eMailType As List(Of String))

    Public Event NoMoreFocused()
#End Region

#Region "Properties"

    ''' <summary>
    ''' Pushes the new client key to every control already shown.
    ''' </summary>
    Public WriteOnly Property ChangePKClient As Integer
        Set(ByVal value As Integer)
            m_FKClient = value
            UpdateClient()
        End Set
    End Property

    Public WriteOnly Property SetFKFace As Integer
        Set(ByVal value As Integer)
            m_FKFace = value
        End Set
    End Property

    Public WriteOnly Property SetTypeFace As e_TypeFace
        Set(ByVal value As e_TypeFace)
            m_FaceType = value
        End Set
    End Property

#End Region

#Region "Methodes"

    Private Sub UpdateClient()
        If lstDisplay.Count > 0 Then
            For Each UC As ucEmailDisplay In lstDisplay
                UC.FKClient = m_FKClient
            Next
        End If
    End Sub

    ''' <summary>
    ''' User and client key are stored before InitializeComponent; databind must come after it
    ''' because the labels exist only then.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, ByRef FKClient As Integer)

        m_user = user
        m_FKClient = FKClient

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        databind()
    End Sub

    Private Sub databind()

        ' The labels and panel follow the form's BackColor.
        lblEMail.DataBindings.Add("BackColor", Me, "BackColor")
        lblMain.DataBindings.Add("BackColor", Me, "BackColor")
        lblType.DataBindings.Add("BackColor", Me, "BackColor")
        lblC28.DataBindings.Add("BackColor", Me, "BackColor")
        lblInfoAdd.DataBindings.Add("BackColor", Me, "BackColor")
        pnlEmailDisplay.DataBindings.Add("BackColor", Me, "BackColor")

    End Sub

    Private Sub frmEMail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadEmails()
    End Sub

    Public Sub LoadEmails()

        ' {0} receives the owner filter; Main DESC lists main addresses first, so the first
        ' control, which gets focus, is a main one when any exist.
        Dim SQLQuerry As String = "SELECT PKeMail, eMail, FKeMailType, Main, FKClient, C28, InfoAdditionnel FROM eMail WHERE Actif = 1 {0} ORDER BY Main DESC"

        Dim EmailDataTable As cEvrorenDataTable
        Dim ListParameters As String

        ' Example: Aucun with client 12 gives " AND FaceType = 0 AND FKProp = 0 AND  FKClient =
        ' 12"; any other type filters by the type's numeric value and m_FKFace and ignores the
        ' client.
        Select Case (m_FaceType)
            Case e_TypeFace.Aucun
                ListParameters = " AND FaceType = 0 AND FKProp = 0 AND  FKClient = " & m_FKClient
            Case Else
                ListParameters = " AND FaceType = " & m_FaceType & " AND FKProp = " & m_FKFace
        End Select

        EmailDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(SQLQuerry, ListParameters), False)

        For Each row As DataRow In EmailDataTable.Rows
            AddRow(row)
        Next

        SetLogParameter()

    End Sub

    ''' <summary>
    ''' With a row, builds the control from its data; with Nothing, builds an empty control and
    ''' gives it the next fake key; either way it is stacked at CurrentTop.
    ''' </summary>
    Private Sub AddRow(Optional ByRef eMailRow As DataRow = Nothing)

        Me.pnlEmailDisplay.SuspendLayout()

        ' In a scrolled panel a Location is relative to the visible area, so scrolling to the top
        ' makes CurrentTop an absolute position.
        Me.pnlEmailDisplay.VerticalScroll.Value = 0
        Dim uc As ucEmailDisplay
        Dim Focused As Boolean = False


        If CurrentTop = 0 Then
            Focused = True
        End If


        uc = New ucEmailDisplay(eMailRow, m_FKClient, m_user.CodeLangueCourrante, Focused)

        uc.BackColor = Me.BackColor
        ' Leaves room for the vertical scrollbar so the control is not hidden under it.
        uc.Width = Me.pnlEmailDisplay.Width - SystemInformation.VerticalScrollBarWidth
        uc.Anchor = AnchorStyles.Top Or AnchorStyles.Left

        AddHandler uc.NewMainDecided, AddressOf MainChanged
        AddHandler uc.AsFocus, AddressOf focusedChanged
        AddHandler uc.eMailChanged, AddressOf emailTextChange
        AddHandler uc.NoMoreFocus, AddressOf btnAdd_LostFocus
        lstDisplay.Add(uc)
        
        uc.Location = New Point(0, CurrentTop)
        CurrentTop += uc.Height
        Me.pnlEmailDisplay.Controls.Add(uc)

        AdjustFormSize()

        If eMailRow Is Nothing Then
            uc.SetPKeMail = fakeFKeMail
            fakeFKeMail -= 1
        End If

        Me.pnlEmailDisplay.ResumeLayout()

    End Sub

    Private Sub RepositionUC()
        Me.pnlEmailDisplay.VerticalScroll.Value = 0
        CurrentTop = 0
        For Each uc As ucEmailDisplay In lstDisplay
            uc.Location = New Point(0, CurrentTop)
            CurrentTop += uc.Height
            Me.pnlEmailDisplay.Controls.Add(uc)
        Next
    End Sub

    ''' <summary>
    ''' Height is minHeight plus the heights of the controls at indexes 1 to 10; index 0 adds
    ''' nothing, and from index 11 on the panel must scroll. Example: three controls of 30 give 80 +
    ''' 30 + 30 = 140.
    ''' </summary>
    Private Sub AdjustFormSize()
        Dim H_With_button As Integer = minHeight

        Dim H_For_scrollbar_Min As Integer = 0


        Dim num As Integer = 0

        For num = 0 To lstDisplay.Count - 1

            If num > 0 And num < 11 Then
                If H_For_scrollbar_Min = 0 Then
                    H_For_scrollbar_Min = lstDisplay(num).Height
                End If
                H_With_button += lstDisplay(num).Height
            ElseIf num = 11 Then
                Exit For
            End If

        Next

        Me.Height = H_With_button
    End Sub

    ''' <summary>
    ''' Each control gets the new main key and sets its own state; the matching control becomes
    ''' MainMail. If none matches, MainMail keeps its previous value.
    ''' </summary>
    Private Sub MainChanged(ByRef FKeMail As Integer)

        For Each uc As ucEmailDisplay In lstDisplay
            uc.ChangeMain = FKeMail
            If uc.GetPKeMail = FKeMail Then
                MainMail = uc
            End If
        Next

        RaiseEvent mainModified(MainMail)

    End Sub

    ''' <summary>
    ''' Saves every control with the face key and type, then updates the owner table and the Actif
    ''' flags.
    ''' </summary>
    Public Sub SaveEmail()
        For Each mail As ucEmailDisplay In lstDisplay
            mail.Save(m_FKFace, m_FaceType)
        Next

        UpdateClientBD()
    End Sub

    ''' <summary>
    ''' Gives every control the new client key before saving; unlike SaveEmail, it does not call
    ''' UpdateClientBD.
    ''' </summary>
    Public Sub AddEmails(ByVal PKClient As Integer)
        For Each mail As ucEmailDisplay In lstDisplay
            mail.FKClient = PKClient
            mail.Save(m_FKFace, m_FaceType)
        Next

    End Sub

    Private Sub UpdateClientBD()

        Dim mail As ucEmailDisplay
        Dim listMailMain As New List(Of String)

        'Find MainMail

        For Each mail In lstDisplay
            If mail.isMain Then
                listMailMain.Add(mail.GetPKeMail.ToString)
            End If
        Next

        ' Keys of the main controls, comma separated: mains with keys 5 and 9 give "5,9".
        Dim mailMain As String = String.Join(",", listMailMain)

        Dim TableName As String
        Dim ColumnName As String
        Dim wherecond As String
        Dim WhereActif As String
        ' Picks the owner table, its email column, the owner row filter and the eMail row filter
        ' from the face type.
        Select Case m_FaceType
            Case e_TypeFace.Aucun
                TableName = "Clients"
                ColumnName = "Courriel"
                wherecond = "PKClient = " & m_FKClient
                WhereActif = "FKClient = " & m_FKClient

            Case e_TypeFace.Auto
                TableName = "AutoProp"
                ColumnName = "Internet"
                wherecond = "PKAutoProp = " & m_FKFace
                WhereActif = "FKProp = " & m_FKFace & " AND FaceType = " & m_FaceType

            Case e_TypeFace.Habi
                TableName = "HabiProp"
                ColumnName = "Internet"
                wherecond = "PKHabiProp = " & m_FKFace
                WhereActif = "FKProp = " & m_FKFace & " AND FaceType = " & m_FaceType

            Case e_TypeFace.Comm
                TableName = "CommProp"
                ColumnName = "Internet"
                wherecond = "PKCommProp = " & m_FKFace
                WhereActif = "FKProp = " & m_FKFace & " AND FaceType = " & m_FaceType
        End Select

        'Update Clients
        If Not StringExtension.IsNullOrEmpty(mailMain) Then
            ' With no main control, the column is written as an empty string.
            mEvroren.G_DBConnection.Update(TableName, New Dictionary(Of String, String) From {{ColumnName, mailMain}}, wherecond, False)
        Else
            mEvroren.G_DBConnection.Update(TableName, New Dictionary(Of String, String) From {{ColumnName, ""}}, wherecond, False)
        End If


        ' Every row of the owner is deactivated first, then only keys still on screen are
        ' reactivated, so removed rows end up inactive; reversing the two steps would deactivate
        ' everything.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE eMail SET Actif = 0 WHERE " & WhereActif)


        If lstDisplay.Any Then
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE eMail SET Actif = 1 WHERE " & WhereActif & " AND PKEmail IN (" & String.Join(",", lstDisplay.Select(Function(item) item.GetPKeMail.ToString()).ToList()) & ")")
        End If

    End Sub

    ''' <summary>
    ''' True as soon as one control is marked main.
    ''' </summary>
    Private Function HasMain() As Boolean
        For Each UI As ucEmailDisplay In lstDisplay
            If UI.isMain Then Return True
        Next
        Return False
    End Function

    Public Overrides Sub SetLogParameter()

        MyBase.SetLogParameter()


        LogInformation.Initialize()

    End Sub

    ''' <summary>
    ''' Detaches the form's handlers from both displayed and removed controls and disposes them.
    ''' </summary>
    Private Sub frmEMail_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        For Each item As ucEmailDisplay In lstDisplay
            RemoveHandler item.NewMainDecided, AddressOf MainChanged
            RemoveHandler item.AsFocus, AddressOf focusedChanged
            RemoveHandler item.eMailChanged, AddressOf emailTextChange
            item.Dispose()
        Next

        For Each item As ucEmailDisplay In lstRemoved

            RemoveHandler item.NewMainDecided, AddressOf MainChanged
            RemoveHandler item.AsFocus, AddressOf focusedChanged
            RemoveHandler item.eMailChanged, AddressOf emailTextChange

            item.Dispose()
        Next

        RemoveHandler Me.btClose.LostFocus, AddressOf btClose_LostFocus

    End Sub

#End Region

#Region "FocusedChanged"
    ''' <summary>
    ''' The control that last raised AsFocus; it is the one the remove button acts on.
    ''' </summary>
    Private Sub focusedChanged(ByRef eMailDisplay As ucEmailDisplay)
        LastSelectedMail = eMailDisplay
    End Sub

    ''' <summary>
    ''' A stored control (key above zero) is kept in lstRemoved and disposed at close; a new one is
    ''' disposed now. Removing the main control raises EmailChange with one empty string in each
    ''' list. The form is then resized and the controls restacked.
    ''' </summary>
    Private Sub btnRemove_Load(sender As Object, e As EventArgs) Handles btnRemove.MouseClick
        If LastSelectedMail IsNot Nothing Then
            If LastSelectedMail.GetPKeMail > 0 Then
                lstRemoved.Add(LastSelectedMail)
            End If
            lstDisplay.Remove(LastSelectedMail)
            If LastSelectedMail.isMain Then
                RaiseEvent EmailChange(New List(Of String) From {""}, New List(Of String) From {""})
            End If
            Me.pnlEmailDisplay.Controls.Remove(LastSelectedMail)
            RemoveHandler LastSelectedMail.NewMainDecided, AddressOf MainChanged
            RemoveHandler LastSelectedMail.AsFocus, AddressOf focusedChanged
            RemoveHandler LastSelectedMail.eMailChanged, AddressOf emailTextChange
            RemoveHandler LastSelectedMail.NoMoreFocus, AddressOf btnAdd_LostFocus
            If LastSelectedMail.GetPKeMail <= 0 Then LastSelectedMail.Dispose()

            LastSelectedMail = Nothing
            AdjustFormSize()
            RepositionUC()
        End If

    End Sub

    ''' <summary>
    ''' Raises NoMoreFocused only when focus is in no control, nor on the close or add button.
    ''' </summary>
    Private Sub btnAdd_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.LostFocus, btnAdd.LostFocus
        Dim b As Boolean = False
        For Each item As ucEmailDisplay In lstDisplay
            If item.ContainsFocus Then
                b = True
                Exit For
            End If
        Next
        If btClose.Focused Then b = True
        If btnAdd.Focused Then b = True

        If Not b Then
            RaiseEvent NoMoreFocused()
        End If
    End Sub

    ''' <summary>
    ''' The new empty control is last in the list, so its type combo box gets the focus.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.MouseClick
        AddRow()
        lstDisplay(lstDisplay.Count - 1).cbTypeEmail.Focus()
    End Sub

    Private Sub btClose_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles btClose.LostFocus
        RaiseEvent NoMoreFocused()
    End Sub

    ''' <summary>
    ''' The LostFocus handler is detached while focus moves to btnAdd so it does not fire then; it
    ''' is reattached and called once directly.
    ''' </summary>
    Private Sub btClose_MouseClick(sender As Object, e As MouseEventArgs) Handles btClose.MouseClick
        RemoveHandler btClose.LostFocus, AddressOf btClose_LostFocus
        btnAdd.Focus()

        AddHandler btClose.LostFocus, AddressOf btClose_LostFocus
        btClose_LostFocus(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Passes a control's text change on to the form's listeners.
    ''' </summary>
    Private Sub emailTextChange(ByVal emailText As List(Of String), ByVal Type As List(Of String))
        RaiseEvent EmailChange(emailText, Type)
    End Sub

    ''' <summary>
    ''' True when at least one control's text box is not empty; an empty list gives False.
    ''' </summary>
    Public Function HasEmail() As Boolean

        Dim num As Integer = 1
        Dim ismail = False
        If lstDisplay.Count > 0 Then
            For Each uc As ucEmailDisplay In lstDisplay
                If Not StringExtension.IsNullOrEmpty(uc.txtEMail.Text) Then
                    ismail = True
                    Exit For
                End If
            Next
        End If

        Return ismail

    End Function

#End Region

End Class
