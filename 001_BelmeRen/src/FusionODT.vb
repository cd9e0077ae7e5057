' Reads and rewrites documents stored as zip archives. ExtractDocument unpacks each document into
' a new GUID-named folder under g_FolderIntermediaireTemp. The top-level files of that folder are
' then handled as text, and DeleteFileAndSubFolder removes the folder afterwards.
' GetChampsFusionUsed checks that text for merge field names loaded from the database and reports
' which ones occur. Replace substitutes text in those files, and CompressFolder packs the folder
' back over the original path.
Imports SevenZip
Imports SharedControls

Public Class FusionODT
    Public Shared Function GetChampsFusionUsed(ByRef connexion As cConnectDatabase, ByRef pathToFile As String) As String
        ' The stream stays open for the whole scan and is closed only after the overload returns.
        Using fileStream As New IO.FileStream(pathToFile, IO.FileMode.Open)
            Return GetChampsFusionUsed(connexion, fileStream)
        End Using
    End Function

    Private Shared Function ExtractDocument(ByRef file As IO.FileStream) As String
        Using hComp = New SevenZipExtractor(file)
            ' A new GUID on each call keeps separate extractions from sharing a folder; the caller
            ' must delete the folder when done.
            Dim folderExtraction As String = g_FolderIntermediaireTemp + Guid.NewGuid.ToString()
            hComp.ExtractArchive(folderExtraction)
            Return folderExtraction
        End Using
    End Function

    Public Shared Function GetChampsFusionUsed(ByRef connexion As cConnectDatabase, fileStream As System.IO.FileStream) As String
        Dim folderExtraction As String = ExtractDocument(fileStream)
        Dim fichiersExtractContent As List(Of String)
        ' Names starting with @ are returned as they are. A name containing #@ is joined to the
        ' first eight employer keys in key order, giving one row per key with # replaced by that
        ' key. For example, @Bonus#@ with keys 3 and 7 gives @Bonus3@ and @Bonus7@.
        Dim table As DataTable = connexion.GetDataTable(
"SELECT IF(INSTR(DC.ChampName,'#') > 0,REPLACE(CONVERT(DC.ChampName USING utf8),'#',CONVERT(TP.Nb USING utf8)),DC.ChampName) AS champ, DC.ChampName " & _
"FROM EvrorenPublic.`ColumnDisplayName` AS DC " & _
"LEFT JOIN (SELECT PKEmployer AS Nb FROM Employers ORDER BY PKEmployer LIMIT 8) AS TP ON DC.ChampName LIKE '%#@%' " & _
"WHERE ChampName LIKE '@%';", False)

        Dim champs = New List(Of String)()
        '#####################################################################################################################################################
        '
        'Récupération de la liste des champs dans base de données
        '
        '#####################################################################################################################################################
        For Each leRow As DataRow In table.Rows
            ' A null champ becomes an empty string through ToString, and it is skipped here
            ' because an empty string would be contained in every file.
            If leRow("champ").ToString.IsNullOrEmpty = False Then champs.Add(leRow("champ").ToString)
        Next
        fichiersExtractContent = New List(Of String)()
        '#####################################################################################################################################################
        '
        'Extraction les fichiers contenus dans le rapport
        '
        '#####################################################################################################################################################

        For Each filename As String In System.IO.Directory.GetFiles(folderExtraction)
            ' Only top-level files of the package are scanned, not subfolders; the reader detects
            ' the encoding from a byte order mark.
            Using reader = New System.IO.StreamReader(filename, True)
                Dim fileContent As String = reader.ReadToEnd()
                For Each champ As String In champs
                    ' A field is added once for each file it appears in, so duplicates are
                    ' expected until Distinct below.
                    If fileContent.Contains(champ) Then fichiersExtractContent.Add(champ)
                Next
            End Using

        Next
        DeleteFileAndSubFolder(folderExtraction)
        ' Distinct keeps first occurrences, so the list follows file order, then database row
        ' order; an empty string means no field was found.
        Return String.Join(",", fichiersExtractContent.Distinct)

    End Function

    ''' <summary>
    ''' Files are deleted and subfolders recursed first, because Directory.Delete without the
    ''' recursive flag fails on a non-empty folder.
    ''' </summary>
    Private Shared Sub DeleteFileAndSubFolder(folderExtraction As String)
        For Each filename As String In System.IO.Directory.GetFiles(folderExtraction)
            System.IO.File.Delete(filename)
        Next
        For Each directoryName As String In System.IO.Directory.GetDirectories(folderExtraction)
            DeleteFileAndSubFolder(directoryName)
        Next
        System.IO.Directory.Delete(folderExtraction)
    End Sub

    Public Shared Function Replace(G_DBConnection As cConnectDatabase, pathToFile As String, paternsReplacements As Dictionary(Of String, String)) As String
        Dim folderExtraction As String
        ' The stream is closed before compression, since CompressFolder writes the new archive to
        ' this same path.
        Using oFileStream = New IO.FileStream(pathToFile, IO.FileMode.Open)
            folderExtraction = ExtractDocument(oFileStream)
        End Using
        For Each filename As String In System.IO.Directory.GetFiles(folderExtraction)
            Dim fileContentStr As String
            Using reader = New System.IO.StreamReader(filename)
                fileContentStr = reader.ReadToEnd()
            End Using

            ' Replacements run in dictionary order on the running text, so a later key can match
            ' text inserted by an earlier value.
            For Each patern As KeyValuePair(Of String, String) In paternsReplacements
                fileContentStr = fileContentStr.Replace(patern.Key, patern.Value)
            Next
            ' Overwrites the file in place, writing UTF-8 whatever encoding the file was read
            ' with.
            Using writer = New System.IO.StreamWriter(filename)
                writer.Write(fileContentStr)
            End Using
        Next
        Dim result As String = FusionODT.CompressFolder(pathToFile, folderExtraction)
        DeleteFileAndSubFolder(folderExtraction)
        Return result
    End Function

    Private Shared Function CompressFolder(pathToFile As String, folderExtraction As String) As String
        Dim hComp As SevenZipCompressor = New SevenZipCompressor
        hComp.CompressionLevel = CompressionLevel.Normal
        hComp.ArchiveFormat = OutArchiveFormat.Zip
        hComp.CompressionMethod = CompressionMethod.Deflate
        ' Recursively packs every file in the folder as a Deflate zip with no directory prefix,
        ' replacing the document at the original path.
        hComp.CompressDirectory(folderExtraction, pathToFile, "", "*", True)
        ' Returns the input path unchanged, so Replace hands back the same file name it was given.
        Return pathToFile
    End Function

End Class
