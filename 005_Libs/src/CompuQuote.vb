' Exchanges policy data with an external quoting program through text files encoded as
' windows-1252. TransfertTo builds the auto or home upload text for a client's policy, writes it
' to a file in the folder chosen by GetPathCQEntrepot, runs the configured integration executable
' on that file, and returns the file's path. GereRetour reads a returned file and records it as a
' download row. It then finds or asks for the insurer configuration and hands the parsed data to
' the auto or home processing routines. StartMainApp only launches the program itself.
' Configuration problems are shown in message boxes and reported as an empty string or False
' rather than as exceptions.
Imports System.Drawing
Imports System.Windows.Forms
Imports BelmeRen
Public Class CompuQuote

#Region "Envoi d'information à Compu-Quote"
    ''' <summary>
    ''' Returns the written file's path on success and String.Empty on every failure path. The file
    ''' name combines the client and policy IDs with the type: client 12, policy 3 and Auto give a
    ''' name starting "C12P3_Auto" with a ".txt" extension.
    ''' </summary>
    Public Shared Function TransfertTo(ficheClientID As Integer, policeID As Integer, sequenceNo As Integer, typeOfCote As String, type As TypePoliceCQ) As String
        Dim strOutput As String = String.Empty, strInputCQ As String = String.Empty
        Dim typeFile As String = If(type = TypePoliceCQ.Auto, "_Auto", "_Habi")
        Dim directoryName As String = GetPathCQEntrepot()
        Dim strFilename As String = ModuleGeneral.GetNextFileName(directoryName, "C" & ficheClientID.ToString & "P" & policeID & typeFile, ".txt", True, False)

        ' The command set under "CQIntegration" must name INTCALL.EXE or INTCALLDLK.BAT, in any
        ' letter case, and must exist on disk. Otherwise one of the messages below tells which of
        ' these checks failed.
        If mDeltek.g_Settings.TryGetValue("CQIntegration", strInputCQ) Then
            'C:\Program Files (x86)\Compu-Quote\CQRS.exe Temp.txt A V H 
            'D:\Compu-Quote\Soumission_FacetteBE.bat Temp.txt A V H
            'C:\Integ40\Intcall.exe Temp.txt A V H 
            If (strInputCQ.ToUpper.Contains("INTCALL.EXE") Or strInputCQ.ToUpper.Contains("INTCALLDLK.BAT")) AndAlso System.IO.File.Exists(strInputCQ) Then
                If type = TypePoliceCQ.Auto Then
                    strOutput = ModuleUpload.GenererUploadAuto(ficheClientID, policeID, sequenceNo, TypeTransaction.C, True, "", "", "", "", "")
                Else
                    strOutput = ModuleUpload.GenererUploadHabi(ficheClientID, policeID, sequenceNo, TypeTransaction.C, True, "", "", "", "", "")
                End If
                Pause.Wait(0.5)
                ' An empty upload means there is nothing to send, so no file is written and no
                ' program is launched.
                If Not String.IsNullOrEmpty(strOutput) Then
                    'il faut écrire les informations dans le format demander par Compu-Quote
                    'Windows-1252
                    Using _file As New System.IO.StreamWriter(strFilename, False, System.Text.Encoding.GetEncoding("windows-1252"))
                        _file.Write(strOutput)
                        _file.Close()
                    End Using

                    Dim dirInfo As New IO.FileInfo(strInputCQ)
                    Dim actualPath As String = Microsoft.VisualBasic.FileIO.FileSystem.CurrentDirectory
                    ' The working directory is switched to the executable's folder so the program
                    ' finds its own files. It is restored afterwards so the rest of the
                    ' application keeps its own relative paths.
                    Microsoft.VisualBasic.FileIO.FileSystem.CurrentDirectory = dirInfo.Directory.FullName
                    ' The file path is quoted so spaces survive. Shell waits for the program to
                    ' exit, for at most 30000 ms, before the method continues and returns.
                    Shell(strInputCQ & " """ & strFilename & """ " & typeOfCote & " 1 1 1", AppWinStyle.MaximizedFocus, True, 30000)
                    Microsoft.VisualBasic.FileIO.FileSystem.CurrentDirectory = actualPath
                    Return strFilename
                Else
                    MsgBox("Aucune information à envoyer à Compu-Quote")
                End If
            Else
                MsgBox("Configuration de l'intégration erronnée (" & strInputCQ & ").")
            End If
        Else
            MsgBox("Configuration de l'intégration non fait sur ce poste (fichier ini).")
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Uses the "CQIntegrationEnt" setting when it is present and not blank, and otherwise the
    ''' global intermediate folder. Only the setting branch adds a trailing backslash and tries to
    ''' create the folder, and creation errors are ignored, so the returned folder may not exist.
    ''' </summary>
    Private Shared Function GetPathCQEntrepot() As String
        'Retourne le répertoire défini pour les download Compu-Quote
        Dim folderIntermediaireTemp As String = mDeltek.g_FolderIntermediaireTemp
        If mDeltek.g_Settings.TryGetValue("CQIntegrationEnt", folderIntermediaireTemp) Then
            If folderIntermediaireTemp.Trim = "" Then
                folderIntermediaireTemp = mDeltek.g_FolderIntermediaireTemp
            End If

            Dim lastChar As String = folderIntermediaireTemp.Substring(folderIntermediaireTemp.Length - 1, 1)
            If lastChar <> "\" Then folderIntermediaireTemp = folderIntermediaireTemp & "\"

            Try
                System.IO.Directory.CreateDirectory(folderIntermediaireTemp)
            Catch ex As Exception
                'Ne rien faire
            End Try
        Else
            ' The global folder is assigned explicitly because the failed lookup may have
            ' overwritten the initial value.
            folderIntermediaireTemp = mDeltek.g_FolderIntermediaireTemp
        End If
        Return folderIntermediaireTemp
    End Function
