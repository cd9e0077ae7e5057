' For each row of the given table, writes the row's content to a file in a per-acronym folder
' under the local Downloads\Succ directory. For "eDocs" rows it also pulls a stored file from the
' database into that folder. It then emails every file written for the row, opening and later
' closing a VPN session through an external program when the row asks for one. After a successful
' send it updates the row's send status in the remote database. A row whose file writing fails is
' skipped, so it gets no email and no status change.
Imports BelmeRen
Imports System.IO

Public Module DownloadEnvoieTraite

    Private Enum EtatEmail
        Sent
        NotSent
    End Enum

    ''' <summary>
    ''' Each row of ToSend must carry the columns read below; user supplies only the EnvoyePar ID,
    ''' which is written for Download rows.
    ''' </summary>
    Public Sub EnvoieDownloads(ByRef user As cEmployee, ByVal ToSend As cEvrorenDataTable)
        Dim folderName As String
        Dim FilePath As String = String.Empty
        Dim DownloadFiles As New List(Of String)

        folderName = g_FolderIntermediaireLocalApp & "Downloads\Succ\"
        'CréEz le r'pertoire au besoin
        If Not Directory.Exists(folderName) Then Directory.CreateDirectory(folderName)

        Dim EtatEnvoie As EtatEmail
        Dim Acronyme As String
        Dim InfoFolderName As String
        Dim writer As StreamWriter
        Dim contenue As String
        Dim ligne As DataRow
        Dim ex As System.Exception
        Dim StreamFile As FileStream
        Dim MS As MemoryStream
        Dim cmd As String
        Dim VPNConnectcmd As String
        Dim GeneratedFileNameAddition As String

        For Each ligne In ToSend.Rows
            ' The list is cleared per row so attachments from the previous row are not emailed
            ' again.
            DownloadFiles.Clear()
            ' FilePath is reset so a Download row following an eDocs row does not reuse that row's
            ' file name.
            FilePath = String.Empty
            Acronyme = ligne("Acronyme") & "\"
            InfoFolderName = folderName & Acronyme
            contenue = ligne("Contenue").ToString

            If Not Directory.Exists(InfoFolderName) Then Directory.CreateDirectory(InfoFolderName)
            If ligne("InfoEnvoie") = "Download" Then
                ' For example, status A_Envoyer with PKDownload 42 gives
                ' "A_Envoyer_42_<timestamp>.dat".
                GeneratedFileNameAddition = ligne("EnvoyerStatus").ToString & "_" & ligne("PKDownload").ToString & "_" & Now.ToString("yyyy_MM_dd_hh_mm_ss") & ".dat"
            ElseIf ligne("InfoEnvoie") = "eDocs" Then
                GeneratedFileNameAddition = ligne("XMLName").ToString
                FilePath = StringExtension.ValideFileName(ligne("OriginalFileName").ToString, False)
            Else
                ' An unrecognised InfoEnvoie skips only this row; the rows after it are still sent.
                Continue For
            End If

            'Creer le fichier XML
            Try
                ' StreamWriter overwrites any existing file with the same name.
                writer = New StreamWriter(InfoFolderName & GeneratedFileNameAddition)
                writer.Write(contenue)
                writer.Close()
            Catch ex
                MsgBox("Didn't Work: " & ex.Message)
                Continue For
            End Try

            ' The path is added only when the write above succeeded.
            DownloadFiles.Add(InfoFolderName & GeneratedFileNameAddition)

            'Crée le fichier PDF
            If FilePath <> String.Empty Then
                ' The old copy is deleted first because FileMode.CreateNew throws if the file
                ' already exists.
                If File.Exists(InfoFolderName & FilePath) Then File.Delete(InfoFolderName & FilePath)
                StreamFile = New FileStream(InfoFolderName & FilePath, FileMode.CreateNew)
                Try
                    ' The chunk table name is built from FileDate as FilesSansPapierChunk followed
                    ' by the year and month in yyyy_MM form. StatusUpload is passed as the
                    ' progress callback.
                    MS = G_DBConnection.GetFileFromBD(ligne("FKFileID"), "FilesSansPapierChunk" & CType(ligne("FileDate"), Date).ToString("yyyy_MM"), AddressOf StatusUpload, "")
                    MS.Seek(0, SeekOrigin.Begin)

                    MS.WriteTo(StreamFile)
                    MS.Close()
                Catch ex
                    MsgBox("Didn't Work: " & ex.Message)
                    ' The Finally block still closes the stream before the loop moves on. The .dat
                    ' file written above stays on disk, but this row is neither emailed nor
                    ' updated.
                    Continue For
                Finally
                    StreamFile.Close()
                End Try

                DownloadFiles.Add(InfoFolderName & FilePath)
            End If


            If ligne("VPNNeedConnect") Then
                cmd = """" + ligne("VPNExe").ToString() + """ -url " + ligne("VPNip").ToString() + "  -r Users -u " + ligne("VPNUsername").ToString() + " -p " + ligne("VPNPassword").ToString()
                ' Shell waits up to 30000 ms for the connect program to exit before the email is
                ' sent.
                Shell(cmd, AppWinStyle.MinimizedNoFocus, True, 30000)
            End If

            'envoyer par mail
            If Not mEvroren.SendEmail(ligne("EmailDe").ToString, ligne("EmailA").ToString, "Redirection de download", "Redirection de download", DownloadFiles, ligne("MailServerIP").ToString(), ligne("MailServerPort").ToString) Then
                EtatEnvoie = EtatEmail.NotSent
            Else
                EtatEnvoie = EtatEmail.Sent
            End If

            ' Sign-out runs whether or not the email succeeded.
            If ligne("VPNNeedConnect") Then
                VPNConnectcmd = """" & ligne("VPNExe").ToString & """ -url " & ligne("VPNip").ToString & " -signout"
                Shell(VPNConnectcmd, AppWinStyle.MinimizedNoFocus, True, 30000)
            End If


            ' A first successful send turns A_Envoyer into Envoye, and any later send sets
            ' Reenvoyer. Both update paths increment EnvoyerNbrFois, but only Download rows also
            ' record the date and the sender.
            If EtatEnvoie = EtatEmail.Sent Then
                If ligne("InfoEnvoie") = "Download" Then
                    G_DBConnection.ExecuteNonQueryDistant("Update Downloads SET `EnvoyerStatus` = IF(EnvoyerStatus = 'A_Envoyer','Envoye','Reenvoyer'), EnvoyerNbrFois = (EnvoyerNbrFois + 1), EnvoyerDate = NOW(), EnvoyePar = " & user.ID & " WHERE PKDownload = " & ligne("PKDownload"))
                Else
                    G_DBConnection.ExecuteNonQueryDistant("Update eDocs SET `EnvoyerStatus` = IF(EnvoyerStatus = 'A_Envoyer','Envoye','Reenvoyer'), EnvoyerNbrFois = (EnvoyerNbrFois + 1) WHERE PKeDocs = " & ligne("PKeDocs"))
                End If
            End If
        Next

    End Sub

    Private Sub StatusUpload()

    End Sub
End Module
