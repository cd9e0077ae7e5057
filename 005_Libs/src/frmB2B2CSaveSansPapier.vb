' Lets the user pick a client file, tick some of its policies and a sub-folder, and optionally
' enter a document name and description, for a caller to read back after the dialog closes. On
' load, LoadFicheCLient fills the file combo filtered by the user's modules, then loads that
' file's policies. Later text changes on the combo reload the list through refreshListPolice.
' Ticking exactly one policy loads its known folders from FilesSansPapier into cbSousDossier.
' After OK, the caller reads GetFicheClient, getFKPolice and GetFolderText. GetFicheClient is
' non-zero only for a file that passed CanOpenFC.
Option Strict Off

Imports BelmeRen

Public Class frmB2B2CSaveSansPapier
    Inherits BelmeRen.EvrorenForm

    ''' <summary>
    ''' Policy table bound to bclbPolice; it is cleared in place when the file is invalid, so the
    ''' list shows empty.
    ''' </summary>
    Private m_police As cEvrorenDataTable
    Private m_FKFicheClient As Integer
    Private m_JustFCPol As Boolean
    ''' <summary>
    ''' PKPolice whose folders were last loaded, so re-ticking the same single policy skips the
    ''' query; it is "0" when zero or several are ticked.
    ''' </summary>
    Private PoliceLoaded As String
    ''' <summary>
    ''' Starts True so TextChanged raised during InitializeComponent and combo binding is ignored;
    ''' nothing here sets it back to True.
    ''' </summary>
    Private Loading As Boolean = True

    Public Sub New(ByRef user As cEmployee, ByRef FKFicheClient As Integer, Optional ByVal JustFCPol As Boolean = False)
        m_user = user
        m_FKFicheClient = FKFicheClient
        m_JustFCPol = JustFCPol

        ' Cet appel est requis par Windows Form Designer.
        InitializeComponent()

        ' Ajoutez les initialisations après l'appel InitializeComponent().


    End Sub


    Private Sub frmB2B2CSaveSansPapier_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With JustFCPol the name and description are neither shown nor checked, so OK is enabled
        ' at once instead of waiting for txtDesc_TextChanged.
        If Me.m_JustFCPol Then
            txtDesc.Enabled = False
            txtDesc.Visible = False

            lblDescription.Enabled = False
            lblDescription.Visible = False

            txtNomDocument.Enabled = False
            txtNomDocument.Visible = False

            lblNomDocument.Enabled = False
            lblNomDocument.Visible = False

            btOK.Enabled = True
        End If

        ' Runs before SetLogParameter, so the file combo and policy list are filled first.
        LoadFicheCLient()
        SetLogParameter()
    End Sub

    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Public ReadOnly Property GetFicheClient() As Integer
        Get
            Return Me.m_FKFicheClient
        End Get
    End Property
    ''' <summary>
    ''' Values are the PKPolice strings of the ticked rows: the policy number for Polices rows, or
    ''' "V" plus PKPoliceVie for PoliceVie rows.
    ''' </summary>
    Public ReadOnly Property getFKPolice() As List(Of String)
        Get
            Return bclbPolice.getLstChecked("PKPolice")
        End Get
    End Property

    Private Sub LoadFicheCLient()
        Dim Req As String

        Dim MyFiltre As String = m_user.UserAvailableModule("FKModule")

        ' Orders files by their latest FicheClientOpenLog date; files with no matching log row get
        ' '1900-01-01' and sort last, then by file number. {0} takes the user's module filter.
        Req = "SELECT FC.PKFicheClient," & vbCrLf _
                    & "CONCAT(CAST(FC.PKFicheClient AS CHAR), ' - ', TRIM(CONCAT(IFNULL(C.Prenom, ''), ' ', IFNULL(C.Nom, '')))) AS ClientFullName," & vbCrLf _
                    & "MAX(IFNULL(`Date`,'1900-01-01')) AS OrderDate" & vbCrLf _
                    & "FROM FicheClient AS FC" & vbCrLf _
                    & "LEFT JOIN FicheClientOpenLog AS FCL" & vbCrLf _
                    & "  ON FCL.FKFicheClientID = FC.PKFicheClient" & vbCrLf _
                    & "  AND FKEmployerID = 21" & vbCrLf _
                    & "JOIN Clients AS C" & vbCrLf _
                    & "  ON C.PKClient = FC.FKClient" & vbCrLf _
                    & "WHERE {0}" & vbCrLf _
                    & "GROUP BY FC.PKFicheClient" & vbCrLf _
                    & "ORDER BY OrderDate DESC, PKFicheCLient;"

        Dim dtListeClients As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(Req, MyFiltre), False)
        cbFiche.DisplayMember = "ClientFullName"
        cbFiche.ValueMember = "PKFicheClient"
        cbFiche.DataSource = dtListeClients
        ' Cleared only after binding, so TextChanged raised while the combo fills does not query
        ' policies; selecting the given file below then fires TextChanged once. A given file the
        ' binding already selected raises no TextChanged, so its policies are loaded directly.
        Loading = False

        If m_FKFicheClient <> 0 AndAlso m_FKFicheClient <> cbFiche.SelectedValue Then
            cbFiche.SelectedValue = m_FKFicheClient
        Else
            refreshListPolice()
        End If
    End Sub

    Private Sub btSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSearch.Click
        Dim frmSearch As New BelmeRen.frmRecherche(m_user, True, Nothing)
        AddHandler frmSearch.ReturnPKFicheClient, AddressOf ReturnPKFicheClient
        mEvroren.GS_OpenForm(frmSearch, "Search", True)
    End Sub

    ''' <summary>
    ''' The explicit call refreshes the policies even when the returned number equals the current
    ''' text, in which case setting Text raises no TextChanged.
    ''' </summary>
    Private Sub ReturnPKFicheClient(ByVal PKFicheClient As Integer)
        Me.cbFiche.Text = PKFicheClient.ToString
        cbFiche_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub cbFiche_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFiche.TextChanged
        If Not Loading Then
            refreshListPolice()
        End If
    End Sub

    Private Sub refreshListPolice()
        ' Reset first so GetFicheClient stays 0 unless the parsed file passes CanOpenFC below.
        m_FKFicheClient = 0
        Dim myFC As Integer = -1
        ' Parses the file number from the combo text: "123" gives 123, and "123 - Jean Dupont"
        ' gives the part before the first space, "123". Text with no space yields an empty prefix,
        ' so the selected value is used, or -1 when nothing is selected.
        If IsNumeric(Me.cbFiche.Text.Trim()) Then
            myFC = Me.cbFiche.Text
        ElseIf IsNumeric(Me.cbFiche.Text.Substring(0, InStr(Me.cbFiche.Text, " ")).Trim()) Then
            myFC = Me.cbFiche.Text.Substring(0, InStr(Me.cbFiche.Text, " ")).Trim()
        ElseIf cbFiche.SelectedIndex <> -1 Then
            myFC = cbFiche.SelectedValue
        Else
            myFC = -1
        End If
        Dim AnnulationCondition As String = String.Empty
        ' Unless chkPoliceAnnul is ticked, rows with FKStatusPolice 2 are left out; the fragment
        ' ends in AND so it prefixes the file condition in both query branches.
        If Not Me.chkPoliceAnnul.Checked Then
            AnnulationCondition = " FKStatusPolice <> 2 AND "
        End If

        If myFC > 0 Then
            If CanOpenFC(myFC) Then
                m_FKFicheClient = myFC
                m_LoadingState = True
                ' Each user filter is wrapped in parentheses so it stays grouped when joined with
                ' AND.
                Dim FiltreMod As String = "(" & m_user.UserAvailableModule("FKModule") & ") AND (" & m_user.UserAvailableSuccursales("FKSuccursales") & ") "

                ' PKPolice is converted to a string in both branches so numeric policy numbers and
                ' "V"-prefixed life keys share one column. Adding 100000 to MyPolicy sorts
                ' PoliceVie rows after Polices rows whenever the Polices numbers are below 100000.
                m_police = mEvroren.G_DBConnection.GetDataTable("SELECT CONVERT(PoliceNum USING UTF8) AS PKPolice, CONCAT(PoliceNum,' - ', Classe, ' - ', NoPolice) AS NoPolice, PoliceNum AS MyPolicy" & vbCrLf _
                             & "FROM Polices" & vbCrLf _
                             & "LEFT JOIN Classes" & vbCrLf _
                             & "  ON PKClasse=FKClasse" & vbCrLf _
                             & "WHERE " & AnnulationCondition & "FKFIcheCLient = " & myFC & vbCrLf _
                             & "  AND " & FiltreMod & vbCrLf _
                             & "UNION" & vbCrLf _
                             & "SELECT CONVERT(CONCAT('V',`PKPoliceVie`) USING UTF8), CONCAT(PoliceNum,' - V - ', NoPolice) AS NoPolice, 100000 + PoliceNum AS MyPolicy" & vbCrLf _
                             & "FROM `PoliceVie`" & vbCrLf _
                             & "WHERE " & AnnulationCondition & "FKFIcheCLient = " & myFC & vbCrLf _
                             & "  AND " & FiltreMod & vbCrLf _
                             & "ORDER BY MyPolicy", False)

                bclbPolice.DataSource = m_police
                bclbPolice.DisplayMember = "NoPolice"
                bclbPolice.ValueMember = "PKPolice"
            Else
                If m_police IsNot Nothing Then
                    m_police.Clear()
                End If
            End If
        Else
            If m_police IsNot Nothing Then
                m_police.Clear()
            End If
        End If
        ' Reset on every path, including the invalid and empty-file paths.
        m_LoadingState = False
    End Sub


    Private Function CanOpenFC(ByRef NoFicheClient As Integer) As Boolean
        Dim Req As String = "SELECT COUNT(*) " & _
                "FROM FicheClient " & _
                "WHERE PKFicheClient = {0} AND {1}"

        ' The file is accepted only when exactly one FicheClient row matches both its key and the
        ' user's module filter.
        Return CInt(mEvroren.G_DBConnection.GetDataScalar(String.Format(Req, NoFicheClient, m_user.UserAvailableModule("FKModule")))) = 1
    End Function

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        ' Disabling the button before closing stops a second click from running this again.
        btCancel.Enabled = False
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        btOK.Enabled = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtDesc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomDocument.TextChanged, txtDesc.TextChanged
        ' OK needs a non-blank name plus a trimmed description longer than 5 characters ("abcde"
        ' fails, "abcdef" passes), unless the licence flag waives the description.
        If txtNomDocument.Text.Trim.Length > 0 AndAlso (txtDesc.Text.Trim.Length > 5 Or mEvroren.g_Licence.TransferAppelSansCommentaire) Then
            btOK.Enabled = True
        Else
            btOK.Enabled = False
        End If
    End Sub

    Private Sub chkPoliceAnnul_CheckedChanged(sender As Object, e As EventArgs) Handles chkPoliceAnnul.CheckedChanged
        refreshListPolice()
    End Sub

    Private Sub bclbPolice_SelectedValueChanged(sender As Object, e As EventArgs) Handles bclbPolice.SelectedValueChanged
        GetSousDossierList()
    End Sub

    ''' <summary>
    ''' Uses the same file-number parsing as refreshListPolice, then shows each distinct stored
    ''' folder with '#' displayed as '/'.
    ''' </summary>
    Private Sub GetSousDossierList()
        Dim myFC As Integer
        If IsNumeric(Me.cbFiche.Text.Trim()) Then
            myFC = Me.cbFiche.Text
        ElseIf IsNumeric(Me.cbFiche.Text.Substring(0, InStr(Me.cbFiche.Text, " ")).Trim()) Then
            myFC = Me.cbFiche.Text.Substring(0, InStr(Me.cbFiche.Text, " ")).Trim()
        ElseIf cbFiche.SelectedIndex <> -1 Then
            myFC = cbFiche.SelectedValue
        Else
            myFC = -1
        End If

        Dim PoliceConditionString As String = "0"
        If bclbPolice.getLstChecked("PKPolice").Count > 0 Then
        End If

        Dim SSDOSSReq As String = "SELECT DISTINCT Folders, REPLACE(Folders,'#','/') AS Display" & vbCrLf _
                                & "FROM FilesSansPapier" & vbCrLf _
                                & "WHERE FKFicheClient = {0}" & vbCrLf _
                                & "  AND FkPolice IN ({1})" & vbCrLf _
                                & "ORDER BY Folders;"

        Dim SSDOSS As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(SSDOSSReq, myFC, PoliceConditionString), False)
        cbSousDossier.DisplayMember = "Display"
        cbSousDossier.ValueMember = "Folders"
        cbSousDossier.DataSource = SSDOSS
    End Sub

    Public Function GetFolderText() As String
        Dim MyFolder As String = String.Empty

        ' Turns the displayed '/' back into the stored '#' form, so "Docs/Scans" becomes
        ' "Docs#Scans" before ValideFileName.
        MyFolder = StringExtension.ValideFileName(cbSousDossier.Text.Replace("/", "#"), False)

        Return MyFolder
    End Function

    Private Sub bclbPolice_SelectedIndexChanged(sender As Object, e As EventArgs) Handles bclbPolice.SelectedIndexChanged
        Dim MaPol As List(Of String) = bclbPolice.getLstChecked("PKPolice")
        ' Folders are listed only for a single ticked policy; any other count empties
        ' cbSousDossier and resets the cache.
        If MaPol.Count = 1 Then
            If PoliceLoaded <> MaPol(0) Then
                GetFolderList(MaPol(0))
            End If
        Else
            PoliceLoaded = "0"
            cbSousDossier.DataSource = Nothing
        End If
    End Sub

    Private Sub GetFolderList(MaPol As String)
        Dim SSDOSSReq As String = "SELECT DISTINCT REPLACE(Folders,'#','/') AS Folders" & vbCrLf _
                                & "FROM FilesSansPapier AS FSP" & vbCrLf _
                                & "WHERE FKFicheClient = {0}" & vbCrLf _
                                & "  AND FKPolice = '{1}';"

        ' Uses m_FKFicheClient, so a file rejected by CanOpenFC queries file 0. The key is escaped
        ' because it may be a "V"-prefixed string.
        Dim SSDOSS As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(SSDOSSReq, m_FKFicheClient, MySql.Data.MySqlClient.MySqlHelper.EscapeString(MaPol)), False)
        ' When no folders match, cbSousDossier keeps its current source, yet the policy is still
        ' recorded as loaded.
        If SSDOSS.Rows.Count > 0 Then
            cbSousDossier.ValueMember = "Folders"
            cbSousDossier.DisplayMember = "Folders"
            cbSousDossier.DataSource = SSDOSS
        End If

        PoliceLoaded = MaPol
    End Sub

    Private Sub btMsgAuto_Click(sender As Object, e As EventArgs) Handles btMsgAuto.Click
        Dim question = New frmSelectQuickMessage(m_user, 0, TypeQuickAutomatique.SaveSP, "")
        If question.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Setting the text raises txtDesc_TextChanged, so the OK button state is re-evaluated
            ' with the chosen message.
            Me.txtDesc.Text = question.Message
        End If
    End Sub
End Class