#End Region

#Region "Reception de l'information de Compu-Quote"
    ''' <summary>
    ''' Returns True only when the file was stored as a download and an insurer configuration was
    ''' found or chosen. The backColor argument is only used to colour the insurer picker.
    ''' </summary>
    Public Shared Function GereRetour(fName As String, ficheClient As Integer, ByRef user As cEmployee, noPolice As Integer, ByRef backColor As Color, typeOfPolice As BelmeRen.e_Classes) As Boolean
        GereRetour = False

        Dim _file As IO.StreamReader
        Dim csioContent As String
        _file = New IO.StreamReader(fName, System.Text.Encoding.GetEncoding("windows-1252"))
        csioContent = _file.ReadToEnd
        _file.Close()
        _file.Dispose()

        Dim d As New cDownload(csioContent) With {.DateReception = Now}
        d.CaseText = cDownload.eCaseText.Normal
        If mDeltek.G_DBConnection.GetDataScalar("SELECT ID FROM Licences;", "-1").ToString = "35" Then d.CaseText = cDownload.eCaseText.Upper

        ' A Nothing key means the content was not stored as a download, so the method returns
        ' False without any database update or processing.
        Dim pkDownload As Long? = DownloadImportFichier.SplitFichierDownload(csioContent, Now, fName)
        If pkDownload IsNot Nothing Then
            d.PkDownload = pkDownload
            ' Marks the new download row as a quotation handled by the current user, with status
            ' 6, fixed origin and destination, and a flag telling it not to be sent.
            mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE Downloads SET Statut=6, NoPolice='Cotation', AddrOrigin='CQuote', AddrDestination='Deltek', CodeAgentMHG='', CodeAgentBPI='', " &
                                                           "TraiterPar= " & user.ID & ", TraiterLe=NOW(), UpdateDate=NOW(), " &
                                                           "EnvoyerStatus='Ne_Pas_Envoyer' " &
                                                           "WHERE PKDownload=" & d.PkDownload)

            ' The company code read from the file's 5BPI segment selects the candidate insurer
            ' configurations queried below.
            Dim codeAgentBPI As String = d.Get_5BPI.COCD.Value.Trim
            Dim ficheClientTable As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTableWithCommands("SELECT * FROM FicheClient WHERE PKFicheClient=" & ficheClient & ";", "PKFicheClient", "")
            Dim polTable As cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTableWithCommands("SELECT * FROM Polices WHERE FKFicheClient=" & ficheClient & " AND PoliceNum=" & noPolice & ";", "PKPolice", "")

            'initialiser la configuration download
            Dim dt As DataTable = mDeltek.G_DBConnection.GetDataTable("SELECT CieDetails.*, Cies.*, DownloadConfig.* FROM (Cies INNER JOIN CieDetails ON Cies.PKCie = CieDetails.FKCie) INNER JOIN DownloadConfig ON (DownloadConfig.FKCieDetail = CieDetails.PKCieDetail) WHERE (Cies.Code ='" & codeAgentBPI.Replace("'", "''") & "') AND Active<>0;", False)
            Dim downloadConfig As DataRow = Nothing
            ' Among configurations for the client's branch, the first one whose mode also matches
            ' the policy wins, and otherwise the last branch-only match is kept. Example: take
            ' rows (branch 2, mode 1) and (branch 2, mode 4) with a client in branch 2. Policy
            ' mode 4 picks the second row and exits the loop, while policy mode 7 keeps the second
            ' row as a fallback.
            For Each r As DataRow In dt.Rows
                If r("FKSuccursale").ToString = ficheClientTable.Rows(0).Item("FKSucc").ToString Then
                    If r("FKMode").ToString = polTable.Rows(0).Item("FKMode").ToString Then
                        downloadConfig = r
                        Exit For
                    Else
                        downloadConfig = r
                    End If
                End If
            Next

            ' When no configuration matches the company code, the user picks one among the active
            ' configurations for the client's branch and the policy's mode.
            If IsNothing(downloadConfig) Then
                dt = mDeltek.G_DBConnection.GetDataTable("SELECT CieDetails.*, Cies.*, DownloadConfig.* FROM (Cies INNER JOIN CieDetails ON Cies.PKCie = CieDetails.FKCie) INNER JOIN DownloadConfig ON (DownloadConfig.FKCieDetail = CieDetails.PKCieDetail) WHERE (CieDetails.FKSuccursale =" & ficheClientTable.Rows(0).Item("FKSucc").ToString & ") AND (CieDetails.FKMode =" & polTable.Rows(0).Item("FKMode").ToString & ") AND Active<>0;", False)

                Dim f As New frmPopup("Choisir l'assureur", user, True)
                f.Name = "ChoixAssureur"
                f.BackColor = backColor

                f.Text = "Choisir l'assureur"
                f.cbChoice.DataSource = dt
                f.cbChoice.DisplayMember = "NomLong" & user.CodeLangueCourrante
                f.cbChoice.ValueMember = "PKCieDetail"

                ' An empty list ends the method before the dialog is ever shown.
                If f.cbChoice.Items.Count < 1 Then
                    MessageBox.Show("Désolé aucune assureur de disponible", "Aucun assureur")
                    Return False
                End If
                f.ShowDialog()

                ' Cancelling leaves downloadConfig empty, which is reported just below.
                If f.DialogResult = DialogResult.OK Then
                    downloadConfig = DirectCast(f.cbChoice.SelectedItem, DataRowView).Row
                End If
            End If

            If IsNothing(downloadConfig) Then
                MessageBox.Show("Désolé aucune assureur de disponible", "Aucun assureur")
                Return False
            End If

            ' AUTO goes to auto processing and every other class goes to home processing, both in
            ' CQuote mode. UpdatePoliceCQ then runs in either case.
            If typeOfPolice = BelmeRen.e_Classes.AUTO Then
                Download.ModuleDownload.FaireFaceAuto(polTable, downloadConfig, d, ficheClientTable, Download.ModuleDownload.eCSIOMode.CQuote, True, user)
            Else
                Download.ModuleDownload.FaireFaceHabi(polTable, downloadConfig, d, ficheClientTable, Download.ModuleDownload.eCSIOMode.CQuote, True, user)
            End If

            Download.ModuleDownload.UpdatePoliceCQ(polTable, downloadConfig, d)
            GereRetour = True
        End If
    End Function

#End Region

#Region "Manual Execute software"
    ''' <summary>
    ''' Launches the path only when it names CQRS.EXE or CQRS.BAT and exists, and returns True only
    ''' then. Unlike TransfertTo, Process.Start does not wait, so the working directory is restored
    ''' right after the start.
    ''' </summary>
    Public Shared Function StartMainApp(strPath As String) As Boolean
        Dim b As Boolean = False

        If strPath.ToUpper.Contains("CQRS.EXE") Or strPath.ToUpper.Contains("CQRS.BAT") Then
            If System.IO.File.Exists(strPath) Then
                Dim dirInfo As New IO.FileInfo(strPath)
                Dim actualPath As String = Microsoft.VisualBasic.FileIO.FileSystem.CurrentDirectory

                Microsoft.VisualBasic.FileIO.FileSystem.CurrentDirectory = dirInfo.Directory.FullName
                System.Diagnostics.Process.Start(strPath)
                Microsoft.VisualBasic.FileIO.FileSystem.CurrentDirectory = actualPath
                b = True
            End If
        End If
        Return b
    End Function
#End Region

End Class
