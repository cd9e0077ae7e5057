' An address-entry form that edits the street, apartment, city, province and postal code for an
' owning ucAddresse control. With a database connection and LoadVille set, the constructor fills
' the apartment-type combo from a code table and the city combo from a city list, then preselects
' the preferred city and province. The App property splits and rebuilds the apartment text against
' that code table, and the default Adresse property joins the non-empty parts with commas. Edits
' raise DataChanged, and Tab key handling either asks the parent to close or raises TabKeyDown.
Imports System.ComponentModel
Imports RenciSshNetSftpTry
Imports Evroren.Database
Imports System.Runtime.InteropServices

Public Class frmAddresse

    Event DataChanged(ByVal sender As Object)
    Private m_parent As ucAddresse
    ''' <summary>
    ''' The parent is stored before InitializeComponent so that ProcessCmdKey can call CloseMe on it
    ''' later.
    ''' </summary>
    Public Sub New(ByRef TheParent As ucAddresse, Optional ByVal LoadVille As Boolean = True)
        m_parent = TheParent

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not IsNothing(mEvroren.G_DBConnection) And LoadVille Then
            m_APPList = mEvroren.G_DBConnection.GetDataTable("Select * from EvrorenPublic.CodeNonCSIO where Groupe = 'ADD'", False)
            m_VileList = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM LstVille Order by Utilisation DESC,DescFR", False)
            cbApp.DisplayMember = "DescFR"
            cbApp.ValueMember = "Code"
            cbApp.DataSource = m_APPList


            ' A blank row is inserted at index 0 so the city combo can show an empty choice ahead
            ' of the sorted cities.
            Dim Rw = m_VileList.NewRow
            Rw("DescFR") = ""
            Rw("DescEN") = ""
            Rw("SansAccentFR") = ""
            Rw("SansAccentEN") = ""
            Rw("PKVille") = 0
            m_VileList.Rows.InsertAt(Rw, 0)
            cbVille.DisplayMember = "DescFR"
            ' The value member is the French name itself, so setting SelectedValue at the next
            ' lines matches a city by its name string. Searching uses the accent-free column.
            cbVille.ValueMember = "DescFR"
            cbVille.SearchMember = "SansAccentFR"
            cbVille.DataSource = m_VileList
            cbVille.SelectedValue = mEvroren.GetPreferedVille()
            txtProvince.Text = mEvroren.GetPreferedProvince()
        Else
            ' Without a connection, empty tables are still created, and the DescFR column is added
            ' so the App setter's Select filter does not fail on a missing column.
            m_APPList = New cEvrorenDataTable
            m_APPList.Columns.Add("DescFR")
            m_VileList = New cEvrorenDataTable
        End If

    End Sub

    Public Property App() As String
        Get
            ' An empty apartment number returns "" even if a type is chosen in the combo.
            ' Otherwise the combo text and the number are joined by a space, e.g. "X" and "12"
            ' give "X 12".
            If txtApp.Text.Trim = "" Then Return ""
            Return cbApp.Text & " " & txtApp.Text
        End Get
        Set(ByVal value As String)
            Dim Str As String = value.Trim
            Dim StrTab() As String
            StrTab = Str.Split(" ")
            ' The first word is looked up as a DescFR value, with single quotes doubled so the
            ' filter expression stays valid.
            Dim rws = m_APPList.Select("DescFR='" & StrTab(0).Replace("'", "''") & "'")
            ' With exactly one matching row, e.g. "X 12" where one row has DescFR 'X', txtApp gets
            ' "12" and the combo selects that row's Code. Otherwise the whole value goes into
            ' txtApp and the combo keeps its selection.
            If rws.Count = 1 Then
                If StrTab(0).Length > 0 Then
                    txtApp.Text = value.TrimStart.Substring(StrTab(0).Length).TrimStart
                Else
                    txtApp.Text = ""
                End If
                cbApp.SelectedValue = rws(0)("Code")
            Else
                Me.txtApp.Text = value
            End If

        End Set
    End Property
    Public Property CodePostal() As String
        Get
            Return txtCodePostal.Text
        End Get
        Set(ByVal value As String)
            txtCodePostal.Text = value
        End Set
    End Property
    Public Property Province() As String
        Get
            Return txtProvince.Text
        End Get
        Set(ByVal value As String)
            txtProvince.Text = value
        End Set
    End Property
    Public Property Ville() As String
        Get
            Return cbVille.Text
        End Get
        Set(ByVal value As String)
            cbVille.Text = value
        End Set
    End Property
    Public Property Rue() As String
        Get
            Return txtRue.Text
        End Get
        Set(ByVal value As String)
            txtRue.Text = value
        End Set
    End Property

    Public Property Read_Only() As Boolean
        Get
            Return txtApp.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txtApp.ReadOnly = value
        End Set
    End Property

    Public Property BackgroundColor() As Drawing.Color
        Get
            Return txtApp.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            txtApp.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Parts are joined in the order street, apartment, city, then province and postal code only
    ''' when JusteRueAppVill is False. Example: street "1 Main", no apartment, city "Q", province
    ''' "QC" gives "1 Main, Q, QC", or "1 Main, Q" with True.
    ''' </summary>
    Default Public ReadOnly Property Adresse(ByVal JusteRueAppVill As Boolean) As String
        Get
            Dim ret As String
            ret = Rue.Trim
            If App.Trim <> "" Then
                If ret <> "" Then
                    ret &= ", "
                End If
                ret &= App.Trim
            End If
            If Ville.Trim <> "" Then
                If ret <> "" Then
                    ret &= ", "
                End If
                ret &= Ville.Trim
            End If
            If JusteRueAppVill = False Then
                If Province.Trim <> "" Then
                    If ret <> "" Then
                        ret &= ", "
                    End If
                    ret &= Province.Trim
                End If
                If CodePostal.Trim <> "" Then
                    If ret <> "" Then
                        ret &= ", "
                    End If
                    ret &= CodePostal.Trim
                End If
            End If

            Return ret

        End Get
    End Property
    Public Sub ChangeLang(ByVal NewLang As String, ByVal NewLangCode As String)
        ' Only the codes "FR" and "EN" change the labels. Any other code leaves them as they are.
        If NewLangCode = "FR" Then
            lblCPostal.Text = "Code Postal"
            lblRue.Text = "Rue"
            lblProv.Text = "Province"
            lblVille.Text = "Ville"
        ElseIf NewLangCode = "EN" Then
            lblCPostal.Text = "Postal Code"
            lblRue.Text = "Street"
            lblProv.Text = "Province"
            lblVille.Text = "City"

        End If

    End Sub
    ''' <summary>
    ''' Both lists are filled by the constructor, and the apartment list is read again by the App
    ''' setter.
    ''' </summary>
    Private m_APPList As cEvrorenDataTable
    Private m_VileList As cEvrorenDataTable

    Private Sub frmAddresse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each field's read-only state is bound to txtApp.ReadOnly, so setting Read_Only, which
        ' only touches txtApp, spreads to all fields.
        Me.txtCodePostal.SetDatabindings("ReadOnly", txtApp, "ReadOnly")
        Me.txtProvince.SetDatabindings("ReadOnly", txtApp, "ReadOnly")
        Me.cbVille.SetDatabindings("Read_Only", txtApp, "ReadOnly")
        Me.cbApp.SetDatabindings("Read_Only", txtApp, "ReadOnly", True)
        Me.txtRue.SetDatabindings("ReadOnly", txtApp, "ReadOnly")
    End Sub

    ''' <summary>
    ''' One handler covers every field, so any edit raises DataChanged with this form as sender.
    ''' </summary>
    Private Sub EvrorenTextbox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRue.TextChanged, txtCodePostal.TextChanged, txtApp.TextChanged, txtProvince.TextChanged, cbVille.DataChanged
        RaiseEvent DataChanged(Me)
    End Sub

    Private Sub frmAddresse_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Enter is turned into Tab so it moves to the next field.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If

        If e.KeyCode = Keys.Tab And txtCodePostal.Focused Then
            e.SuppressKeyPress = True
            Me.Visible = False
        End If
    End Sub
    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            ' Only direct child controls are checked, not controls nested inside them.
            For Each X As Control In Controls
                If X.Focused Then Return True
            Next
            Return False
        End Get
    End Property

    Private Sub txtCodePostal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodePostal.Validating
        ' The text is compared first so that no TextChanged, and thus no DataChanged, is raised
        ' when it is already upper case.
        If txtCodePostal.Text <> txtCodePostal.Text.ToUpper Then
            txtCodePostal.Text = txtCodePostal.Text.ToUpper
        End If
    End Sub

    Private Sub cbApp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbApp.SelectedIndexChanged
        RaiseEvent DataChanged(Me)

    End Sub

    Public Event TabKeyDown(ByVal CtrlPressed As Boolean, ByVal ShiftPressed As Boolean)

    Private Const WM_KEYDOWN = &H100
    Private Const WM_SYSKEYDOWN = &H104

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean


        If msg.Msg = WM_KEYDOWN Or msg.Msg = WM_SYSKEYDOWN Then

            ' A bare Tab while the postal code has focus, with a parent present, asks the parent
            ' to close. Any other bare Tab raises TabKeyDown with both flags False.
            If keyData = Keys.Tab Then
                If txtCodePostal.Focused = True AndAlso Not m_parent Is Nothing Then
                    m_parent.CloseMe()
                Else
                    RaiseEvent TabKeyDown((keyData And Keys.Control) = Keys.Control, (keyData And Keys.Shift) = Keys.Shift)
                End If

            ElseIf (keyData And Keys.KeyCode) = Keys.Tab Then

                RaiseEvent TabKeyDown((keyData And Keys.Control) = Keys.Control, (keyData And Keys.Shift) = Keys.Shift)

            End If


        End If

        ' The base call always runs, so the normal focus move still happens after these events.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
