' Builds one client document from a stored template and returns where it was written.
' getFusionnedPath picks FR or EN from the client's FKLangue and reads the language-suffixed path,
' file id, description and extension from InfoDoc. It then loads the file from a monthly chunk
' table, passes text formats to cFusion.FusionRTF with client, policy and language data, and
' writes the result under Path. FODT and FODS output is also sent to LibreOffice.FichierToPDF.
' When SaveDoc is set, SaveFile stores the written file in FilesSansPapier and links it to the
' first policy. An empty path comes back when the chosen language has no file id.
Imports System.Data
Imports BelmeRen
Imports BelmeRen.mEvroren
Imports System.IO

Public Class FusionDocFunction

    ''' <summary>
    ''' FKPolice must hold at least one entry, since only FKPolice(0) is read for the sequence,
    ''' branch and link. FileName is ByRef, so the caller gets back the description used when it
    ''' passed none.
    ''' </summary>
    Public Shared Function getFusionnedPath(ByVal Settings As Generic.Dictionary(Of String, String), ByRef SaveDoc As Boolean, ByRef m_mode As e_FusionType, ByRef Path As String, ByRef m_user As BelmeRen.cEmployee, ByVal FKPolice As List(Of Integer), ByRef FKFicheClient As Integer, InfoDoc As DataRow, IsVie As Boolean, FusionFiligramme As Boolean, Optional ByRef FileName As String = "") As String
        Dim outputPath As String
        Dim filePath As String
        Dim DocFilesID As Integer
        Dim tmpConn As cConnectDatabase
        Dim DlkSequence As Integer
        Dim UpdateDate As Date = InfoDoc("UpdateDate")
        Dim langue As String


        tmpConn = New cConnectDatabase(Settings("CurrentIP"), Settings("CurrentDBUserName"), Settings("CurrentDBUserPass"), Settings("CurrentDBName"), False, 3308)
        Try

        ' An FKLangue of 0 selects FR and any other value selects EN. That code is then the suffix
        ' of every InfoDoc column read below.
        langue = IIf(CInt(tmpConn.GetDataScalar("SELECT FKLangue FROM FicheClient WHERE PKFicheClient = " & FKFicheClient, 0)) = 0, "FR", "EN").ToString

        filePath = InfoDoc("Champ" & langue).ToString
        DocFilesID = InfoDoc("FkFile" & langue)

        If FileName = "" Then
            FileName = InfoDoc("Desc" & langue).ToString
        End If

        outputPath = ""

        ' An Integer condition is true when non-zero, so a file id of 0 skips the whole build and
        ' leaves outputPath empty.
        If DocFilesID Then

            ' The extension is lowercased here and compared with ToUpper below, so stored case
            ' never matters.
            Dim FileExt As String = InfoDoc("FileExt" & langue).ToString.ToLowerInvariant.Trim


            outputPath = ModuleGeneral.GetNextFileName(Path, StringExtension.ValideFileName(FileName, False).Replace("&", " et "), "." & FileExt, True, False)

            ' Chunks are looked up in a table named by the document's UpdateDate month, formatted
            ' as a four-digit year, an underscore and a two-digit month.
            Dim chunkTable As String = "FilesChunk" & UpdateDate.ToString("yyyy_MM")

            ' Highest DLSequence for this client and first policy, with IFNULL giving 0 when there
            ' is none.
            DlkSequence = BelmeRen.mEvroren.G_DBConnection.GetDataScalar(String.Format("SELECT IFNULL(MAX(DLSequence),0) FROM CommProp WHERE FKFicheClient = {0} AND NoPolice = {1};", FKFicheClient, FKPolice(0)), 0)

            Dim myStream As IO.MemoryStream = Nothing
            Dim str As String = String.Empty

            ' DOCX, PDF and XLS are read as a binary stream. Every other extension is read as a
            ' string, with the final flag set only for RTF, FODT and FODS.
            If FileExt.ToUpper() = "DOCX" Or FileExt.ToUpper() = "PDF" Or FileExt.ToUpper() = "XLS" Then
                myStream = mEvroren.G_DBConnection.GetFileFromBD(DocFilesID, chunkTable, New mEvroren.g_FunctionStocker(AddressOf empty), "")
            Else
                str = tmpConn.GetFileAsStringFromBD(DocFilesID, chunkTable, New mEvroren.g_FunctionStocker(AddressOf empty), FileExt.ToUpper() = "RTF" Or FileExt.ToUpper() = "FODT" Or FileExt.ToUpper() = "FODS")
            End If

            ' PDF and XLS bypass the fusion call and are written exactly as stored.
            If FileExt.ToUpper() = "PDF" Or FileExt.ToUpper() = "XLS" Then
                'Pas de fusion'
                If FileExt.ToUpper() = "PDF" Then
                    'Pour fichiers pdf : no fusion mais on somme les pages'
                    IsVie = False
                End If
            Else
                'Fusion du fichier'
                cFusion.FusionRTF(str, FKFicheClient, FKPolice, DlkSequence, langue, m_user, m_mode, Nothing, Nothing, Nothing, Nothing, New mEvroren.g_FunctionStocker(AddressOf empty), (FileExt.ToUpper() = "FODT" Or FileExt.ToUpper() = "FODS"), filePath, IsVie, FusionFiligramme)
            End If

            'Sauvegarder le fichier'
            Dim fileLen As Long
            Dim cabinetID As Integer
            Dim FKSuccursale As String

            If myStream IsNot Nothing Then
                fileLen = myStream.Length
            Else
                fileLen = str.Length
            End If


            If New String() {"DOCX", "PDF", "XLS"}.Contains(FileExt.ToUpper) Then

                ' Binary formats are appended as raw bytes through the writer's underlying stream.
                Using FS As New System.IO.StreamWriter(outputPath, True)
                    myStream.WriteTo(FS.BaseStream)
                End Using

            Else

                Dim Writer As IO.StreamWriter


                If FileExt.ToUpper = "RTF" Then

                    ' RTF text is written in windows-1252. FODT and FODS use UTF-8 without a
                    ' byte-order mark, and other text uses the writer's default encoding.
                    Writer = New IO.StreamWriter(outputPath, False, System.Text.Encoding.GetEncoding("windows-1252"))

                ElseIf FileExt.ToUpper = "FODT" Or FileExt.ToUpper = "FODS" Then

                    Dim utf8enc As New System.Text.UTF8Encoding(False)

                    Writer = New IO.StreamWriter(outputPath, False, utf8enc)
                Else
                    Writer = New IO.StreamWriter(outputPath)
                End If

                Writer.Write(str)
                Writer.Close()
                Writer.Dispose()

            End If

            ' The open-document formats are converted after they are written, from the file at
            ' outputPath.
            If New String() {"FODT", "FODS"}.Contains(FileExt.ToUpper()) Then
                LibreOffice.FichierToPDF(outputPath, False)
            End If

            ' The branch comes from the client's policy row. The cabinet is fixed at 1 for every
            ' save.
            FKSuccursale = tmpConn.GetDataScalar(String.Format("SELECT FKSuccursales FROM Polices WHERE FKFicheClient = {0} and PoliceNum = {1};", FKFicheClient, FKPolice(0)), 0).ToString()
            cabinetID = 1


            If SaveDoc Then

                SaveFile(outputPath, FKFicheClient, FKPolice(0), 0, FKSuccursale, cabinetID, Settings, m_user.ID)

            End If

            tmpConn.Close()
            ' Clearing the reference keeps the Finally block from closing this connection a second
            ' time.
            tmpConn = Nothing

        End If
        Finally
            ' Closes the connection when an exception is thrown or when no file id was found.
            If tmpConn IsNot Nothing Then tmpConn.Close()
        End Try

        Return outputPath
    End Function

    ''' <summary>
    ''' No-op callback passed wherever the database helpers require a g_FunctionStocker.
    ''' </summary>
    Private Shared Sub empty(ByVal args As Object)
    End Sub

    ''' <summary>
    ''' Stores a finished file and links it to a claim, a policy or only the client, in that order
    ''' of precedence. The caller passes FKSinistre 0 and no FileName, so it links by policy when
    ''' FKPolice is above 0.
    ''' </summary>
    Private Shared Sub SaveFile(ByVal FullPath As String, ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByRef FKSinistre As Integer, ByVal Succ As String, ByVal Cab As Integer, Settings As Dictionary(Of String, String), UserID As Integer, Optional ByVal FileName As String = "")

        Dim waitCnt As Integer
        Dim TypeDeDoc As String
        Dim FileID As Integer
        Dim Query As String
        Dim tmpConn As cConnectDatabase
        Dim UpdateTable As String

        UpdateTable = "UPDATE FilesSansPapier SET {0} WHERE PKFile = {1};"

        tmpConn = New cConnectDatabase(Settings("CurrentIP"), Settings("CurrentDBUserName"), Settings("CurrentDBUserPass"), Settings("CurrentDBName"), False, 3308)

        ' Resetting waitCnt to 0 repeats the 5-second wait for as long as FileInUse reports the
        ' file busy. A free file costs 5 seconds on the first pass and 1 on the second, so 6
        ' seconds in total.
        For waitCnt = 0 To 1
            If FileInUse(FullPath) Then
                waitCnt = 0
            End If
            If waitCnt = 0 Then
                Libs.Pause.Wait(5)
            Else
                Libs.Pause.Wait(1)
            End If
        Next

        ' Quotes are stripped and the dot removed, so Lettre.pdf gives the document type "pdf".
        TypeDeDoc = Replace(Path.GetExtension(FullPath.Replace("""", "")), ".", "")
        FileID = tmpConn.SaveFileToBD(FullPath.Replace("""", ""), "FilesSansPapier", Cab, Succ, FKFicheClient, "-1", New mEvroren.g_FunctionStocker(AddressOf empty), TypeDeDoc, UserID, -1, 1048576, 0, "0", Date.MinValue)

        ' A returned id of -2 skips every follow-up update, leaving the stored row unlinked.
        If FileID <> -2 Then

            If FKSinistre > 0 Then
                ' Linked files get a creation time of now and a deletion date eight years later.
                Query = String.Format(UpdateTable, "FKPolice = " & FKPolice & ", Assigned = 'FKSin', FKSin = " & FKSinistre & ", Created = '" & Date.Now.ToMysqlDateTimeString & "', ToBeDeleted = '" & Date.Now.AddYears(8).ToMysqlDateTimeString & "'", FileID.ToString)
            ElseIf FKPolice > 0 Then
                Query = String.Format(UpdateTable, "FKPolice = " & FKPolice & ", Assigned = 'FKPolice', Created = '" & Date.Now.ToMysqlDateTimeString & "', ToBeDeleted = '" & Date.Now.AddYears(8).ToMysqlDateTimeString & "'", FileID.ToString)
                ' Only the policy branch also calls UpdatePoliceSansPapier for the client.
                BelmeRen.mEvroren.UpdatePoliceSansPapier(FKFicheClient.ToString) 'flag requised by preferences

            Else
                Query = String.Format(UpdateTable, "Assigned = 'FKFicheClient', Created = '" & Date.Now.ToMysqlDateTimeString & "', ToBeDeleted = '" & Date.Now.AddYears(8).ToMysqlDateTimeString & "'", FileID.ToString)
            End If


            Dim UpdateNameSQL As String = ""

            If FileName <> "" Then
                ' Backslashes and single quotes are escaped so the name stays inside the SQL
                ' string literal.
                UpdateNameSQL = "UPDATE FilesSansPapier SET FileName = '" & FileName.Replace("\", "\\").Replace("'", "''") & "." & TypeDeDoc.Replace("\", "\\").Replace("'", "''") & "' WHERE PKFile = " & FileID
            End If

            ' The link update, the HasScans flag and the optional rename go out as one batch. This
            ' works because Query ends with a semicolon and the rename, when present, comes last.
            tmpConn.ExecuteNonQueryDistant(Query & "UPDATE Polices SET HasScans = 1 WHERE FKFicheClient = " & FKFicheClient & " AND PoliceNum = " & FKPolice & ";" & UpdateNameSQL)
        End If
        tmpConn.Close()

    End Sub

End Class
