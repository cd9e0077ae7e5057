' Lets the user file documents into a client's paperless store. Dropped files, files passed to the
' first constructor, or a single message passed to the second become rows of PathTable, bound to
' lstFile; InsertRows files straight away any name of the form client_policy_rest that matches the
' database. For the other rows the user picks a client in cbFiche; refreshListPolice fills the
' policy list, and LoadPoliceValues then reloads the client's stored documents and claims.
' btGo_Click runs UploadFiles, InsertFile and CopyImageAndPlace, then Finished moves the originals
' through MovingFile into TransferedPath. Other modes are a timer that rescans the scan folder
' every two minutes, and a bulk export of stored documents, notes and tasks into folders.
Imports System.IO
Imports System
Imports System.Reflection
Imports System.Data
Imports System.Data.Common
Imports MySql
Imports MySql.Data.MySqlClient
Imports BelmeRen
Imports Libs
Imports System.Linq
Imports SevenZip
Public Class frmTransfertSansPapier
    Inherits EvrorenForm

    ''' <summary>
    ''' Holds the sender, recipient, subject and file path given to the second constructor. In VB a
    ''' Nothing string equals String.Empty, so with the first constructor emailA compares equal to
    ''' String.Empty and the single-message branches in Load, btGo_Click and Finished are skipped.
    ''' </summary>
    Private Structure AjoutEmail
        Dim emailDe As String
        Dim emailA As String
        Dim sujet As String
        Dim path As String
    End Structure
#Region "Variables"
    ''' <summary>
    ''' Staging list: callers fill it, pass it to InsertRows and clear it straight after. The first
    ''' constructor keeps the caller's list itself rather than a copy, so that clear also empties
    ''' the caller's list. The second constructor leaves it Nothing, and Load creates it before
    ''' adding the message path.
    ''' </summary>
    Private FilePath As List(Of String)
    ''' <summary>
    ''' Rows waiting for a manual transfer, bound to lstFile. Menu actions use lstFile.SelectedIndex
    ''' directly as a row index, which works because the list shows the table unsorted.
    ''' </summary>
    Private PathTable As cEvrorenDataTable
    ''' <summary>
    ''' Receives every dropped or passed path for which File.Exists is false, such as a folder; such
    ''' paths get no row in PathTable.
    ''' </summary>
    Private FolderList As New List(Of String)
    Private m_FicheClient As cEvrorenDataTable
    ''' <summary>
    ''' Filled by refreshListPolice. PKPolice holds PoliceNum as text for a regular policy and "V"
    ''' plus PoliceNum for a life policy, so FeedListVie_Police can tell the two apart.
    ''' </summary>
    Private m_Police As cEvrorenDataTable ''Table contenant les noms policies pour la fiche client selectione
    ''' <summary>
    ''' Temporary copies written by GetFileBD; FormClosing tries to delete each one.
    ''' </summary>
    Private LoadedFileName As New List(Of String)
    ''' <summary>
    ''' Folder that moved originals go into. The name ends with a backslash, so MovingFile appends
    ''' the file name to it directly.
    ''' </summary>
    Private TransferedPath As String = g_FolderIntermediaireUser & "DocTrf\"
    ''' <summary>
    ''' Originals whose File.Move failed in MovingFile. Finished clears it first, and MoveFiles
    ''' lists what it holds afterwards.
    ''' </summary>
    Private DocumentNonBouge As New List(Of String)
    ''' <summary>
    ''' Time of the next automatic scan, set by tmrAutoParseFolder_Tick and read by the countdown
    ''' label.
    ''' </summary>
    Private TempNextAutoParse As Date
    Dim m_UnEmail As AjoutEmail
#End Region
#Region "New, Dispose"
    ''' <summary>
    ''' Auto-import mode is chosen here: AutoParseFolder True turns the form into a folder watcher
    ''' instead of a transfer screen.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, ByVal files As List(Of String), ByVal AutoParseFolder As Boolean)
        Call BeforeInit()

        m_user = user

        If Not files Is Nothing Then
            FilePath = files
        Else
            FilePath = New List(Of String)

        End If
        InitializeComponent()

        CreateTable()
        SetLogParameter()

        'Creation du dossier si ce dossier n'existe pas
        If Not Directory.Exists(TransferedPath) Then
            Directory.CreateDirectory(TransferedPath)
        End If

        ' In auto-import mode only top-level controls are disabled; close, the info label and the
        ' run-now button are turned back on and brought to the front, above the disabled controls.
        If AutoParseFolder Then
            'Disabler tous les items a leur chargement
            For Each c As Control In Controls
                c.Enabled = False
            Next
            btClose.Enabled = True
            Me.Text &= " ( MODE AUTOIMPORT )"
            lblInfoAutoParseFolder.Enabled = True
            lblInfoAutoParseFolder.Visible = True
            btFaireMaintenant.Visible = True
            lblInfoAutoParseFolder.BringToFront()
            btFaireMaintenant.BringToFront()
            'Si l'auto import est ouvert aller chercher les fichier toutes les 2 minutes
            tmrAutoParseFolder.Interval = 2 * 60 * 1000
            ' Calling the handler directly runs the first scan now, inside the constructor. The
            ' handler enables the timer at its end, so the 120000 ms cycle starts from this call.
            tmrAutoParseFolder_Tick(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Opens the form for one message file. The addresses and subject are kept in m_UnEmail so Load
    ''' can guess the client and policy from them.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, ByVal emailDe As String, ByVal emailA As String, ByVal sujet As String, ByVal path As String)
        Call BeforeInit()

        m_user = user

        m_UnEmail.emailDe = emailDe
        m_UnEmail.emailA = emailA
        m_UnEmail.sujet = sujet
        m_UnEmail.path = path
        InitializeComponent()
        CreateTable()
        SetLogParameter()

        'Creation du dossier si ce dossier n'existe pas
        If Not Directory.Exists(TransferedPath) Then
            Directory.CreateDirectory(TransferedPath)
        End If

        ' With one message there are no stored documents to browse, so that side of the form is
        ' hidden and the window ends 10 pixels after lstFile.
        lstDoc.Visible = False
        btOpen.Visible = False
        rbAlpha.Visible = False
        rbDate.Visible = False
        Me.Width = lstFile.Right + 10

    End Sub

#End Region

    ''' <summary>
    ''' Lists the translation keys this form reads through GetTraduction. Both constructors call it
    ''' first, before InitializeComponent.
    ''' </summary>
    Private Sub BeforeInit()
        Me.m_CustomStringUsed = New List(Of String) From {"CustomStringFileTransferCompleted", "CustomStringDocumentPasBougable",
                                                          "CustomStringChoisirNouveauNom", "CustomStringRenommerLeFicherPourLOuvrir",
                                                          "CustomStringImpossibleDOuvrirLeFicher", "CustomStringWindowsNeSaisPasCommentOuvirCeFicher",
                                                          "CustomStringPlusDuneSucc"}
    End Sub

#Region "Changement taille listbox imageList"

    ''' <summary>
    ''' Both drop kinds go through the same path: collect the paths in FilePath, pass them to
    ''' InsertRows, rebind, then clear FilePath for the next drop.
    ''' </summary>
    Private Sub lbFile_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _
        lstFile.DragDrop
        'Ajoute les données à la fin du listbox de gauche
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files() As String
            files = e.Data.GetData(DataFormats.FileDrop)

            For Each sFile As String In files
                FilePath.Add(sFile)
            Next
            InsertRows(FilePath)
            BindList()

            FilePath.Clear()

        ElseIf e.Data.GetDataPresent("RenPrivateMessages") Then
            Try
                Dim s As String = e.Data.GetData(DataFormats.UnicodeText).ToString()

                For Each sUnMail As String In OutlookIntegration.GetMails(s)
                    FilePath.Add(sUnMail)
                Next

                InsertRows(FilePath)
                BindList()

                FilePath.Clear()

            Catch ex As OutlookRequestNotFoundException
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error - Outlook request not found")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Called after each InsertRows so lstFile shows the current PathTable, with its icon chosen
    ''' from the Extention column.
    ''' </summary>
    Private Sub BindList()
        lstFile.DataSource = PathTable
        lstFile.DisplayMember = "FileName"
        lstFile.ActivateIconList = "Extention" ' ListBoxWithAutomaticIcon
    End Sub

    ''' <summary>
    ''' KeyState is a bit mask: 1 is the left mouse button and 8 is Ctrl. So 9 means left drag with
    ''' Ctrl held, which copies; any other state moves.
    ''' </summary>
    Private Sub lbFile_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _
        lstFile.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            If e.KeyState = 9 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If

        ElseIf e.Data.GetDataPresent("RenPrivateMessages") Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' All five columns are strings. FileName is the display name without extension, PathToTransfer
    ''' is the full path with doubled backslashes, and DescInfo holds an optional description that
    ''' UploadFiles saves as Desc.
    ''' </summary>
    Private Sub CreateTable()

        'ne se met pas a jour si ajoute par le code
        PathTable = New cEvrorenDataTable


        Dim col As New DataColumn()

        col.DataType = GetType(System.String)
        col.ColumnName = "FullPath"
        PathTable.Columns.Add(col)

        col = New DataColumn()
        col.DataType = GetType(System.String)
        col.ColumnName = "Extention"
        PathTable.Columns.Add(col)

        col = New DataColumn()
        col.DataType = GetType(System.String)
        col.ColumnName = "FileName"
        PathTable.Columns.Add(col)

        col = New DataColumn()
        col.DataType = GetType(System.String)
        col.ColumnName = "PathToTransfer"
        PathTable.Columns.Add(col)

        col = New DataColumn()
        col.DataType = GetType(System.String)
        col.ColumnName = "DescInfo"
        PathTable.Columns.Add(col)

    End Sub

    ''' <summary>
    ''' Each path is either filed at once, listed in PathTable, or put in FolderList when it is not
    ''' an existing file. After the loop, the form closes for the user code "USR01".
    ''' </summary>
    Public Sub InsertRows(ByVal lesFilePath As List(Of String))
        Dim mySfile As FileInfo
        For Each sFile As String In lesFilePath

            If File.Exists(sFile) Then
                mySfile = New FileInfo(sFile)
                ' Hyphens count as underscores. Example: "1234-5-Facture.pdf" becomes
                ' "1234_5_Facture.pdf" and splits into "1234", "5" and "Facture.pdf", meaning
                ' policy 5 of client 1234.
                Dim FileParsed As String() = Replace(mySfile.Name, "-", "_").Split("_")
                Dim IsHandled As Boolean = False

                ' At least three pieces are needed, so a name such as "1234_5.pdf" with no rest is
                ' listed for manual transfer.
                If FileParsed.Count > 2 AndAlso IsNumeric(FileParsed(0)) AndAlso IsNumeric(FileParsed(1)) Then
                    Dim IsForPolice As Boolean = False
                    Dim nQuery As String
                    ' VB converts the piece to a number for this test, so "0" or "00" means a
                    ' client-level document and checks FicheClient; any other number checks
                    ' Polices.
                    If FileParsed(1) <> 0 Then
                        nQuery = "SELECT COUNT(*) FROM Polices WHERE FKFicheClient = " & FileParsed(0) & " AND PoliceNum =" & FileParsed(1)
                        IsForPolice = True
                    Else
                        nQuery = "SELECT COUNT(*) FROM FicheClient WHERE PKFicheClient = " & FileParsed(0)
                    End If

                    If G_DBConnection.GetDataScalar(nQuery) > 0 Then
                        ' A client whose FKSucc is 0 or missing is not filed here; the file falls
                        ' through to the manual list.
                        Dim SuccursaleForClient As Integer = G_DBConnection.GetDataScalar("SELECT FKSucc FROM FicheClient WHERE PKFicheClient = " & FileParsed(0), 0)
                        If SuccursaleForClient > 0 Then
                            Dim SetClause As String = ""
                            If IsForPolice Then
                                SetClause = "FKPolice = " & FileParsed(1) & ",Assigned = 'FKPolice'"
                            Else
                                SetClause = "Assigned = 'FKFicheClient'"
                            End If
                            ' Strips the prefix by length. In the example the prefix "1234_5_" is
                            ' 7 characters, so the stored name is "Facture.pdf", whether hyphens
                            ' or underscores were used.
                            Dim StoredFileName As String = mySfile.Name.Substring((FileParsed(0) & "_" & FileParsed(1) & "_").Length)
                            ' SetClause is passed as InsertFile's ExtraData (the SET fragment),
                            ' and StoredFileName here is passed as the stored FileName. On -2, or -3
                            ' when the distant database is out of reach, the file is left where it is.
                            Select Case InsertFile(SetClause, SuccursaleForClient, FileParsed(0), mySfile.FullName.Replace("\", "\\"), StoredFileName, mySfile.Extension)
                                Case -2, -3 'Le Fichier est cassé ou décompresion du fichier dans le fichier ne peux se faire
                                Case Else 'Tout est beau au monde
                                    ' MovingFile grows DocumentNonBouge only when File.Move fails.
                                    ' The message therefore appears only when the original was moved.
                                    Dim DocNonPossible As Integer = DocumentNonBouge.Count
                                    ' Auto-filed originals are moved at once. Unlike Finished,
                                    ' this move does not depend on the
                                    ' SuppressionImportationAutomatiqueScan preference.
                                    MovingFile(mySfile.Name, mySfile.FullName.Replace("\", "\\"), mySfile.Extension)
                                    If DocNonPossible = DocumentNonBouge.Count Then
                                        If m_user.CodeUtil <> "USR01" Then
                                            MsgBox("Document " & mySfile.Name & " transféré dans le client/police.")
                                        End If
                                    End If
                                    LoadDocuments()
                            End Select
                            ' IsHandled is set even after -2 or -3, so a file whose upload failed
                            ' gets no PathTable row either.
                            IsHandled = True

                            If IsForPolice Then
                                ' Called with the client number, and only for policy-level files.
                                mDeltek.UpdatePoliceSansPapier(FileParsed(0))
                            End If
                        End If
                    End If
                End If

                ' Anything not filed above becomes a row that waits for btGo_Click. The name
                ' without extension goes in FileName and the extension, dot included, in
                ' Extention.
                If IsHandled = False Then
                    Dim row As DataRow
                    row = PathTable.NewRow()
                    row("FullPath") = mySfile.FullName
                    row("Extention") = mySfile.Extension
                    row("FileName") = IO.Path.GetFileNameWithoutExtension(mySfile.FullName)
                    row("PathToTransfer") = mySfile.FullName.Replace("\", "\\")
                    ' Registers the extension so the list can show its icon.
                    lstFile.AddIconExtToList(mySfile.Extension)
                    PathTable.Rows.Add(row)
                End If
            Else
                FolderList.Add(sFile)
            End If

        Next

        If m_user.CodeUtil = "USR01" Then
            Me.Close()
        End If
    End Sub


#End Region
#Region "EventsForm"
    Private Sub frmTransfertSansPapier_ChangingLanguage(ByVal idNewLangue As Integer, ByVal strNewLangue As String,
                                                        ByVal strNewCode As String) Handles Me.ChangingLanguage
        ' Refreshes the version label whenever the language changes.
        lblVersion.Text = "v. " & [Assembly].GetExecutingAssembly().GetName().Version.ToString()
    End Sub

    ''' <summary>
    ''' Deletion is best effort: a temporary copy still open in another program stays on disk.
    ''' </summary>
    Private Sub frmTransfertSansPapier_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        For Each sFile As String In LoadedFileName
            Try
                File.Delete(sFile)
            Catch
                'rien a faire le fichier est utiliser ailleur
            End Try
        Next
    End Sub

