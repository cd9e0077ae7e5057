''' <summary>
''' A client search form: it turns free-text boxes and checked filter lists into one WHERE clause,
''' runs the stored procedure SP_V_SimpleSearch with it, and binds the result to dgvResult. Either
''' constructor stores the user and places the form. The second constructor pre-fills the text boxes
''' and sets RechercheSurLoad, so Load runs the search once after it has filled the four checked
''' lists. The first constructor may instead hand over a ready table, which Shown binds without any
''' search. Opening a row raises ReturnPKFicheClient; when CloseAfter is set, it also stores the
''' fiche and client keys for GetSelectedFC and GetPKClient and closes with DialogResult.OK.
''' </summary>
Public Class frmRecherche
    ''' <summary>
    ''' When True, opening a row also stores the selected keys and closes the form with
    ''' DialogResult.OK; when False, only ReturnPKFicheClient is raised and the form stays open.
    ''' </summary>
    Private CloseAfter As Boolean
    ''' <summary>
    ''' Passed unchanged to SaveLayout, DeleteLayout and FormatUI, so all three act on the same
    ''' saved grid layout.
    ''' </summary>
    Private ReportID As Integer = -9
    ''' <summary>
    ''' When True, name and phone criteria are merged into one OR group, and Load does not apply the
    ''' user's saved search preferences.
    ''' </summary>
    Private m_IsB2B2C As Boolean = False
    ''' <summary>
    ''' Stays 0 until a row is opened while CloseAfter is True.
    ''' </summary>
    Private SelectedFC As Integer = 0
    Private SelectedPKClient As Integer
    ''' <summary>
    ''' Set only by the first constructor; when present, Shown binds it through LoadWithTable
    ''' instead of running a search.
    ''' </summary>
    Private TableToSearchOnLoad As cEvrorenDataTable
    Public Event ReturnPKFicheClient(ByVal PKFicheClient As Integer)
    ''' <summary>
    ''' Set by the pre-fill constructor; Load reads it, runs the search once and resets it.
    ''' </summary>
    Private RechercheSurLoad As Boolean = False
    ''' <summary>
    ''' Frees the native icon handle that GetHicon creates in ToIcon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Constructeur par défaut
    ''' </summary>
    ''' <param name="user"></param>
    ''' <join_code>RECHERCHE_01</join_code>
    ''' <remarks></remarks>
    Public Sub New(ByRef user As cEmployee, Optional ByVal WithClose As Boolean = False, Optional SearchTable As cEvrorenDataTable = Nothing)
        BeforeInit()

        InitializeComponent()
        CloseAfter = WithClose
        TableToSearchOnLoad = SearchTable
        m_user = user
        ' Must follow InitializeComponent, because SetScrean centres the form using Me.Width and
        ' Me.Height.
        SetScrean()
    End Sub

    ''' <summary>
    ''' Returning True lets the form be shown without taking activation from the window that is
    ''' active at that moment.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Fonction retournant le No. de la fiche client sélectionné. 0 Si rien n'est sélectionné.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <join_code>RECHERCHE_02</join_code>
    Public ReadOnly Property GetSelectedFC() As Integer
        Get
            Return SelectedFC
        End Get
    End Property

    ''' <summary>
    ''' Fonction retournant le PK du client.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <join_code>RECHERCHE_03</join_code>
    ''' <remarks></remarks>
    Public ReadOnly Property GetPKClient() As Integer
        Get
            Return SelectedPKClient
        End Get
    End Property
    ''' <summary>
    ''' Constructeur avec valeur de la recherche pré-remplie
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="Nom"></param>
    ''' <param name="Tel"></param>
    ''' <param name="NoPol"></param>
    ''' <join_code>RECHERCHE_04</join_code>
    ''' <remarks></remarks>
    Public Sub New(ByRef user As cEmployee, _
                   ByVal Nom As String, _
                   ByVal Tel As String, _
                   ByVal NoPol As String, _
                   ByVal EMail As String, _
                   ByVal Addresse As String, _
                   Optional ByVal WithClose As Boolean = False, _
                   Optional ByRef isB2B2C As Boolean = False)

        BeforeInit()


        InitializeComponent()
        m_user = user
        SetScrean()

        ' This constructor never sets TableToSearchOnLoad, so Shown has no preset table to bind on
        ' this path.
        CloseAfter = WithClose

        ' These values are read by btnSearch_Click when Load triggers the automatic search.
        txtNom.Text = Nom
        txtNoTel.Text = Tel
        txtNoPol.Text = NoPol
        txtEmail.Text = EMail
        txtAddress.Text = Addresse

        m_IsB2B2C = isB2B2C
        RechercheSurLoad = True
    End Sub

    ''' <summary>
    ''' Binds the table given to the constructor, then reapplies the saved layout. The open button
    ''' is enabled only when rows came back. btnSearch is disabled for the rest of the form's life.
    ''' </summary>
    Private Sub LoadWithTable()
        btnSearch.Enabled = False
        dgvResult.DGVDatabind(TableToSearchOnLoad, m_CodeLangueCourrante, m_user)
        LoadSaveColumns()
        btnOuvrirSelection.Enabled = dgvResult.RowCount > 0
        dgvResult.Focus()
    End Sub

    ''' <summary>
    ''' Chooses the screen index saved in the user's preferences. Screens under 800 pixels tall get
    ''' the form at their top-left corner; on larger screens it is centred. For example, on a
    ''' 1920x1080 screen whose left edge is at X=1920, a 1000x600 form gets x=960-500=460 and
    ''' y=540-300=240, so its location is (2380, 240).
    ''' </summary>
    Private Sub SetScrean()
        Dim appScreen As Screen

        Try
            ' Only an index outside Screen.AllScreens is caught, and it falls back to the primary
            ' screen.
            appScreen = Screen.AllScreens(m_user.GetSelectedDisplayRecherche)
        Catch ex As System.IndexOutOfRangeException
            appScreen = Screen.PrimaryScreen
        End Try

        Dim yCenter As Integer
        Dim xCenter As Integer
        If appScreen.Bounds.Height < 800 Then
            yCenter = 0
            xCenter = 0
        Else
            yCenter = (appScreen.Bounds.Height / 2) - (Me.Height / 2)
            xCenter = (appScreen.Bounds.Width / 2) - (Me.Width / 2)
        End If

        Dim ptCenter As New Point(xCenter + appScreen.Bounds.Location.X, yCenter + appScreen.Bounds.Location.Y)
        Me.Location = ptCenter
    End Sub

    ''' <summary>
    ''' Chargement spécifique à faire avant l'initialisation de la forme
    ''' </summary>
    ''' <remarks></remarks>
    ''' <join_code>RECHERCHE_05</join_code>
    Private Sub BeforeInit()
        m_CustomStringUsed = New List(Of String)({"CustomStringPasDeValeurDeRechercheDemande"})
    End Sub

    ''' <summary>
    ''' Traduit les valeurs de la combo boxes
    ''' </summary>
    ''' <param name="idNewLangue"></param>
    ''' <param name="strNewLangue"></param>
    ''' <param name="strNewCode"></param>
    ''' <remarks></remarks>
    ''' <join_code>RECHERCHE_06</join_code>
    Private Sub frmRecherche_ChangingLanguage(ByVal idNewLangue As Integer, _
                                              ByVal strNewLangue As String, _
                                              ByVal strNewCode As String) Handles Me.ChangingLanguage
        ' Only language id 1 rewrites the two items; other languages keep the designer text.
        ' btnSearch_Click treats index 1 as OR, so the item order must stay And, then Or.
        If idNewLangue = 1 Then
            cbTypeSearch.Items(0) = "And"
            cbTypeSearch.Items(1) = "Or"
        End If
    End Sub

    ''' <summary>
    ''' Chargement de la forme. Chargement des valeurs des listes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <join_code>RECHERCHE_07</join_code>
    Private Sub frmSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Liste des modules
        clstModule.DataSource = G_DBConnection.GetDataTable("SELECT CodeModule, PkModule" & vbCrLf & _
                                                            "FROM Modules" & vbCrLf & _
                                                            "WHERE (" & m_user.UserAvailableModule("PkModule") & ")", False)
        ' btnSearch_Click reads PkModule from each checked DataRowView, so the selected column
        ' names must stay as they are.
        clstModule.DisplayMember = "CodeModule"
        clstModule.ValueMember = "PkModule"

        ' liste des producteurs
        clstProd.DataSource = G_DBConnection.GetDataTable("SELECT E.PKEmployer, D.Nom" & vbCrLf & _
                                                          "FROM DroitProducteurs D" & vbCrLf & _
                                                          "INNER JOIN Employers E" & vbCrLf & _
                                                          "  ON E.PKEmployer = D.FKEmployer " & vbCrLf & _
                                                          "WHERE " & m_user.UserAvailableSuccursales("D.FKSuccursale") & vbCrLf & _
                                                          "  AND " & m_user.UserAvailableModule("D.FKModule") & vbCrLf & _
                                                          "  AND E.TypeEmployer = 'Normal'" & vbCrLf & _
                                                          "GROUP BY FKEmployer", False)
        ' PKEmployer is read back from the checked rows when the producer filter is built.
        clstProd.DisplayMember = "Nom"
        clstProd.ValueMember = "PKEmployer"

        'LISTe des succursales 
        clstSucc.DataSource = G_DBConnection.GetDataTable("SELECT ID, CONCAT(Acronyme,': ',NomCourtFR) AS DisplayFR, CONCAT(Acronyme,' ', NomCourtEN) AS DisplayEN" & vbCrLf & _
                                                          "FROM Succursales" & vbCrLf & _
                                                          "WHERE " & m_user.UserAvailableSuccursales("ID") & vbCrLf & _
                                                          "ORDER BY Ordre", False)
        ' Appending the user's language code picks a column, for example "FR" gives DisplayFR. The
        ' French text separates acronym and name with ": ", the English text with a single space.
        clstSucc.DisplayMember = "Display" & m_user.CodeLangueCourrante
        clstSucc.ValueMember = "ID"

        'liste des status
        clstStatus.DataSource = G_DBConnection.GetDataTable("SELECT PKProfil, DescFR, DescEN FROM Profils WHERE Active = 1;", False)
        ' The same language-code suffix picks DescFR or DescEN. The value PKProfil is what both
        ' the status filter and the saved preferences compare against.
        clstStatus.DisplayMember = "Desc" & m_user.CodeLangueCourrante
        clstStatus.ValueMember = "PKProfil"

        'Read only
        dgvResult.ReadOnly = True
        dgvResult.AllowUserToAddRows = False
        dgvResult.AllowUserToDeleteRows = False
        dgvResult.AllowUserToOrderColumns = False
        dgvResult.ReadOnly = True
        dgvResult.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' Single selection matters, because OuvertureSelonSelection only ever reads
        ' SelectedRows(0).
        dgvResult.MultiSelect = False
        dgvResult.RowHeadersVisible = False
        dgvResult.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders

        dgvResult.DefaultCellStyle.SelectionBackColor = Color.LightBlue
        dgvResult.DefaultCellStyle.SelectionForeColor = Color.Black
        dgvResult.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty

        dgvResult.ClearSelection()

        ' The binding ties the open button to the grid's HasRows. After each bind the code also
        ' sets Enabled explicitly.
        btnOuvrirSelection.DataBindings.Add("Enabled", dgvResult, "HasRows")

        ' The saved layout is applied once before any data exists, and again after every bind.
        LoadSaveColumns()
        Me.Icon = ToIcon(My.Resources.Recherche, True, Color.White)

        ' In B2B2C mode the cancel checkbox and the status checks keep their designer defaults.
        If Not m_IsB2B2C Then
            LoadPreference()
        End If
        SetLogParameter()

        ' The automatic search runs only after the lists are filled and preferences applied, so it
        ' honours the checked statuses and the cancel checkbox. The flag is cleared so it runs
        ' once.
        If RechercheSurLoad Then
            btnSearch_Click(Nothing, Nothing)
            RechercheSurLoad = False
        End If
    End Sub

    'Convertir en icone
    Private Function ToIcon(ByVal img As Bitmap, ByVal makeTransparent As Boolean, ByVal colorToMakeTransparent As Color) As Icon
        If (makeTransparent) Then
            ' MakeTransparent changes the passed bitmap itself, not a copy.
            img.MakeTransparent(colorToMakeTransparent)
        End If
        Dim handle As IntPtr = img.GetHicon()
        ' Icon.FromHandle does not own the handle, so the clone is what allows the handle to be
        ' destroyed right after.
        Dim result As Icon = CType(Icon.FromHandle(handle).Clone(), Icon)
        ' user32 exists only on Windows; under Mono on Unix the call is skipped.
        If Environment.OSVersion.Platform <> PlatformID.Unix Then DestroyIcon(handle)
        Return result
    End Function

    ''' <summary>
    ''' Validation des valeurs entrés dans la recherche
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <join_code>RECHERCHE_08</join_code>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Cursor = Cursors.WaitCursor

        ' Each non-empty criterion adds one entry to lstWhereClause. The entries are then joined
        ' with AND or OR as chosen in cbTypeSearch, and the cancel filter is ANDed outside the
        ' result.
        Dim lstWhereClause As New ArrayList
        ' lstGroupe is scratch space for the sub-conditions of one criterion and is cleared before
        ' each use. lstGroup collects the GROUP BY columns.
        Dim lstGroupe As New ArrayList
        Dim lstGroup As New ArrayList

        Dim whereClause As String = ""
        Dim lstWhereNoPol As ArrayList

        ' PKClient is always grouped, so a client appears once for each combination of any extra
        ' grouped columns added below.
        lstGroup.Add("PKClient")
        '##################################################################################################
        'NOM IMPORTE OÙ DANS LE NOM
        If txtNom.Text.Trim <> "" Then
            ' Each word must appear somewhere in the joined first name, last name, AttDe and
            ' NomSalut. For example, "jean trem" gives two LIKE conditions joined by AND in a
            ' single entry. Empty words from doubled spaces are skipped.
            Dim wNom As String = String.Empty
            Dim toutLesNoms() As String = Split(txtNom.Text.Trim, " ")
            For Each Nom As String In toutLesNoms
                If Nom.Trim.Length = 0 Then
                    Continue For
                End If
                If wNom <> String.Empty Then
                    wNom = wNom & " AND "
                End If
                wNom = wNom & "CONCAT(IFNULL(`C`.`Prenom`,''),_utf8' ',IFNULL(`C`.`Nom`,''),_utf8' ',IFNULL(`C`.`AttDe`,''),_utf8' ',IFNULL(`C`.`NomSalut`,'')) LIKE '%" & Nom.Trim.MySQLEscape & "%'"
            Next
            If wNom <> String.Empty Then
                lstWhereClause.Add(wNom)
            End If
        End If

        '###################################################################################################

        If txtNoTel.Text.Trim <> "" Then
            ' The phone text goes through StringExtension.NumberOnly before being matched inside
            ' PN.Number.
            lstWhereClause.Add(String.Format("PN.Number LIKE '%{0}%'", StringExtension.NumberOnly(txtNoTel.Text)))
        End If

        'SI C'EST UN CLIENT B2B, ON VA VERIFIER QUE C'EST LUI OU SON RESPONSABLE
        If m_IsB2B2C = True Then
            If lstWhereClause.Count >= 1 Then
                Dim wClause As String = Join(lstWhereClause.ToArray, " OR ")
                lstWhereClause.Clear()
                lstWhereClause.Add("(" & wClause & ")")
            End If
        End If

        '#################################################################################################
        'NO POL
        If txtNoPol.Text.Trim <> "" Then
            ' Each space-separated word must match the same column, and either of the two columns
            ' may match. The police number is taken from P, or from PV when P has no row. For
            ' example, "AB 12" gives ((pol like %AB% AND pol like %12%) OR (NoContractFinancement
            ' like %AB% AND ... like %12%)).
            lstWhereNoPol = New ArrayList
            For Each Pol As String In New String() {"IF(P.PKPolice is NULL, PV.NoPolice,P.NoPolice)", "NoContractFinancement"}
                lstGroupe.Clear()
                For Each strPol As String In Split(txtNoPol.Text.MySQLEscape, " ")
                    lstGroupe.Add(Pol & " like '%" & strPol & "%'")
                Next
                lstWhereNoPol.Add("(" & Join(lstGroupe.ToArray(), " AND ") & ")")
            Next
            lstWhereClause.Add("(" & Join(lstWhereNoPol.ToArray(), " OR ") & ")")
            ' Grouping by NoPolice lists a client once for each matching policy number.
            lstGroup.Add("NoPolice")
        End If

        'eMail
        If txtEmail.Text.Trim <> "" Then
            ' Every space-separated word must occur in the same e-mail address.
            lstGroupe.Clear()
            For Each Email As String In Split(txtEmail.Text.MySQLEscape, " ")
                lstGroupe.Add("EM.eMail like '%" & Email & "%'")
            Next
            lstWhereClause.Add("(" & Join(lstGroupe.ToArray(), " AND ") & ")")
        End If

        '##No Fact
        If Not StringExtension.IsNullOrEmpty(txtNoFact.Text.Trim) Then
            lstWhereClause.Add(String.Format("F.NoFacture LIKE '%{0}%'", txtNoFact.Text.Trim.MySQLEscape))
        End If

        'ADDRESSE
        If txtAddress.Text.Trim <> "" Then
            ' Unlike e-mail and reference, each address word becomes its own top-level entry, so
            ' in OR mode a single word is enough. For example, "12 rue, Laval" yields "12", "rue,"
            ' and "Laval". Only a piece that is nothing but a comma or empty is skipped.
            Dim filter As String = "TRIM(CONCAT(TRIM(IFNULL(C.Rue,'')), ' ', TRIM(IFNULL(C.Ville,'')), ' ', TRIM(IFNULL(C.CodePostal,'')), ' ', TRIM(IFNULL(C.App,'')), ' ', TRIM(IFNULL(C.Province,'')))) LIKE '%{0}%'"

            For Each s As String In txtAddress.Text.Split(" "c)
                If s.Trim <> "," And s.Trim <> String.Empty Then
                    lstWhereClause.Add(String.Format(filter, (s).MySQLEscape))
                End If
            Next
        End If

        'REFERENCE
        If txtReference.Text.Trim <> "" Then
            ' Every space-separated word must occur in FC.Reference.
            lstGroupe.Clear()
            For Each Ref As String In Split(txtReference.Text.MySQLEscape, " ")
                lstGroupe.Add("FC.Reference like '%" & Ref & "%'")
            Next
            lstWhereClause.Add("(" & Join(lstGroupe.ToArray(), " AND ") & ")")
        End If

        '----MODULE
        If clstModule.CheckedItems.Count > 0 Then
            ' A client matches when either of its two module columns equals any checked module.
            ' Both columns are grouped.
            lstGroup.Add("M1_PkModule")
            lstGroup.Add("M2_PkModule")
            lstGroupe.Clear()
            For Each idModule As Object In clstModule.CheckedItems
                lstGroupe.Add("(M1.PkModule =" & CType(idModule, System.Data.DataRowView)("PkModule").ToString & " OR M2.PkModule =" & CType(idModule, System.Data.DataRowView)("PkModule").ToString & ")")
            Next
            lstWhereClause.Add("(" & Join(lstGroupe.ToArray(), " OR ") & ")")
        End If
        '-----

        '-----Producteur
        If clstProd.CheckedItems.Count > 0 Then
            ' The same two-column match is applied to producers through E1 and E2.
            lstGroup.Add("E1_PkProd")
            lstGroup.Add("E2_PkProd")
            lstGroupe.Clear()
            For Each idModule As Object In clstProd.CheckedItems
                lstGroupe.Add("(E1.PKEmployer =" & CType(idModule, System.Data.DataRowView)("PKEmployer").ToString & " OR E2.PKEmployer =" & CType(idModule, System.Data.DataRowView)("PKEmployer").ToString & ")")
            Next
            lstWhereClause.Add("(" & Join(lstGroupe.ToArray(), " OR ") & ")")
        End If

        '-----Succursale
        If clstSucc.CheckedItems.Count > 0 Then
            ' The same two-column match is applied to branches through S1 and S2.
            lstGroup.Add("S1_ID")
            lstGroup.Add("S2_ID")
            lstGroupe.Clear()
            For Each idSucc As Object In clstSucc.CheckedItems
                lstGroupe.Add("(S1.ID =" & CType(idSucc, System.Data.DataRowView)("ID").ToString & " OR S2.ID =" & CType(idSucc, System.Data.DataRowView)("ID").ToString & ")")
            Next
            lstWhereClause.Add("(" & Join(lstGroupe.ToArray(), " OR ") & ")")
        End If

        '-----Statut
        If clstStatus.CheckedItems.Count > 0 Then
            ' The checked profile keys become one IN list; for example, checked 3 and 7 give
            ' "(FKProfil IN (3,7))".
            lstGroup.Add("FKProfil")
            lstGroupe.Clear()
            For Each idStatus As Object In clstStatus.CheckedItems
                lstGroupe.Add(CType(idStatus, System.Data.DataRowView)(clstStatus.ValueMember).ToString)
            Next
            lstWhereClause.Add("(FKProfil IN (" & Join(lstGroupe.ToArray(), ",") & "))")
        End If

        '-----No. Contrat financier
        If Not StringExtension.IsNullOrEmpty(txtNoContraFinancement.Text) Then
            lstWhereClause.Add(String.Format("P.NoContractFInancement LIKE '%{0}%'", txtNoContraFinancement.Text.MySQLEscape))
        End If

        '-----Polices annulées
        Dim cancelFilter As String = ""
        ' Unless the box is checked, rows whose police status equals 2 are excluded. The status
        ' comes from P, or from PV when P is absent.
        If Not chkShowCancelPolicies.Checked Then
            cancelFilter = "(IF(P.PKPolice IS NULL, PV.FKStatusPolice,P.FKStatusPolice) <> 2)"
        End If

        ' The cancel filter alone does not count as a criterion. With no criterion, a translated
        ' message is shown and the previous results stay in the grid.
        If lstWhereClause.Count = 0 Then
            MsgBox(GetTraduction("CustomStringPasDeValeurDeRechercheDemande", Me.Name, m_user.GetLangueCode))
        Else
            'Gestion de la sélection Et/Ou dans le WhereClause
            If cbTypeSearch.SelectedIndex = 1 Then 'OU
                whereClause = Join(lstWhereClause.ToArray(), " OR ")
            Else 'ET
                whereClause = Join(lstWhereClause.ToArray(), " AND ")
            End If
            ' The cancel filter sits outside the parentheses, so OR mode cannot bypass it: "(A OR
            ' B) AND (status <> 2)".
            If cancelFilter <> "" Then
                whereClause = "(" & whereClause & ") AND " & cancelFilter
            End If

            ' The previous table is cleared and disposed before the new one is bound.
            clearDGVResult()
            ' pWhere also requires C.ShowInSearch and C.Active, plus module access on M1 or M2.
            ' pGroup comes from lstGroup, for example " GROUP BY PKClient, NoPolice".
            dgvResult.DGVDatabind(G_DBConnection.GetDataTableFromStoredProcedure("SP_V_SimpleSearch", New Dictionary(Of String, Object) From {
                                      {"pWhere", " WHERE C.ShowInSearch AND C.Active AND (" & whereClause & ") AND ((" & m_user.UserAvailableModule("M1.PkModule") & ")  OR (" & m_user.UserAvailableModule("M2.PkModule") & "))"},
                                      {"pOrder", "ORDER BY `C`.`Nom`,`C`.`Prenom`"},
                                      {"pChamps", ""},
                                      {"pGroup", " GROUP BY " & Join(lstGroup.ToArray, ", ")}}),
                                  m_CodeLangueCourrante,
                                  m_user)
            ' New columns arrive with each bind, so the saved layout is applied again.
            LoadSaveColumns()
        End If
        ' Runs on both branches, so the button reflects whatever the grid now holds.
        btnOuvrirSelection.Enabled = dgvResult.RowCount > 0
        dgvResult.Focus()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to CellDoubleClick.
    ''' </summary>
    Private Sub dgvResult_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvResult.CellDoubleClick
        OuvertureSelonSelection()
    End Sub

    ''' <summary>
    ''' Enter in any of the eight text boxes runs the search. Setting Handled keeps the carriage
    ''' return out of the box.
    ''' </summary>
    Private Sub txtAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAddress.KeyPress, txtEmail.KeyPress, txtNoPol.KeyPress, txtNom.KeyPress, txtNoTel.KeyPress, txtNoContraFinancement.KeyPress, txtReference.KeyPress, txtNoFact.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            btnSearch_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnQuitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuitter.Click
        Me.Close()
    End Sub

    Private Sub btnOuvrirSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOuvrirSelection.Click
        OuvertureSelonSelection()
    End Sub

    ''' <summary>
    ''' Requires the bound grid to have columns named No_Fiche_Client and PKClient. The event is
    ''' raised in both modes; the keys are stored and the form closed only when CloseAfter is True.
    ''' </summary>
    Private Sub OuvertureSelonSelection()
        If dgvResult.SelectedRows.Count > 0 Then
            If dgvResult.SelectedCells(0).ColumnIndex > -1 And dgvResult.SelectedRows(0).Index > -1 Then
                Cursor = Cursors.WaitCursor
                ' The event is raised before any close, so subscribers get the fiche number even
                ' when the form is used as a dialog.
                RaiseEvent ReturnPKFicheClient(CInt(dgvResult.SelectedRows(0).Cells("No_Fiche_Client").Value))
                If CloseAfter Then
                    SelectedFC = CInt(dgvResult.SelectedRows(0).Cells("No_Fiche_Client").Value)
                    SelectedPKClient = CInt(dgvResult.SelectedRows(0).Cells("PKClient").Value)
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    Public Overrides Sub SetLogParameter()
        ' The base class runs first, then this form's LogInformation is initialised.
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Private Sub dgvResult_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvResult.KeyDown
        ' Enter or Ctrl+O opens the selected row. SuppressKeyPress stops the grid from handling
        ' Enter itself, which would move the selection down.
        If e.KeyCode = Keys.Enter _
            Or (e.Control AndAlso e.KeyCode = Keys.O) Then
            OuvertureSelonSelection()
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub numFicheClient_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles numFicheClient.KeyDown
        ' Raises the event straight from the numeric box, with no search. SelectedFC is not stored
        ' and the form does not close.
        If e.KeyCode = Keys.Enter Then
            RaiseEvent ReturnPKFicheClient(Convert.ToInt32(numFicheClient.Value))
        End If
    End Sub

    Private Sub frmRecherche_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Alt plus a letter moves focus to the matching field. The key press is suppressed so it
        ' is not passed on.
        If e.Alt Then
            If e.KeyCode = Keys.N Then
                txtNom.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.P Then
                txtNoPol.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.T Then
                txtNoTel.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.E Then
                txtEmail.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.A Then
                txtAddress.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.S Then
                clstSucc.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.M Then
                clstModule.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.D Then
                clstProd.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.U Then
                clstStatus.Focus()
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.G Then
                cbTypeSearch.Focus()
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    Private Sub frmRecherche_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' A preset table is bound here rather than in Load. The first row is then selected if
            ' any exist; otherwise focus goes to the name box.
            If TableToSearchOnLoad IsNot Nothing Then
                LoadWithTable()
            End If

            If dgvResult.RowCount > 0 Then
                dgvResult.Focus()
                dgvResult.Rows(0).Selected = True
            Else
                txtNom.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSaveLayout_Click(sender As Object, e As EventArgs) Handles btnSaveLayout.Click
        dgvResult.SaveLayout(m_user, ReportID)
    End Sub

    Private Sub btnClearSavedLayout_Click(sender As Object, e As EventArgs) Handles btnClearSavedLayout.Click
        dgvResult.DeleteLayout(m_user, ReportID)
    End Sub

    Private Sub LoadSaveColumns()
        ' Applies the saved layout for ReportID, passing Nothing for the grid argument.
        dgvResult.FormatUI(m_user, CType(Nothing, EvrorenDataGridView), ReportID, G_DBConnection)
    End Sub

    Private Sub LoadPreference()
        ' The saved cancel preference is applied before statuses are checked.
        chkShowCancelPolicies.Checked = m_user.GetSearchShowCancelPolicies
        CheckStatusAccordingToPreferences()
    End Sub

    Private Sub CheckStatusAccordingToPreferences()
        Dim SearchCheckStatus As List(Of Integer) = m_user.GetSearchCheckStatus
        ' An empty saved list leaves the designer checks untouched. Otherwise every item is set to
        ' match exactly: saved [3,5] with items 1, 3 and 5 leaves 1 unchecked and 3 and 5 checked.
        If SearchCheckStatus.Any Then

            For i As Integer = 0 To clstStatus.Items.Count - 1
                If SearchCheckStatus.Contains(Integer.Parse(CType(clstStatus.Items(i), System.Data.DataRowView)("PKProfil").ToString)) Then
                    clstStatus.SetItemChecked(i, True)
                Else
                    clstStatus.SetItemChecked(i, False)
                End If
            Next

        End If
    End Sub

    Private Sub frmRecherche_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the bound table when the form closes.
        clearDGVResult()
    End Sub

    Private Sub clearDGVResult()

        ' Does nothing when no table is bound. Otherwise the table is cleared, disposed, then
        ' detached from the grid.
        If dgvResult.DataSource IsNot Nothing Then
            ' DataSource is always a cEvrorenDataTable, because every bind in this form passes
            ' one.
            CType(dgvResult.DataSource, cEvrorenDataTable).Clear()
            CType(dgvResult.DataSource, cEvrorenDataTable).Dispose()
            dgvResult.DataSource = Nothing
        End If


    End Sub

End Class