#Region "Transfert"

    Private Sub frmTransfertSansPapier_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The count is above zero only when a licence row has ConciliationAutomatique set and this
        ' employee's rights row has D_ConciliationAutomatique set. Only then is the Excel import
        ' button shown.
        Dim SqlStr As String = " SELECT COUNT(L.`ID`)" & vbCrLf &
                                   " FROM Licences AS L" & vbCrLf &
                                   " JOIN DroitUtilisateurs AS DU" & vbCrLf &
                                   "   ON DU.`FKEmployer` = {0}" & vbCrLf &
                                   "   AND DU.`D_ConciliationAutomatique`" & vbCrLf &
                                   "WHERE L.`ConciliationAutomatique`"
        If G_DBConnection.GetDataScalar(String.Format(SqlStr, m_user.ID), 0) > 0 Then
            'Button Conciliation automatique
            btImportExcel.Visible = True
            btImportExcel.Enabled = True
        End If


        ' Processes the files given to the first constructor, now that the controls exist. In
        ' auto-import mode the first scan has already cleared FilePath, so nothing runs here.
        If Not FilePath Is Nothing AndAlso FilePath.Count > 0 Then
            InsertRows(FilePath)
            BindList()
            FilePath.Clear()
        End If

        'Fill the combobox

        Call RefreshListClient()

        ' The first row, with PkSousType 0, stands for "no task"; btGo_Click creates a task only
        ' when the chosen PkSousType is above 0. Completer is 1 for sub-types of the 'log' type.
        cmbTaches.DataSource = G_DBConnection.GetDataTable("SELECT 0 AS PkSousType,0 AS PKType,0 as Completer,'Aucune tâche' AS DescFR,'No task' AS DescEN  " & vbCrLf &
                                         "UNION ALL " & vbCrLf &
                                         "SELECT  " & vbCrLf &
                                         vbTab & "PkSousType,PKType, CodeType='log' AS Completer," & vbCrLf &
                                         vbTab & "CONCAT(NomTypeFR,' - ',NomSousTypeFR) AS DescFR, " & vbCrLf &
                                         vbTab & "CONCAT(NomTypeEN,' - ',NomSousTypeEN) AS DescEN " & vbCrLf &
                                         "FROM `TachesSousType` AS TST LEFT JOIN TachesType AS TT ON TST.FKType=TT.PKType " & vbCrLf &
                                         "WHERE TST.Actif AND (PKType<>4 or CodeType='log')" & vbCrLf &
                                         "ORDER BY PKType,DescFR;", False)

        ' The display column is "Desc" plus the user's language code, matching DescFR or DescEN in
        ' the query.
        cmbTaches.DisplayMember = "Desc" & m_user.CodeLangueCourrante
        cmbTaches.ValueMember = "PkSousType"

        If m_UnEmail.emailA <> String.Empty Then

            Dim newSujet As String = m_UnEmail.sujet
            chkPoliceAnnul.Checked = True

            ' Subject pattern client-policy-rest. Example: "RE: TR: RE: 1234-5-Renewal" splits on
            ' "-". The prefix loop checks each prefix once, in list order: RE: leaves "TR: RE:
            ' 1234", FWD: does not match, TR: leaves "RE: 1234", and the next RE: leaves "1234".
            If Split(m_UnEmail.sujet, "-").Count >= 3 Then
                Dim NoPoliceSujet As New List(Of String)(Split(m_UnEmail.sujet, "-"))

                'Remove les abréviations pour le sujet de l'email
                For Each abreviation As String In New String() {"RE:", "FWD:", "TR:", "RE:", "RE:"}

                    If UCase(NoPoliceSujet.Item(0)).StartsWith(abreviation) Then
                        NoPoliceSujet.Item(0) = NoPoliceSujet.Item(0).Substring(Len(abreviation)).Trim  'Remove les prefixes courants

                    End If
                Next

                ' When policy 5 of client 1234 exists, the client is selected, policy 5 is
                ' checked, and the first two pieces are dropped, leaving "Renewal" as the document
                ' name.
                If IsNumeric(NoPoliceSujet.Item(0)) And IsNumeric(NoPoliceSujet.Item(1)) Then
                    If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Polices WHERE FKFicheClient = " & NoPoliceSujet.Item(0) &
                        " AND PoliceNum=" & NoPoliceSujet.Item(1) & ";", 0) > 0 Then
                        cbFiche.SelectedValue = CInt(NoPoliceSujet.Item(0))
                        Application.DoEvents()
                        refreshListPolice()
                        bclbPolice.SetCheckedItems(New List(Of String) From {NoPoliceSujet.Item(1)}, "PoliceNum")

                        NoPoliceSujet.RemoveAt(0)
                        NoPoliceSujet.RemoveAt(0)
                        newSujet = Join(NoPoliceSujet.ToArray, "-")
                    End If
                End If

            Else

                Dim dtFicheClient As DataTable = G_DBConnection.GetDataTable("SELECT DISTINCT C.FKFicheClient " &
                                                     "FROM eMail AS E " &
                                                     "JOIN Clients AS C ON E.FKClient = C.PKClient " &
                                                     "WHERE E.Actif AND E.eMail = '" & If(m_UnEmail.emailA, String.Empty).MySQLEscape & "';", False)


                If dtFicheClient.Rows.Count > 0 Then
                    cbFiche.SelectedValue = dtFicheClient.Rows(0)(0)
                    Application.DoEvents()
                    refreshListPolice()
                Else
                    Dim dtFicheClientFromEmail As DataTable = G_DBConnection.GetDataTable("SELECT DISTINCT C.FKFicheClient " &
                                                     "FROM eMail AS E " &
                                                     "JOIN Clients AS C ON E.FKClient = C.PKClient " &
                                                     "WHERE E.Actif AND E.eMail = '" & If(m_UnEmail.emailDe, String.Empty).MySQLEscape & "';", False)

                    If dtFicheClientFromEmail.Rows.Count > 0 Then
                        cbFiche.SelectedValue = dtFicheClientFromEmail.Rows(0)(0)
                        Application.DoEvents()
                        refreshListPolice()
                    End If

                End If

            End If

            ' The message path goes through InsertRows like a dropped file. PathTable starts empty
            ' in this mode, so row 0 is the message, and its display name is replaced by the
            ' cleaned subject.
            If FilePath Is Nothing Then FilePath = New List(Of String)
            FilePath.Add(m_UnEmail.path)
            InsertRows(FilePath)

            BindList()
            FilePath.Clear()

            PathTable.Rows(0)("FileName") = newSujet

            ' Same client resolution as btGo_Click, without the "number - name" parsing. The
            ' transfer starts by itself only when a client and at least one policy are already
            ' chosen.
            Dim ficheClientID As Integer = -1

            If IsNumeric(cbFiche.Text) Then
                ficheClientID = CInt(cbFiche.Text)
            ElseIf cbFiche.SelectedIndex <> -1 Then
                ficheClientID = CInt(cbFiche.SelectedValue)
            Else
                ficheClientID = -1
            End If

            If ficheClientID > -1 AndAlso bclbPolice.DataSource IsNot Nothing AndAlso bclbPolice.getLstChecked("PoliceNum").Count > 0 Then
                btGo_Click(Nothing, Nothing)
            End If

        End If
        VerifSearchMode()

    End Sub

    ''' <summary>
    ''' In the two refresh-button search modes the client combo is narrowed by 25 pixels to make
    ''' room for btRefresh. In the other modes the button stays hidden.
    ''' </summary>
    Private Sub VerifSearchMode()
        If m_user.getRechercheSansPapierAPI() = SansPapierApiSearch.Refresh_Button Or
                    m_user.getRechercheSansPapierAPI() = SansPapierApiSearch.Refresh_Button_On_search_and_Focus_Lost Then
            cbFiche.Size = New Size(cbFiche.Size.Width - 25, cbFiche.Size.Height)
            btRefresh.Visible = True
            btRefresh.Enabled = True
        Else
            btRefresh.Visible = False
            btRefresh.Enabled = False
        End If

    End Sub

    Private Function IsFile(ByVal Path As String) As Boolean
        Return File.Exists(Path)
    End Function

    ''' <summary>
    ''' Reads the columns of an uploaded row that CopyNewRow copies into each extra row. PKFile,
    ''' Assigned and the policy, life and claim keys are left out; UpdateSansPapier sets those on
    ''' each copy.
    ''' </summary>
    Private Function GetSansPapierTemplate(ByRef PKSansPapier As Integer) As cEvrorenDataTable
        Dim SqlStr As String = "SELECT FSP.`FKCabinet`," & vbCrLf &
                           "FSP.`FKSuccursale`," & vbCrLf &
                           "FSP.`FKFicheClient`," & vbCrLf &
                           "FSP.`FileID`," & vbCrLf &
                           "FSP.`FileIDOriginal`," & vbCrLf &
                           "FSP.`FileName`," & vbCrLf &
                           "FSP.`FileType`," & vbCrLf &
                           "FSP.FileSize," & vbCrLf &
                           "FSP.`Folders`," & vbCrLf &
                           "FSP.`Created`," & vbCrLf &
                           "FSP.`FilesDate`," & vbCrLf &
                           "FSP.`Desc`" & vbCrLf &
                           "FROM FilesSansPapier AS FSP" & vbCrLf &
                           "WHERE FSP.PKFile = {0};"

        Return G_DBConnection.GetDataTable(String.Format(SqlStr, PKSansPapier), False)
    End Function

    ''' <summary>
    ''' Builds the SET values from the Assigned column name. Example: Assigned "FKPolice" and id 5
    ''' give Assigned='FKPolice' and FKPolice='5'. The first call updates the uploaded row itself;
    ''' each later call inserts a copy from the template and updates that copy. FirstOneUpdated is
    ''' ByRef, so the caller's flag flips after the first call.
    ''' </summary>
    Private Sub UpdateSansPapier(ByRef PKPolice As Integer, ByVal Assigned As String, ByRef TableTemplate As cEvrorenDataTable, ByRef FirstOneUpdated As Boolean, ByVal PkToUpdate As Integer)
        Dim Dico As New Dictionary(Of String, String)
        Dico.Add("Assigned", Assigned)
        Dico.Add(Assigned, PKPolice.ToString)

        ' If the claim chosen in cbSin belongs to this policy number, the document is attached to
        ' that claim instead: Assigned becomes FKSin and FKSin gets the claim key. Life policies
        ' never take this branch.
        If Assigned = "FKPolice" AndAlso CType(cbSin.SelectedItem, DataRowView)("NoPolice") = PKPolice Then
            Dico("Assigned") = "FKSin"
            Dico.Add("FKSin", cbSin.SelectedValue)

        End If

        If Not cbSousDossier.SelectedText.IsNullOrEmpty Then
            ' Double backslashes in the folder text are stored as "#". LoadSousDossier turns them
            ' back into a backslash when it lists folders.
            Dico.Add("Folders", cbSousDossier.SelectedText.Replace("\\", "#"))
        ElseIf Not cbSousDossier.Text.IsNullOrEmpty Then
            Dico.Add("Folders", cbSousDossier.Text.Replace("\\", "#"))
        End If

        If FirstOneUpdated Then    ''Check s'il n'y a pas deja eu une update pour le sans paier
            PkToUpdate = CopyNewRow(TableTemplate)
        End If
        G_DBConnection.Update("FilesSansPapier", Dico, "PKFile = " & PkToUpdate, False)
        FirstOneUpdated = True

    End Sub

    'Pour que quand la ligne est dans deux endroit a la fois
    Private Sub CopyImageAndPlace(ByVal PKSansPapier As Integer)
        Dim ListPK As New List(Of String)
        Dim Listvie As New List(Of String)
        FeedListVie_Police(ListPK, Listvie)
        Dim FirstOneUpdated As Boolean = False

        Dim TableTemplate As cEvrorenDataTable = GetSansPapierTemplate(PKSansPapier)

        'Update les Police
        For Each IDPolice As String In ListPK
            UpdateSansPapier(IDPolice, "FKPolice", TableTemplate, FirstOneUpdated, PKSansPapier)
        Next

        'Update les Vie
        For Each IDVie As String In Listvie
            UpdateSansPapier(IDVie, "FKVie", TableTemplate, FirstOneUpdated, PKSansPapier)
        Next

        'Se fait a la toute fin pour évité d'avoir deux images avec le txt FKFicheclient vide lorsque que le document est
        'Rattacher a aucunes polices ou vies 
        If FirstOneUpdated = False Then
            Dim Dico As New Dictionary(Of String, String)
            Dico.Add("Assigned", "FKFicheClient")

            G_DBConnection.Update("FilesSansPapier", Dico, "PKFile = " & PKSansPapier, False)
        End If
    End Sub

    ''' <summary>
    ''' Copies the first template row column by column into a new FilesSansPapier row and returns
    ''' the key that Insert gives back.
    ''' </summary>
    Private Function CopyNewRow(ByRef RowTemplate As cEvrorenDataTable) As Integer
        Dim Dico As New Dictionary(Of String, Object)
        For Each col As DataColumn In RowTemplate.Columns
            Dico.Add(col.ColumnName, RowTemplate(0)(col.ColumnName))
        Next
        Return G_DBConnection.Insert("FilesSansPapier", Dico)
    End Function

    ''' <summary>
    ''' The rows are inserted with only FileName and Uploader set. CopyImageAndPlace then assigns
    ''' each one. Return values of -2 and -3 are skipped and left out of the returned list, and
    ''' their rows are marked with the value as RowError so btGo_Click keeps them listed.
    ''' </summary>
    Private Function UploadFiles(ByVal NoFicheClient As Integer) As List(Of Integer)
        ' A missing branch gives 0 here. The user is then told and the returned list is empty, so
        ' btGo_Click treats the whole batch as unfiled.
        Dim SuccursaleForClient As Integer = G_DBConnection.GetDataScalar("SELECT FKSucc FROM FicheClient WHERE PKFicheClient = " & NoFicheClient, 0)

        Dim ExtraData As String = ""
        Dim ListOfUploadPK As New List(Of Integer)
        If SuccursaleForClient > 0 Then 'Succursale existe = transfert passer le seuil
            For Each row As DataRow In PathTable.Rows
                ' No SET fragment is passed, so InsertFile stores only FileName, which is the
                ' display name, possibly renamed by the user, and Uploader. CopyImageAndPlace then
                ' assigns the row.
                Dim PkFile As Integer = InsertFile("", SuccursaleForClient, NoFicheClient, row("PathToTransfer"), row("FileName"), row("Extention"))
                If PkFile > 0 Then 'Tout est beau au monde
                    ListOfUploadPK.Add(PkFile)
                    If row("DescInfo").ToString <> "" Then
                        G_DBConnection.Update("FilesSansPapier", New Dictionary(Of String, String) From {{"Desc", row("DescInfo").ToString}}, "PKFile = " & PkFile, False)
                    End If
                    CopyImageAndPlace(PkFile)
                Else
                    row.RowError = PkFile.ToString
                End If
            Next
        Else
            cMessageBox.Show(mDeltek.GetTraduction("CustomStringPlusDuneSucc", Me.Name, m_user.GetLangueCode),
                             m_user.LangueCourrante)
        End If

        Return ListOfUploadPK
    End Function

    ''' <summary>
    ''' Returns -3 without uploading when the distant database cannot be reached. Otherwise
    ''' SaveFileToBD returns the new PKFile, or -2 for an empty document; any value other than -2
    ''' gets FilesDate and the ExtraData fields written to it. ExtraData is ByRef, so the caller's
    ''' string grows.
    ''' </summary>
    Private Function InsertFile(ByRef ExtraData As String, ByRef Succursale As Integer, ByRef NoFicheClient As Integer,
                ByRef FilePath As String, ByRef FileName As String, ByRef Extension As String) As Integer
        If G_DBConnection.checkConnectionToDistantDatabase() Then
            Dim LastID As Integer = G_DBConnection.SaveFileToBD(FilePath, "FilesSansPapier", 1, Succursale.ToString, NoFicheClient.ToString, 0,
                             New mDeltek.g_FunctionStocker(AddressOf StatusUpload), Extension.ToString().Replace(".", ""), 1, -1,
                              g_UploadChunk, g_UploadTick, "0", Date.MinValue)

            If LastID = -2 Then 'Document vide
                MsgBox("Document vide.")
            Else
                ' Example: "FKPolice = 5,Assigned = 'FKPolice'" becomes "FKPolice = 5,Assigned =
                ' 'FKPolice', FileName = 'Facture.pdf', Uploader=42 " for user 42.
                If ExtraData.IsNullOrEmpty Then
                    ExtraData = "FileName = '" & FileName.ToString.MySQLEscape & "'"
                Else
                    ExtraData = ExtraData & ", FileName = '" & FileName.ToString.MySQLEscape & "'"
                End If

                If Not ExtraData.Contains("Uploader=") Then
                    ExtraData = ExtraData & ", Uploader=" & m_user.ID & " "
                End If


                G_DBConnection.ExecuteNonQueryDistant("UPDATE FilesSansPapier SET FilesDate = NOW() WHERE PKFile = " & LastID)
                G_DBConnection.ExecuteNonQueryDistant("UPDATE FilesSansPapier SET " & ExtraData & " WHERE PKFile = " & LastID)
            End If
            Return LastID
        Else
            Return -3
        End If
    End Function

    ''' <summary>
    ''' The upload and download calls pass an Integer array of done and total. The count is raised
    ''' in that same array, which the caller also holds, before the bar is updated. Example: {3,10}
    ''' becomes {4,10} and the bar shows 4 of 10. Counts past the total are not shown, and any error
    ''' is ignored.
    ''' </summary>
    Private Sub StatusUpload(ByVal Args As Object)
        Try
            Dim RealArgs() As Integer = CType(Args, Integer())
            RealArgs(0) += 1
            If RealArgs(0) <= RealArgs(1) Then
                pgbTransfers.Maximum = RealArgs(1)
                pgbTransfers.Value = RealArgs(0)
            End If
        Catch ex As Exception
            ' Rien a faire pour le moment
        End Try
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub btGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btGo.Click
        ' The button stays disabled until the end, so a second click cannot start a second upload
        ' of the same rows.
        btGo.Enabled = False
        'Enlever le backslash pour evite une erreur sur pour les équivalents lecteur réseaux
        If Not cbSousDossier.Text.IsNullOrEmpty AndAlso cbSousDossier.Text.StartsWith("\\") Then
            cbSousDossier.Text = cbSousDossier.Text.TrimStart("\"c)
        End If

        ''Detection si fichier est ouvert
        Dim ficheClientID As Integer = -1
        If IsNumeric(cbFiche.Text) Then
            ficheClientID = CInt(cbFiche.Text)
        ElseIf IsNumeric(cbFiche.Text.Substring(0, InStr(cbFiche.Text, " ")).Trim) Then
            ficheClientID = cbFiche.Text.Substring(0, InStr(cbFiche.Text, " ")).Trim
        ElseIf cbFiche.SelectedIndex <> -1 Then
            ficheClientID = CInt(cbFiche.SelectedValue)
        Else
            ficheClientID = -1
        End If

        'One last check if Fiche client
        If ficheClientID > 0 Then
            ' The client must pass both the user's module filter and branch filter, not only
            ' exist.
            Dim AutoFilter As String = "(" & m_user.UserAvailableModule("FKModule") & ") AND (" & m_user.UserAvailableSuccursales("FKSucc") & ") "
            Dim TestTable As cEvrorenDataTable = G_DBConnection.GetDataTable("Select * FROM FicheClient WHERE PKFicheClient = " & ficheClientID & " AND " & AutoFilter, False)
            If Not TestTable Is Nothing Then
                If TestTable.Rows.Count <= 0 Then
                    MsgBox("Veuilliez choisir une fiche de client existant")
                    btGo.Enabled = True
                    TestTable.Clear()
                    TestTable.Dispose()
                    TestTable = Nothing
                    Return
                Else
                    TestTable.Clear()
                    TestTable.Dispose()
                    TestTable = Nothing
                End If
            End If
        Else
            MsgBox("Veuilliez choisir une fiche de client existant")
            btGo.Enabled = True
            Return
        End If

        If ficheClientID > 0 Then
            Me.Cursor = Cursors.WaitCursor

            ' With this setting on, a SELECT NOW() probes the connection. A MySqlException makes
            ' the handler throw, so nothing is uploaded.
            If Boolean.Parse(g_Settings("NormalVelvovoIsLocal")) Then
                Dim FinalResult As Boolean
                'Ici on est sur le server en muti, L'upload ce fait en 
                Try
                    G_DBConnection.GetDataScalar("SELECT NOW()")
                    FinalResult = True
                Catch ex As MySqlException
                    FinalResult = False
                End Try
                If FinalResult = False Then
                    'Ici vous n'avez pas réussi a acceder au data site externe , ce qui signifie que vous uploader un dossier sur une succursale distante
                    Throw New NotImplementedException("Local to hosted not supported")
                End If
            End If

            ' UploadFiles must run before Finished, because Finished moves the originals listed in
            ' PathTable and then empties it. The rows UploadFiles could not file are taken out
            ' before and put back after, so they stay listed and unmoved for another try; when
            ' nothing was filed, no transfer is said completed.
            Dim ListOfAllFileID As List(Of Integer) = UploadFiles(ficheClientID)
            ' GetErrors returns the rows that UploadFiles marked with a RowError. Their values are
            ' copied before the rows are removed, so they can be added back after Finished empties
            ' the table.
            Dim FailedRows As Object()() = PathTable.GetErrors().Select(Function(row) row.ItemArray).ToArray()
            Array.ForEach(PathTable.GetErrors(), Sub(row) PathTable.Rows.Remove(row))

            If ListOfAllFileID.Count > 0 OrElse FailedRows.Length = 0 Then Finished(ficheClientID.ToString)
            Array.ForEach(FailedRows, Sub(Values) PathTable.Rows.Add(Values))
            ' The client number is recorded in the form's log data, both in PoliceIDs and as
            ' FicheClientID.
            LogInformation.PoliceIDs.Add(Integer.Parse(ficheClientID.ToString))
            LogInformation.FicheClientID = Integer.Parse(ficheClientID)

            ' With a task sub-type chosen, one task is created per checked policy, or a single one
            ' with policy "0" when none is checked. Each task is linked to every file ID uploaded
            ' in this batch.
            With CType(cmbTaches.SelectedItem, DataRowView)
                If .Item("PkSousType") > 0 Then
                    Dim lstPolices As List(Of String) = bclbPolice.getLstChecked("PoliceNum")
                    If lstPolices.Count = 0 Then
                        lstPolices.Add("0") ''pas de police
                    End If
                    For Each nPK_Police As String In lstPolices
                        Call G_DBConnection.AjoutTache(m_user, New List(Of String) From {m_user.ID}, "", ficheClientID, nPK_Police, ListOfAllFileID, Nothing, Now, m_user.CodeLangueCourrante, True, "", "", 0, "Nouveau document sanspapier", "SansPapier", .Item("Completer"), .Item("PkSousType"))
                    Next
                End If
            End With
            Me.Cursor = Cursors.Default
        Else
            MsgBox("Veuilliez choisir une fiche de client existant")
        End If
        btGo.Enabled = True
        ' Reloads the stored-document and claim lists so the new uploads appear.
        ReloadPoliceValues(Nothing, Nothing)

        ''ici Personne a cin(SINISTRE ETC)
        ' A message that could not be filed stays listed, and the form open, for another try.
        If m_UnEmail.emailA <> String.Empty AndAlso PathTable.Rows.Count = 0 Then
            LoadedFileName.Clear()
            btClose_Click(Nothing, Nothing)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' In the two search-on-Enter modes, the policy list reloads only when Enter is pressed in the
    ''' client combo.
    ''' </summary>
    Private Sub cbFiche_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbFiche.KeyDown
        If e.KeyCode = Keys.Enter AndAlso (m_user.getRechercheSansPapierAPI = SansPapierApiSearch.Refresh_Button_On_search Or m_user.getRechercheSansPapierAPI = SansPapierApiSearch.Refresh_Button_On_search_and_Focus_Lost) Then
            refreshListPolice()
        End If
    End Sub

    Private Sub cbFiche_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFiche.LostFocus

    End Sub

    ''' <summary>
    ''' Typing reloads the policy list only in the Normal search mode, and not while m_LoadingState
    ''' is set.
    ''' </summary>
    Private Sub cbFiche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFiche.TextChanged
        If m_LoadingState = False AndAlso m_user.getRechercheSansPapierAPI = SansPapierApiSearch.Normal Then
            refreshListPolice()
        End If
    End Sub

    Private Sub ReloadPoliceValues(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadPoliceValues()

    End Sub

    ''' <summary>
    ''' Resolves the client like btGo_Click and checks access with CanOpenFC. It then loads the
    ''' sub-folders and the union of regular and life policies. m_LoadingState stays True while the
    ''' list is rebound so LoadPoliceValues skips; documents and claims are then reloaded once at
    ''' the end.
    ''' </summary>
    Private Sub refreshListPolice()
        Dim ficheClientID As Integer = -1
        If IsNumeric(cbFiche.Text.Trim) Then
            ficheClientID = CInt(cbFiche.Text)
        ElseIf IsNumeric(cbFiche.Text.Substring(0, InStr(cbFiche.Text, " ")).Trim) Then
            ficheClientID = cbFiche.Text.Substring(0, InStr(cbFiche.Text, " ")).Trim
        ElseIf cbFiche.SelectedIndex <> -1 Then
            ficheClientID = CInt(cbFiche.SelectedValue)
        Else
            ficheClientID = -1
        End If
        Dim WhereIsCanceled As String = String.Empty
        ' Cancelled policies (FKStatusPolice 2) are left out unless chkPoliceAnnul is checked. The
        ' fragment ends in AND because the module filter follows it in the WHERE.
        If chkPoliceAnnul.Checked = False Then
            WhereIsCanceled = " FKStatusPolice <> 2 AND "
        End If

        If ficheClientID > 0 Then
            If CanOpenFC(ficheClientID) Then 'Check Si la personne a acces au fichier
                LoadSousDossier(ficheClientID)
                m_LoadingState = True

                'Policy name load
                Dim AutoFilter As String = m_user.UserAvailableModule("FKModule")

                ' Statut picks the icon: X for cancelled, V for life, otherwise the class code.
                ' Example: cancelled life policy 7 gets PKPolice "V7" and Statut X.
                Dim SQLstr As String =
                    "SELECT DISTINCT CONVERT(PoliceNum USING UTF8) AS PKPolice," & vbCrLf &
                    "CONCAT(PoliceNum,' - ', Classe, ' - ', NoPolice) AS NoPolice," & vbCrLf &
                    "IF(FKStatusPolice = 2, 1, 0) AS IsAnulle," & vbCrLf &
                    "IF(FKStatusPolice = 2, 'X', Classe) AS Statut," & vbCrLf &
                    "PoliceNum" & vbCrLf &
                    "FROM Polices AS P" & vbCrLf &
                    "LEFT JOIN Classes" & vbCrLf &
                    "  ON PKClasse = FKClasse" & vbCrLf &
                    "WHERE P.FKFicheCLient =  {0}" & vbCrLf &
                    " AND {1}" & vbCrLf &
                    "UNION ALL" & vbCrLf &
                    "SELECT CONVERT(CONCAT('V',`PoliceNum`) USING UTF8)," & vbCrLf &
                    "CONCAT(PoliceNum,' - V - ', NoPolice) AS NoPolice," & vbCrLf &
                    "IF(FKStatusPolice = 2, 1, 0) AS IsAnulle," & vbCrLf &
                    "IF(FKStatusPolice = 2, 'X', 'V') AS Statut," & vbCrLf &
                    "PoliceNum" & vbCrLf &
                    "FROM `PoliceVie`" & vbCrLf &
                    "WHERE  FKFicheClient =  {0}" & vbCrLf &
                    " AND {1}" & vbCrLf &
                    "ORDER BY IsAnulle,PoliceNum,NoPolice"


                Dim FinalQuery As String = String.Format(SQLstr, ficheClientID, WhereIsCanceled & AutoFilter)
                m_Police = G_DBConnection.GetDataTable(FinalQuery, False)

                bclbPolice.DataSource = m_Police
                bclbPolice.DisplayMember = "NoPolice"
                bclbPolice.ValueMember = "PKPolice"
                bclbPolice.UncheckAll()
                bclbPolice.DeActivateImage()

                Dim maliste As New ImageList
                maliste.Images.Add("X", My.Resources.PoliceAnnul)
                maliste.Images.Add("V", My.Resources.tick)
                maliste.Images.Add("A", My.Resources.LigneAuto)
                maliste.Images.Add("C", My.Resources.LigneComm)
                maliste.Images.Add("P", My.Resources.LigneHabi)

                bclbPolice.ActivateImage(maliste, "Statut")

                ''ajout des image dans les element coche
            Else ''l'utilisateur n'auras pas acces au fichier
                ' Without access, or with no client number, the old policy table is emptied but
                ' stays bound, so the list shows nothing.
                If m_Police IsNot Nothing Then
                    m_Police.Clear()
                End If
            End If
        Else
            If m_Police IsNot Nothing Then
                m_Police.Clear()
            End If
        End If
        m_LoadingState = False
        ReloadPoliceValues(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Runs only after UploadFiles, and only when something was filed or nothing failed. It empties
    ''' PathTable after the optional move.
    ''' </summary>
    Private Sub Finished(ByVal NoFiche As String)
        'Retirer les documents deposé car pas bougé
        DocumentNonBouge.Clear()

        'Deplacer les docs vers le nouvel endroit
        If m_user.GetPreferenceInteger("SuppressionImportationAutomatiqueScan") <> 0 Then
            MoveFiles()
        End If

        'Clear table
        PathTable.Clear()

        'Hack skip binding avec la table ///Bug report de comportement non-souhaite
        lstFile.DataSource = PathTable

        ' In single-message mode the completion message adds a reference line. Example: client
        ' 1234 with policies 5 and 9 checked gives "C1234P5,9".
        Dim SupplInfo As String = ""
        If m_UnEmail.emailA <> String.Empty Then
            Dim NoPolice As String = String.Empty
            Dim LstPolice As List(Of String) = bclbPolice.getLstChecked("PoliceNum")

            If LstPolice.Count > 0 Then
                NoPolice = "P" & Join(LstPolice.ToArray(), ",")
            End If
            LstPolice = Nothing

            SupplInfo = vbCrLf & "C" & NoFiche & NoPolice

        End If

        MsgBox(mDeltek.GetTraduction("CustomStringFileTransferCompleted", Me.Name, m_user.GetLangueCode) & SupplInfo)

    End Sub

    ''' <summary>
    ''' Rebuilds each original's name from the display name plus extension, so a renamed row is
    ''' moved under its new name. .wav rows are not moved.
    ''' </summary>
    Private Sub MoveFiles()
        If Not Directory.Exists(TransferedPath) Then 'Creation du dossier si ce dossier n'existe pas
            Directory.CreateDirectory(TransferedPath)
        End If

        Dim ContientLEmailWavConnu As Boolean = False

        For Each row As DataRow In PathTable.Rows
            If "wav".Equals(row("Extention").ToString.Replace(".", "").ToLower) = False Then 'Dans OC on supprime le wav
                MovingFile(row("FileName") & row("Extention"), row("PathToTransfer"), row("Extention"))
            Else
                ContientLEmailWavConnu = True
            End If
        Next

        'Deplacement non possible
        If DocumentNonBouge.Count > 0 Then

            Dim SupplText As String = mDeltek.GetTraduction("CustomStringDocumentPasBougable", Me.Name, m_user.GetLangueCode) ' "Les documents suivants ne peuvent pas etre deplacer:"
            For Each DocStrac As String In DocumentNonBouge
                SupplText &= vbCrLf & DocStrac
            Next
            MsgBox(SupplText)
        End If

    End Sub

    ''' <summary>
    ''' An existing target name is replaced by the next free one from GetNextFileName. Example:
    ''' "Facture.pdf" with extension ".pdf" is passed as "Facture" plus ".pdf". A failed move is
    ''' added to DocumentNonBouge and logged with a marker line instead of "Fichier Transfere".
    ''' </summary>
    Private Sub MovingFile(ByRef FileName As String, ByRef PathOri As String, ByRef Extension As String)
        'Create le folder au cas ou qu'il a étéeffacee durant la creation...
        If Not Directory.Exists(TransferedPath) Then 'Creation du dossier si ce dossier n'existe pas
            Directory.CreateDirectory(TransferedPath)
        End If

        Dim Path As String = TransferedPath & FileName

        Dim LogFile As String
        Dim TraficType As String = "Fichier Transfere: "
        If File.Exists(Path) Then
            Path = ModuleGeneral.GetNextFileName(TransferedPath, FileName.Replace(Extension, ""), Extension, True, False)
        End If
        Try
            'Moving the file
            File.Move(PathOri, Path)
        Catch
            DocumentNonBouge.Add(PathOri)
            TraficType = "/xxxxxxxxxxxxxxxxxxxxx" & vbCrLf & "Impossible de transferer: "

        End Try

        'More tracking for development
        LogFile = mDeltek.g_FolderIntermediaireLocalApp & "TransferFileLog.txt"

        ' Opened in append mode; every move attempt, successful or not, adds one entry with the
        ' database server's current time.
        Using sw As New StreamWriter(LogFile, True)
            'Add text to the current file.
            sw.WriteLine(TraficType & FileName & String.Format(" {0}", G_DBConnection.GetCurrentDateTime().ToMysqlDateTimeString) & vbCrLf &
                    "Path: " & PathOri & vbCrLf)
        End Using
    End Sub

    Private Sub EnleverToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles EnleverToolStripMenuItem.Click
        PathTable.Rows.RemoveAt(lstFile.SelectedIndex)
    End Sub

    Private Sub lstFile_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
        lstFile.MouseDown
        ' A right click selects the item under the pointer. Off any item, IndexFromPoint gives -1,
        ' which clears the selection and shows no menu.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim index As Integer = lstFile.IndexFromPoint(e.Location)

            lstFile.SelectedIndex = index
            If index >= 0 Then
                ctmMenuList.Show(Windows.Forms.Cursor.Position)
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Resets the form's log data and stores the user's ID in its ClientID field.
    ''' </summary>
    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()

        LogInformation.ClientID = m_user.ID
    End Sub

    ''' <summary>
    ''' Skipped while refreshListPolice is rebinding the policy list, so documents and claims load
    ''' once, at the end.
    ''' </summary>
    Private Sub LoadPoliceValues()
        If m_LoadingState = False Then
            LoadDocuments()
            LoadSinistres()
        End If
    End Sub

    ''' <summary>
    ''' The client number stays 0 when nothing resolves, so the query then matches client 0. The
    ''' result is bound through its DefaultView so rbAlpha_CheckedChanged can re-sort it.
    ''' </summary>
    Private Sub LoadDocuments()
        Dim Ficheclient As Integer
        If IsNumeric(cbFiche.Text) Then
            Ficheclient = CInt(cbFiche.Text)
        ElseIf IsNumeric(cbFiche.Text.Substring(0, InStr(cbFiche.Text, " ")).Trim) Then
            Ficheclient = cbFiche.Text.Substring(0, InStr(cbFiche.Text, " ")).Trim
        ElseIf cbFiche.SelectedIndex <> -1 Then
            Ficheclient = CInt(cbFiche.SelectedValue)
        End If

        If bclbPolice IsNot Nothing AndAlso bclbPolice.getLstChecked("PoliceNum") IsNot Nothing Then
            Dim sqlStr As String = "SELECT FileID," & vbCrLf &
                   "FileName," & vbCrLf &
                   "FileType," & vbCrLf &
                   "FilesDate," & vbCrLf &
                   "IFNULL(Ordre,Created) AS OrdreListe," & vbCrLf &
                   "IFNULL(`Desc`,'') AS DescInfo" & vbCrLf &
                   "FROM `FilesSansPapier`" & vbCrLf &
                   "WHERE NOT Deleted " & vbCrLf &
                   "  AND FKFicheClient = {0} " & vbCrLf &
                   "  {1} " & vbCrLf &
                   "ORDER BY Created;"

            lstDoc.DataSource = G_DBConnection.GetDataTable(String.Format(sqlStr, Ficheclient, LoadWhereSansPapier()), False).DefaultView ''l'ajout de ou il est force les ascenceur a apparaitre
            lstDoc.DisplayMember = "FileName"
        End If

        lstDoc.ActivateIconList = "FileType" 'ListBoxWithAutomaticIcon

        rbAlpha_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Example: "5" and "V7" checked give "AND (FKPolice IN (5) OR FKVie IN (7))". With nothing
    ''' checked only client-level documents (FKPolice = 0) are listed.
    ''' </summary>
    Private Function LoadWhereSansPapier() As String
        Dim Where As String = String.Empty
        Dim LstPolice As New List(Of String)
        Dim LstVie As New List(Of String)
        FeedListVie_Police(LstPolice, LstVie)

        If LstPolice.Count > 0 AndAlso LstVie.Count > 0 Then
            Dim StrWhere As String = "AND (FKPolice IN ({0})" & vbCrLf &
                "      OR FKVie IN ({1}))"
            Where = String.Format(StrWhere, Join(LstPolice.ToArray, ","), Join(LstVie.ToArray, ","))
        ElseIf LstPolice.Count > 0 Then
            Dim StrWhere As String = "AND FKPolice IN ({0})"
            Where = String.Format(StrWhere, Join(LstPolice.ToArray, ","))
        ElseIf LstVie.Count > 0 Then
            Dim StrWhere As String = "AND FKVie IN ({0})"
            Where = String.Format(StrWhere, Join(LstVie.ToArray, ","))
        Else
            Where = " AND FKPolice = 0 "
        End If
        Return Where
    End Function

    ''' <summary>
    ''' Claims are matched on NoPolice; a life policy's number also needs APCV = 'V'. With nothing
    ''' checked the fragment is empty, so every claim of the client is listed, unlike
    ''' LoadWhereSansPapier.
    ''' </summary>
    Private Function LoadWhereSinistre() As String
        Dim Where As String = String.Empty
        Dim LstPolice As New List(Of String)
        Dim LstVie As New List(Of String)
        FeedListVie_Police(LstPolice, LstVie)

        If LstPolice.Count > 0 AndAlso LstVie.Count > 0 Then
            Dim StrWhere As String = "AND (NoPolice IN ({0})" & vbCrLf &
                "      OR (NoPolice IN ({1}) AND APCV = 'V'))"
            Where = String.Format(StrWhere, Join(LstPolice.ToArray, ","), Join(LstVie.ToArray, ","))
        ElseIf LstPolice.Count > 0 Then
            Dim StrWhere As String = "AND NoPolice IN ({0})"
            Where = String.Format(StrWhere, Join(LstPolice.ToArray, ","))
        ElseIf LstVie.Count > 0 Then
            Dim StrWhere As String = "AND NoPolice IN ({0}) AND APCV = 'V'"
            Where = String.Format(StrWhere, Join(LstVie.ToArray, ","))
        End If
        Return Where
    End Function

    ''' <summary>
    ''' Appends to the lists the caller passes in. A key starting with "V" goes to the life list
    ''' without its "V"; any other key goes to the policy list.
    ''' </summary>
    Private Sub FeedListVie_Police(ByRef lstPolice As List(Of String), ByRef lstVie As List(Of String))
        Dim lstPK As List(Of String) = bclbPolice.getLstChecked("PKPolice")
        If lstPK.Count > 0 Then
            For i As Integer = 0 To lstPK.Count - 1
                Dim LaPK As String = lstPK(i)
                If LaPK.StartsWith("V") Then
                    lstVie.Add(lstPK(i).Substring(1))
                Else
                    lstPolice.Add(lstPK(i))
                End If
            Next
        End If
        lstPK = Nothing
    End Sub

    ''' <summary>
    ''' Resolves the client only from numeric text or the selected value. Row 0 "Aucun"/"None", with
    ''' PKSinistre and NoPolice 0, is always first. Only claims with DLSequence = -1 are listed.
    ''' </summary>
    Private Sub LoadSinistres()
        Dim Ficheclient As Integer
        If IsNumeric(cbFiche.Text) Then
            Ficheclient = CInt(cbFiche.Text)
        ElseIf cbFiche.SelectedIndex <> -1 Then
            Ficheclient = CInt(cbFiche.SelectedValue)
        End If

        If bclbPolice IsNot Nothing AndAlso bclbPolice.getLstChecked("PoliceNum") IsNot Nothing Then
            Dim sqlStr As String = "SELECT 0 AS PKSinistre," & vbCrLf &
                                    "'Aucun' AS DescFR," & vbCrLf &
                                    "'None' AS DescEN," & vbCrLf &
                                    "0 AS NoPolice" & vbCrLf &
                                    "UNION" & vbCrLf &
                                    "SELECT PKSinistre," & vbCrLf &
                                    "CONCAT(NoPolice,'-',DATE_FORMAT(SDateEff,'%Y/%m/%d'),' ',Circonstances) AS DescFR," & vbCrLf &
                                    "CONCAT(NoPolice,'-',DATE_FORMAT(SDateEff,'%Y/%m/%d'),' ',Circonstances) AS DescEN," & vbCrLf &
                                    "NoPolice" & vbCrLf &
                                    "FROM Sinistres " & vbCrLf &
                                    "WHERE DLSequence = -1 " & vbCrLf &
                                    "  AND FKFicheClient = {0} " & vbCrLf &
                                    "  {1};"

            Dim SinTable As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sqlStr, Ficheclient, LoadWhereSinistre()), False)

            cbSin.DataSource = SinTable
            cbSin.DisplayMember = "Desc" & m_user.CodeLangueCourrante
            cbSin.ValueMember = "PKSinistre"
        End If
    End Sub

    ''' <summary>
    ''' GetFileBD gives an empty path when there is no selection or the name is unusable.
    ''' Process.Start then fails, and the error message shows instead.
    ''' </summary>
    Private Sub btOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOpen.Click
        Dim path As String = GetFileBD()

        Try
            Process.Start(path)
        Catch ex As Exception
            cMessageBox.Show(mDeltek.GetTraduction("CustomStringWindowsNeSaisPasCommentOuvirCeFicher", Me.Name, m_user.GetLangueCode) & Environment.NewLine & path,
                             mDeltek.GetTraduction("CustomStringImpossibleDOuvrirLeFicher", Me.Name, m_user.GetLangueCode),
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Error,
                             e_Langue.Français)
        End Try
    End Sub

    Private Sub lblDrag_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
        lblDrag.MouseDown

        ' Only documents with a valid FilesDate are fetched, since the chunk table name is built
        ' from that date. The label turns red during the download and green once the drag can
        ' start.
        If CType(lstDoc.DataSource, DataView).Count > 0 AndAlso lstDoc.SelectedIndex > -1 Then
            If IsDate(CType(lstDoc.SelectedItem, DataRowView)("FilesDate")) = True Then

                lblDrag.BackColor = Color.Red
                lblDrag.Refresh()

                Dim path As String = GetFileBD()

                Me.Text = path
                FileInUse(path)
                'Can start drag of files

                lblDrag.BackColor = Color.Green
                lblDrag.Refresh()

                Dim FileList As New List(Of String)
                FileList.Add(path)

                lstDoc.DoDragDrop(New DataObject(DataFormats.FileDrop, FileList.ToArray), _
                  DragDropEffects.Copy Or DragDropEffects.Move)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Example: stored name "Facture.pdf" with FileType "pdf" gives "Facture" plus ".pdf", placed
    ''' at the next free name in the temporary folder. The bytes come from the chunk table named
    ''' with FilesDate as yyyy_MM, through a new connection on port 3308. The copy is recorded for
    ''' deletion on close.
    ''' </summary>
    Private Function GetFileBD() As String
        If CType(lstDoc.DataSource, DataView).Count > 0 AndAlso lstDoc.SelectedIndex > -1 Then
            Dim FilePath As String
            Dim filename As String = CType(lstDoc.SelectedItem, DataRowView)("FileName").ToString
            Dim myextension As String = "." & CType(lstDoc.SelectedItem, DataRowView)("FileType").ToString

            Dim namefile As String
            If InStr(filename, myextension) > 0 Then
                namefile = filename.Substring(0, filename.Length - myextension.Length)
            Else
                namefile = filename
            End If

            ' A stored name made only of its extension, or a blank type, cannot give a file name,
            ' so the user is asked to rename the document.
            If myextension.Trim <> "" And namefile.Trim <> "" Then
                FilePath = GetNextFileName(g_FolderIntermediaireTemp, namefile, myextension, True, False)
            Else
                MsgBox(mDeltek.GetTraduction("CustomStringRenommerLeFicherPourLOuvrir", Me.Name, m_user.GetLangueCode))
                Return String.Empty
            End If

            If File.Exists(FilePath) Then
                File.Delete(FilePath)
            End If

            'get file byte array from db with file id
            Dim myFile As New FileStream(FilePath, FileMode.CreateNew)

            Dim fileData As MemoryStream
            fileData = New cConnectDatabase(g_Settings("CurrentIP"), g_Settings("CurrentDBUserName"), g_Settings("CurrentDBUserPass"),
                                                      g_Settings("CurrentDBName"), False, 3308).GetFileFromBD(CType(lstDoc.SelectedItem, DataRowView)("FileID"), "FilesSansPapierChunk" & CDate(CType(lstDoc.SelectedItem, DataRowView)("FilesDate")).ToString("yyyy_MM"), New mDeltek.g_FunctionStocker(AddressOf StatusUpload), "")

            ''Le fichier vas etre invalide il va donc falloir l'écraser?
            fileData.Seek(0, SeekOrigin.Begin)
            fileData.WriteTo(myFile)    'writeStream contains complete file

            fileData.Close()
            myFile.Close()
            LoadedFileName.Add(FilePath)
            Pause.Wait(1)
            Return FilePath

        End If
    End Function

    ''' <summary>
    ''' The search form reports the chosen client through its ReturnPKFicheClient event.
    ''' </summary>
    Private Sub btSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSearch.Click
        Dim frmRech As New frmRecherche(m_user, True, Nothing)
        AddHandler frmRech.ReturnPKFicheClient, AddressOf ReturnPKFicheClient
        GS_OpenForm(frmRech, "Search", True)
    End Sub

    ''' <summary>
    ''' Setting the text fires cbFiche_TextChanged, which reloads the policies in Normal search
    ''' mode.
    ''' </summary>
    Private Sub ReturnPKFicheClient(ByVal PKFicheClient As Integer)
        cbFiche.Text = PKFicheClient
        cbFiche_LostFocus(Nothing, Nothing)
    End Sub

    Private Sub RenomerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RenomerToolStripMenuItem.Click
        Dim result As String = InputBox(mDeltek.GetTraduction("CustomStringChoisirNouveauNom", Me.Name, m_user.GetLangueCode), "")
        ' InputBox returns an empty string on Cancel, and VB treats that as equal to Nothing, so
        ' Cancel or a blank answer leaves the name unchanged.
        If Not result = Nothing Then
            PathTable.Rows(lstFile.SelectedIndex)("FileName") = result
        End If
    End Sub

    ''' <summary>
    ''' Asks for the export type, then the target folder. The whole export then runs on the UI
    ''' thread.
    ''' </summary>
    Private Sub TrfInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTrfInv.Click
        btTrfInv.Enabled = False
        Dim typeChooser As New frmPopupDropDown(m_user, "Quelle Type de Doccument?", getFileType(), "Display", "PKType", "")

        If typeChooser.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim path As String
            fdbBrowser.ShowDialog()
            path = fdbBrowser.SelectedPath
            If path.Trim <> "" Then
                PutAllSansPapierInAFolder(path, typeChooser.cboList.SelectedValue)
            End If


        End If
        btTrfInv.Enabled = True
    End Sub

    ''' <summary>
    ''' Type ids come from getFileType: 0 and 3 are paperless files, 1 and 2 are French and English
    ''' communication templates, 4 is notes and 5 is tasks. For types 0 and 3 the query replaces
    ''' characters not allowed in Windows file names with "_" and drops the ".type" suffix from the
    ''' name.
    ''' </summary>
    Private Sub PutAllSansPapierInAFolder(ByVal Path As String, ByVal TypeTransfert As Int16)
        Dim SQLString As String
        Dim Extractype As String
        Select Case TypeTransfert
            Case 0, 3
                SQLString = "SELECT FileID,Assigned,TRIM(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FileName,'" & Chr(31) & "','_'),'""','_'),'|','_'),'*','_'),':','_'),'\\','_'),'>','_'),'<','_'),'?','_'),'/','_'),'..','.'),CONCAT('.',REPLACE(FileType,'.','')),'')) AS FileName, REPLACE(FileType,'.','') AS FileType, FilesDate, FKFicheClient, FKPolice, FKSin FROM FilesSansPapier WHERE NOT Deleted and FKFicheClient>0 order by FKFicheClient ;"
                Extractype = "FilesSansPapierChunk"
            Case 1 'MA MAC FR
                SQLString = "SELECT REPLACE(REPLACE(CONCAT(LOWER(SUBSTRING(FusionType,1,1)),'_',LOWER(SUBSTRING(FusionType,2,1)),DescFR),'$','_'),'.','') AS FileName, FileExtFR AS FileType, FkFileFR AS FileID, UpdateDate AS FilesDate FROM `FileFusionList` WHERE FkFileFR <> 0 AND Active AND FusionType IN ('MA','MC');"
                Extractype = "FilesChunk"
            Case 2 'MA MAC EN
                SQLString = "SELECT REPLACE(REPLACE(CONCAT(LOWER(SUBSTRING(FusionType,1,1)),'_',LOWER(SUBSTRING(FusionType,2,1)),DescEN),'$','_'),'.','') AS FileName, FileExtEN AS FileType, FkFileEN AS FileID, UpdateDate AS FilesDate FROM `FileFusionList` WHERE FkFileEN <> 0 AND Active AND FusionType IN ('MA','MC');"
                Extractype = "FilesChunk"
            Case 4 'Note_Attention 
                SQLString = "SELECT  " & vbCrLf &
                    vbTab & "N.`FKFicheClient`, " & vbCrLf &
                    vbTab & "IFNULL(N.`FKPolice`,'') AS FKPolice,  " & vbCrLf &
                    vbTab & "CONCAT(E.`Prenom`,' ', E.`Nom`,', (', N.`DateCreation` ,')') AS Sujet, " & vbCrLf &
                    vbTab & "Texte,  " & vbCrLf &
                    vbTab & "CONCAT(IF(N.`FKTypeNoteAttention`=0,'Notes-','Attention-'),IF(N.`Actif`,'Active-','InActive-'),DATE_FORMAT(N.DateCreation,'%Y-%m-%d-%H-%i-%s')) AS FileName, '.txt' as Extention  " & vbCrLf &
                    "FROM `NoteAttentions` AS N " & vbCrLf &
                    vbTab & "LEFT JOIN Employers AS E ON N.`FKEmployer`=E.`PKEmployer`;"
                Extractype = ""

            Case 5 'Tache 
                SQLString = "SELECT  " & vbCrLf &
                    vbTab & "T.`FKFicheClient`, " & vbCrLf &
                    vbTab & "T.`FKPolice`, " & vbCrLf &
                    vbTab & "CONCAT( " & vbCrLf &
                    vbTab & "CONCAT('Type: ' ,IFNULL(TT.`NomTypeFR`,'--'), ' (',IFNULL(TS.`NomSousTypeFR`,'--') ,')'), " & vbCrLf &
                    vbTab & "'\r\n', " & vbCrLf &
                    vbTab & "CONCAT('Créé le: ' ,T.`DateHeureCreation`), " & vbCrLf &
                    vbTab & "'\r\n', " & vbCrLf &
                    vbTab & "CONCAT('Créé par: ' ,EC.`Prenom`, ' ', EC.`Nom`), " & vbCrLf &
                    vbTab & "'\r\n', " & vbCrLf &
                    vbTab & "CONCAT('Pour le: ' ,T.`DatePour`), " & vbCrLf &
                    vbTab & "'\r\n', " & vbCrLf &
                    vbTab & "CONCAT('À qui: ' ,IFNULL(PQ.AQui,'Personne')), " & vbCrLf &
                    vbTab & "'\r\n', " & vbCrLf &
                    vbTab & "CONCAT('Sujet: ', IFNULL(T.`FkConcernat`,'')) " & vbCrLf &
                    vbTab & ") AS Sujet, " & vbCrLf &
                    vbTab & "T.Contenu AS Texte, " & vbCrLf &
                    "CONCAT('Tache','-',IFNULL(TT.`NomTypeFR`,'--'),'-',DATE_FORMAT(T.`DateHeureCreation`,'%Y-%m-%d-%H-%i-%s')) AS FileName, '.txt' as Extention  " & vbCrLf &
                    " " & vbCrLf &
                    "FROM Taches AS T  " & vbCrLf &
                    vbTab & "LEFT JOIN `TachesType` AS TT ON T.`FkType` = TT.`PkType` " & vbCrLf &
                    vbTab & "LEFT JOIN `TachesSousType` AS TS ON T.`FkSousType` = TS.`PkSousType` " & vbCrLf &
                    vbTab & "LEFT JOIN `Employers` AS EC ON T.`FkEmployerDeQui` = EC.`PKEmployer` " & vbCrLf &
                    vbTab & "LEFT JOIN  " & vbCrLf &
                    vbTab & "(SELECT TA.`FkTache`, GROUP_CONCAT(IF(TA.`FkEmployerAQui`=-1,'Tous',IF(TA.`FkEmployerAQui`<-1,'Personne',CONCAT(EA.Prenom,' ',EA.`Nom`)))) AS AQui " & vbCrLf &
                    vbTab & "FROM `TachesAQui` AS TA LEFT JOIN Employers AS EA ON TA.`FkEmployerAQui` = EA.`PKEmployer` GROUP BY TA.`FkTache` " & vbCrLf &
                    vbTab & ") AS PQ ON T.`PkTache`= PQ.FKTache " & vbCrLf &
                    "WHERE T.ArchiveTache<>-1 ORDER BY T.`FKFicheClient`,T.`FKPolice`;"
                Extractype = ""
            Case Else
                SQLString = ""
                Extractype = ""
        End Select
        Dim OtherTable As cEvrorenDataTable = G_DBConnection.GetDataTable(SQLString, False)

        Dim LeFileType As String, UnFilename As String
        Dim LeFileStream As FileStream
        ' Answering No to the count prompt runs End, which ends the whole application rather than
        ' only the export.
        If MsgBox("Nb scan: " & OtherTable.Rows.Count.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            End
        End If
        Me.Cursor = Cursors.WaitCursor

        If (TypeTransfert = 4 Or TypeTransfert = 5) Then
            ExtractNoteAttentionTache(OtherTable, Path & "\")
            Me.Cursor = Cursors.Default
            MsgBox("fin " & Now().ToMysqlDateTimeString)
            Return
        End If

        For Each exportRow As DataRow In OtherTable.Rows

            UnFilename = CStr(exportRow("FileName"))

            LeFileType = "." & exportRow("FileType")

            ' A file type containing ":" cannot be an extension and is exported as ".pdf".
            If LeFileType.Contains(":") = True Then
                LeFileType = ".pdf"
            End If

            'OtherPath is the folder the file original resides in,
            'folder is the physical folder to put the file in (Need to break from OtherPath)
            Dim OtherPath As String = Path & "\"


            ' Example for client 1234, policy 5, name "Facture": type 0 writes
            ' "_1234_5_Facture.pdf" in the root, and type 3 writes "1234\5\Facture.pdf". The
            ' Contains test keeps a name that already carries the prefix from getting it twice.
            If Extractype = "FilesSansPapierChunk" Then
                Dim Assigned As Object = exportRow("Assigned")
                Select Case Assigned 'Applique l'ordre d'assigné 1)Police 2)Client 3)eclair 
                    Case "FKPolice"
                        If TypeTransfert = 3 Then
                            'Only change the path, no renaming
                            OtherPath &= exportRow("FKFicheClient").ToString & "\" & exportRow("FKPolice").ToString
                        Else
                            Dim LeCutText As String = "_" & exportRow("FKFicheClient") & "_" & exportRow("FKPolice") & "_" 'Mot detecte pour eviter le double renommage
                            If Not UnFilename.Contains(LeCutText) Then
                                UnFilename = LeCutText & UnFilename
                            End If
                        End If
                    Case "FKFicheClient", "FicheClient", "0"
                        If TypeTransfert = 3 Then
                            'Only change the path, no renaming
                            OtherPath &= exportRow("FKFicheClient").ToString
                        Else
                            Dim LeCutText As String = "_" & exportRow("FKFicheClient") & "_0_" 'Mot detecte pour eviter le double renommage
                            If Not UnFilename.Contains(LeCutText) Then
                                UnFilename = LeCutText & UnFilename
                            End If
                        End If
                    ' The claim folder uses the company reference when one is set, otherwise the
                    ' claim key. Type 0 uses "client" and "police" prefixes on the folder names;
                    ' type 3 does not.
                    Case "FKSin" 'folder this first this sentence is to prevent doing the query
                        Dim NoSin As String = ""
                        NoSin = G_DBConnection.GetDataScalar("SELECT IF(TRIM(IFNULL(CieRef,'')) = '',PKSinistre,TRIM(CieRef)) FROM Sinistres WHERE PKSinistre = " & exportRow("FKSin").ToString, exportRow("FKSin").ToString()).ToString()

                        If TypeTransfert = 3 Then
                            OtherPath &= exportRow("FKFicheClient") & "\" & exportRow("FKPolice") & "\sinistre\" & NoSin 'Only change the path, no renaming
                        Else
                            If NoSin = "" Then NoSin = exportRow("FKSin").ToString()
                            OtherPath &= "client" & exportRow("FKFicheClient") & "\" & "police" & exportRow("FKPolice") & "\sinistre\" & NoSin
                            UnFilename = UnFilename
                        End If
                    Case Else 'Dans le deux autre cas ou est null ou mal orthographie, on y va parla police ou de lclient ou bien dans un meme sinistre
                        UnFilename = UnFilename
                End Select
            End If

            ' The name is cleaned again and made unique, so an existing export is never
            ' overwritten.
            Dim ThePath As String = ModuleGeneral.GetNextFileName(OtherPath & "\", StringExtension.ValideFileName(UnFilename, False), LeFileType, True, False)

            ' le fichier vas etre invalide il va donc falloir l'écraser
            Try
                ' Failures are appended to LogExtract.txt: "IO" when the file cannot be created,
                ' "NT" when the fetch or write fails. The loop goes on with the next row.
                LeFileStream = New FileStream(ThePath, FileMode.CreateNew)
            Catch ex As Exception
                System.IO.File.AppendAllText(Path & "LogExtract.txt", "IO" & vbTab & ThePath)
            End Try

            Try
                Dim fileData As System.IO.MemoryStream
                fileData = G_DBConnection.GetFileFromBD(exportRow("FileID"),
                                                           Extractype & CDate(exportRow("FilesDate")).ToString("yyyy_MM"),
                                                          New mDeltek.g_FunctionStocker(AddressOf empty),
                                                          "")
                fileData.Seek(0, SeekOrigin.Begin)
                fileData.WriteTo(LeFileStream)    'writeStream contains complete file

                fileData.Close()
                LeFileStream.Close()

            Catch ex As Exception
                System.IO.File.AppendAllText(Path & "LogExtract.txt", "NT" & vbTab & ThePath)
            End Try


        Next

        Me.Cursor = Cursors.Default
        MsgBox("fin " & Now().ToMysqlDateTimeString)
    End Sub


    ''' <summary>
    ''' Writes one text file per note or task: subject, blank line, then text, in a folder per
    ''' client and, when FKPolice is neither empty nor "0", a sub-folder per policy.
    ''' </summary>
    Private Sub ExtractNoteAttentionTache(ByRef dt As DataTable, ByVal fullpath As String)
        Dim UnTextcontenu As String, extention As String, UnFileName As String, FolderPath As String, UnNewPath As String
        For Each exportRow As DataRow In dt.Rows
            extention = exportRow("Extention")
            UnFileName = exportRow("FileName")
            UnTextcontenu = exportRow("Sujet") & vbCrLf & vbCrLf & exportRow("Texte") & vbCrLf & vbCrLf & vbCrLf
            FolderPath = exportRow("FKFicheClient").ToString & "\"
            If Not exportRow("FKPolice").ToString = "" And Not exportRow("FKPolice").ToString = "0" Then
                FolderPath &= exportRow("FKPolice").ToString & "\"
            End If

            UnNewPath = Libs.ModuleGeneral.GetNextFileName(fullpath & FolderPath, StringExtension.ValideFileName(UnFileName, False), extention, True, False)
            System.IO.File.AppendAllText(UnNewPath, UnTextcontenu)
        Next
    End Sub

    ''' <summary>
    ''' The PKType values must match the Select Case in PutAllSansPapierInAFolder.
    ''' </summary>
    Private Function getFileType() As cEvrorenDataTable
        Dim lstType As New cEvrorenDataTable
        lstType.Columns.Add("PKType")
        lstType.Columns.Add("Display")
        Dim row As DataRow
        row = lstType.NewRow
        row("PKType") = 0
        row("Display") = "File Sans Papier"
        lstType.Rows.Add(row)
        row = lstType.NewRow
        row("PKType") = 1
        row("Display") = "Communication(MC/MA) FR"
        lstType.Rows.Add(row)
        row = lstType.NewRow
        row("PKType") = 2
        row("Display") = "Communication(MC/MA) EN"
        lstType.Rows.Add(row)
        row = lstType.NewRow
        row("PKType") = 3
        row("Display") = "File Sans Papier PAR FOLDER"
        lstType.Rows.Add(row)
        row = lstType.NewRow
        row("PKType") = 4
        row("Display") = "Note-Attention PAR FOLDER"
        lstType.Rows.Add(row)
        row = lstType.NewRow
        row("PKType") = 5
        row("Display") = "Tache PAR FOLDER"
        lstType.Rows.Add(row)
        Return lstType

    End Function

    ''' <summary>
    ''' No-op progress callback used by the bulk export.
    ''' </summary>
    Private Sub empty()
    End Sub

    Private Sub chkPoliceAnnul_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPoliceAnnul.CheckedChanged
        If m_user.getRechercheSansPapierAPI = SansPapierApiSearch.Normal Then
            refreshListPolice()
        End If
    End Sub

    ''' <summary>
    ''' True only when exactly one client row passes the module filter. Unlike btGo_Click, the
    ''' branch filter is not applied.
    ''' </summary>
    Private Function CanOpenFC(ByRef NoFicheClient As Integer) As Boolean
        Dim SqlString As String = "SELECT COUNT(*) FROM FicheClient WHERE PKFicheClient = {0} AND {1}"

        Return G_DBConnection.GetDataScalar(String.Format(SqlString, NoFicheClient, m_user.UserAvailableModule("FKModule"))) = 1
    End Function

    Private Sub tmrAutoParseFolder_Tick(sender As System.Object, e As System.EventArgs) Handles tmrAutoParseFolder.Tick
        ' The timer, the countdown and the run-now button are stopped during a scan, so a tick or
        ' a click cannot start a second scan over the same files.
        tmrAutoParseFolder.Enabled = False
        btFaireMaintenant.Enabled = False
        tmrDecompte.Enabled = False
        lblInfoAutoParseFolder.Text = "Mode automatique: " & g_Settings("ScanStoragePath").ToString() & vbCrLf & "Transfers en cours"
        Me.Refresh()
        Dim UnPath As String = g_Settings("ScanStoragePath").ToString()
        If Not UnPath.EndsWith("\") Then
            UnPath &= "\"
        End If
        If Directory.Exists(UnPath) Then
            Dim mySfile As FileInfo
            For Each sFile As String In Directory.GetFiles(UnPath)
                mySfile = New FileInfo(sFile)
                Dim FileParsed As String() = Replace(mySfile.Name, "-", "_").Split("_")
                ' Only names of the client_policy_rest form are picked up. A matching file that
                ' cannot be filed stays in the folder and is tried again at the next scan.
                If FileParsed.Count > 2 AndAlso IsNumeric(FileParsed(0)) AndAlso IsNumeric(FileParsed(1)) Then
                    FilePath.Add(sFile)
                End If
            Next
            If FilePath.Count > 0 Then
                InsertRows(FilePath)
                'Remise a zero de la fileList pour realimente la list par la suite..
                FilePath.Clear()
                ' Rows added for files that could not be auto-filed are dropped, so nothing builds
                ' up in the hidden list between scans.
                PathTable.Rows.Clear()
                'Remise a zero du tableau des fichiers a importer
            End If

        End If
        ' Example: with the 120000 ms interval, the next scan is shown as 120 seconds after this
        ' one ends.
        TempNextAutoParse = Now.AddMilliseconds(tmrAutoParseFolder.Interval)
        tmrAutoParseFolder.Enabled = True
        btFaireMaintenant.Enabled = True
        tmrDecompte.Enabled = True
    End Sub

    Private Sub btFaireMaintenant_Click(sender As System.Object, e As System.EventArgs) Handles btFaireMaintenant.Click
        tmrAutoParseFolder_Tick(Nothing, Nothing)
    End Sub

    Private Sub tmrDecompte_Tick(sender As System.Object, e As System.EventArgs) Handles tmrDecompte.Tick
        ' Shows the whole seconds left until TempNextAutoParse.
        lblInfoAutoParseFolder.Text = "Mode automatique: " & g_Settings("ScanStoragePath").ToString() & vbCrLf & "Temps restant avant la prochaine véfification automatique: " & DateDiff(DateInterval.Second, Now, TempNextAutoParse) & "s"
    End Sub

    ''' <summary>
    ''' Sorts the stored documents by name, or by OrdreListe descending, which is Ordre or else
    ''' Created.
    ''' </summary>
    Private Sub rbAlpha_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAlpha.CheckedChanged
        If lstDoc.DataSource IsNot Nothing Then

            If rbAlpha.Checked = True Then
                CType(lstDoc.DataSource, DataView).Sort = "FileName"
            Else
                CType(lstDoc.DataSource, DataView).Sort = "OrdreListe DESC"

            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the client's distinct stored folders, with a blank first row for "no folder".
    ''' </summary>
    Private Sub LoadSousDossier(ByVal FKFicheClient As Integer)
        Dim sqlStr As String = "SELECT DISTINCT replace(Folders,'#','\\') as FolderName" & vbCrLf &
            "FROM FilesSansPapier" & vbCrLf &
            "WHERE IFNULL(Folders,'') <> ''" & vbCrLf &
            "  AND FKFicheClient = {0};"

        Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sqlStr, FKFicheClient.ToString()), False)
        Dim dr As DataRow = dt.NewRow()
        dr(0) = ""
        dt.Rows.InsertAt(dr, 0)
        cbSousDossier.DisplayMember = "FolderName"
        cbSousDossier.DataSource = dt
    End Sub

    Private Sub lstDoc_MouseLeave(sender As Object, e As EventArgs) Handles lstDoc.MouseLeave, lstFile.MouseLeave
        ToolTip1.Hide(CType(sender, IWin32Window))
    End Sub

    ''' <summary>
    ''' Shows the DescInfo of the item under the cursor and hides the tip elsewhere. Indexes go
    ''' through the DataView, so they follow the current sort.
    ''' </summary>
    Private Sub lstDoc_MouseMove(sender As Object, e As MouseEventArgs) Handles lstDoc.MouseMove
        Dim p As Point = lstDoc.PointToClient(Cursor.Position)
        Dim index As Integer = lstDoc.IndexFromPoint(p)
        If index >= 0 Then
            Dim text As String = CType(lstDoc.DataSource, DataView)(index)("DescInfo").ToString

            If text <> String.Empty Then
                ''Remove a reset for that with the tooltip with the cursor move
                If (ToolTip1.GetToolTip(lstDoc) <> text) Then
                    ToolTip1.ToolTipTitle = "Description"
                    ToolTip1.Show(text, lstDoc, e.X + 10, e.Y)
                End If
            Else
                ToolTip1.Hide(lstDoc)
            End If
        Else
            ToolTip1.Hide(lstDoc)
        End If
    End Sub

    ''' <summary>
    ''' Same as the lstDoc handler, but indexes PathTable rows directly, which match lstFile's
    ''' unsorted order.
    ''' </summary>
    Private Sub lstFile_MouseMove(sender As Object, e As MouseEventArgs) Handles lstFile.MouseMove
        Dim p As Point = lstFile.PointToClient(Cursor.Position)
        Dim index As Integer = lstFile.IndexFromPoint(p)
        If index >= 0 Then
            Dim text As String = CType(lstFile.DataSource, DataTable).Rows(index)("DescInfo").ToString

            If text <> String.Empty Then
                ''Remove a reset for that with the tooltip with the cursor move
                If (ToolTip1.GetToolTip(lstFile) <> text) Then
                    ToolTip1.ToolTipTitle = "Description"
                    ToolTip1.Show(text, lstFile, e.X + 10, e.Y)
                End If
            Else
                ToolTip1.Hide(lstFile)
            End If
        Else
            ToolTip1.Hide(lstFile)
        End If
    End Sub

    ''' <summary>
    ''' Cancel returns an empty string, so it clears the description. UploadFiles saves a non-empty
    ''' description as Desc.
    ''' </summary>
    Private Sub AjouterDescriptionToolStripMenuItem_Click(sender As System.Object, e As EventArgs) Handles AjouterDescriptionToolStripMenuItem.Click
        PathTable.Rows(lstFile.SelectedIndex)("DescInfo") =
            InputBox("Description", "Description", PathTable.Rows(lstFile.SelectedIndex)("DescInfo").ToString).ToString.Trim
    End Sub

    Private Sub btImportExcel_Click(sender As Object, e As EventArgs) Handles btImportExcel.Click
        Dim Frm As New frmImportExcel(m_user)
        Frm.Show()
    End Sub

    ''' <summary>
    ''' Checking or selecting policies reloads the matching documents and claims, unless a rebind is
    ''' under way.
    ''' </summary>
    Private Sub bclbPolice_SelectedIndexChanged(sender As Object, e As EventArgs) Handles bclbPolice.SelectedIndexChanged
        LoadPoliceValues()
    End Sub

    Private Sub btTest_Click(sender As Object, e As EventArgs) Handles btTest.Click
        Dim lstChecked As List(Of String) = bclbPolice.getLstChecked("PoliceNum")
        Dim i As Integer = 1
    End Sub

    Private Sub btnSupport_Click(sender As Object, e As EventArgs) Handles btnSupport.Click
        Dim dt As DataTable = G_DBConnection.GetDataTable("SELECT 'Support Deltek' AS Choix,1 AS codeC " &
                                                          "UNION " &
                                                          "SELECT 'Support Contact' AS Choix,2 AS codeC", False)

        ' Choice 1 runs the support executable from the application folder; choice 2 calls
        ' SupportContact.
        Dim frm As New frmBasicDropDown("Quelle support", dt, "Choix", "CodeC", "Faire un choix")
        frm.ShowDialog()
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            If frm.SelectedValue = 1 Then
                Process.Start(IO.Path.Combine(Application.StartupPath(), "SupportDeltek.exe"))
            Else
                SupportContact(m_user)
            End If
        End If
    End Sub

    Private Sub btRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btRefresh.Click
        refreshListPolice()
    End Sub

    ''' <summary>
    ''' TabOnEnter is turned off in the Enter-search modes so Enter reaches cbFiche_KeyDown.
    ''' Clearing m_LoadingState here lets typing in the client box refresh from now on.
    ''' </summary>
    Private Sub frmTransfertSansPapier_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'Tab On Enter must be turned off otherwise search mode won't work on enter
        If m_user.getRechercheSansPapierAPI = SansPapierApiSearch.Refresh_Button_On_search Or m_user.getRechercheSansPapierAPI = SansPapierApiSearch.Refresh_Button_On_search_and_Focus_Lost Then
            cbFiche.TabOnEnter = False
        End If
        m_LoadingState = False
    End Sub

    ''' <summary>
    ''' Lists the client files the user's modules allow, shown as "number - first last". TextChanged
    ''' is detached while the data source is set, so binding does not reload policies. SelectedIndex
    ''' -1 leaves the box empty.
    ''' </summary>
    Private Sub RefreshListClient()
        Dim Filter As String = "(" & m_user.UserAvailableModule("FKModule") & ") "
        m_FicheClient = G_DBConnection.GetDataTable("SELECT PKFicheClient, CONCAT(CAST(FicheClient.PKFicheClient AS CHAR), ' - ', TRIM(CONCAT(IFNULL(Clients.Prenom, ''), ' ', IFNULL(Clients.Nom, '')))) AS ClientFullName" & vbCrLf &
                                                    "FROM FicheClient" & vbCrLf &
                                                    "JOIN Clients" & vbCrLf &
                                                    "  ON Clients.PKClient = FicheClient.FKClient" & vbCrLf &
                                                    "WHERE " & Filter & vbCrLf &
                                                    "ORDER BY PKFicheClient;", False)

        If Not m_FicheClient Is Nothing Then

            RemoveHandler cbFiche.TextChanged, AddressOf cbFiche_TextChanged

            cbFiche.DataSource = m_FicheClient

            cbFiche.DisplayMember = "ClientFullName"
            cbFiche.ValueMember = "PKFicheClient"

            AddHandler cbFiche.TextChanged, AddressOf cbFiche_TextChanged

            cbFiche.SelectedIndex = -1
            lblVersion.Text = "v. " & [Assembly].GetExecutingAssembly().GetName().Version.ToString
        Else
            MsgBox("Connection perdu. Assurez-vous que vous avez une connection active.")
        End If
    End Sub

    ''' <summary>
    ''' Reloads the client list, then the policy list for whatever the box now holds.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshListClient()
        refreshListPolice()
    End Sub
End Class
