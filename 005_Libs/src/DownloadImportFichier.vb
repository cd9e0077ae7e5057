' Imports the .dat files found in each immediate subfolder of a given folder. Each file is read
' and its run-length markers are expanded, and a reception date is taken from the file name. The
' text is cut into messages on "1MHG" and then into transactions on "2TRG", with header and
' trailer blocks copied onto pieces that lack them. One new Downloads row is inserted per
' transaction, with fields cut from fixed offsets in the text. ImporterDossier drives
' SplitFichierCompletDownload, which calls DecompressDownload and then SplitFichierDownload, and
' each file that succeeds is moved into a BACK subfolder.
Imports BelmeRen
Imports System.IO

Public Module DownloadImportFichier

    ''' <summary>
    ''' Files placed directly in folderName are not scanned, only those one subfolder level down.
    ''' The result is False when no eligible file exists. Otherwise it follows the last eligible
    ''' file processed: True on success, False on failure.
    ''' </summary>
    Public Function ImporterDossier(ByVal folderName As String) As Boolean
        Dim di As IO.DirectoryInfo
        Dim dirs() As String
        Dim diFileInfo As IO.FileInfo
        Dim backupName As String

        ImporterDossier = False

        'Create directory if not exist
        Directory.CreateDirectory(folderName)
        dirs = Directory.GetDirectories(folderName)

        For Each dirName In dirs
            di = New IO.DirectoryInfo(dirName)
            For Each diFileInfo In di.GetFiles("*.dat")
                ' A "*.dat" search can also return longer extensions such as ".data", so the
                ' extension is checked again for an exact match. Names containing THUMB in any
                ' case are skipped.
                If diFileInfo.Extension.ToUpper = ".DAT" And Not diFileInfo.Name.ToUpper.Contains("THUMB") Then
                    ImporterDossier = True
                    If SplitFichierCompletDownload(diFileInfo.FullName) = True Then
                        'demplace fichier dans le r?pertoire Back
                        System.IO.Directory.CreateDirectory(diFileInfo.DirectoryName & "\BACK")

                        ' The base name is the file name with its extension text removed, so
                        ' "20130118_01.dat" gives "20130118_01".
                        backupName = GetNextFileName(diFileInfo.DirectoryName & "\BACK\", Replace(diFileInfo.Name, diFileInfo.Extension, String.Empty), ".bak", True, False)
                        ' Only imported files are moved, so a file that fails stays in place and
                        ' is picked up again by the next call.
                        diFileInfo.MoveTo(backupName)
                    Else
                        ImporterDossier = False
                    End If
                End If
            Next
        Next


    End Function

    ''' <summary>
    ''' Each splitter is followed by two hex digits for a count and one character to repeat. For
    ''' example, "AB" + splitter + "05x" + "CD" gives I=3, repeatCount=5 and w_Car="x", which builds
    ''' "AB" + "xxxxx" and sets K=7, then appends "CD", giving "ABxxxxxCD".
    ''' </summary>
    Private Function DecompressDownload(ByVal data As String, ByVal splitter As String)
        'Retrouve les pattern X pour les transformer en X occurrences
        'PATTERN XY
        Dim repeatCount As Integer
        Dim I As Integer
        Dim K As Integer
        Dim w_Car As String
        Dim text As String

        text = String.Empty
        repeatCount = 0
        w_Car = String.Empty
        I = InStr(1, data, splitter)
        K = 1
        While I <> 0
            ' If the two characters are not hex, Convert throws, and the caller catches it as a
            ' decompression error.
            repeatCount = Convert.ToInt32(Mid(data, I + 1, 2), 16)
            w_Car = Mid(data, I + 3, 1)
            text = text & Mid(data, K, I - K) & String.Empty.PadRight(repeatCount, CChar(w_Car))
            K = I + 4
            I = InStr(I + 1, data, splitter)
        End While
        text = text + Mid(data, K)

        DecompressDownload = text
    End Function

    Public Function SplitFichierCompletDownload(ByVal fl As String) As Boolean
        Dim ligne As Long
        Dim i As Long
        Dim trailer3MTG As String
        Dim header1MHG As String
        Dim dateReception As Date
        Dim segments() As String
        Dim data As String
        Dim streamer As StreamReader
        Dim ex As System.Exception
        Dim filename As String

        If File.Exists(fl) Then

            ' The file is read with the system's default ANSI encoding.
            streamer = New StreamReader(fl, System.Text.Encoding.Default)
            data = streamer.ReadToEnd()
            streamer.Close()

            Try
                If data.Contains(Chr(Convert.ToInt32("1D", 16))) Then
                    data = DecompressDownload(data, Chr(Convert.ToInt32("1D", 16)))
                End If
            Catch ex
                MsgBox("erreur de décompression du ficher : " & fl)
                Return False
            End Try
            filename = fl.Substring(InStrRev(fl, "\"))
            ' The prefix length is the position of the first underscore minus one. Eight digits
            ' (yyyyMMdd) give a date, twelve (yyyyMMddHHmm) give a date and time, and any other
            ' length, including no underscore, gives Now.
            Select Case InStr(filename, "_") - 1
                Case 8 '20130118
                    dateReception = DateSerial(filename.Substring(0, 4), filename.Substring(4, 2), filename.Substring(6, 2))
                Case 12 '201301181150
                    dateReception = DateSerial(filename.Substring(0, 4), filename.Substring(4, 2), filename.Substring(6, 2)) & " " & TimeSerial(filename.Substring(8, 2), filename.Substring(10, 2), 0)
                Case Else
                    dateReception = Now
            End Select

            trailer3MTG = ""
            header1MHG = ""
            ' The split is case-insensitive and removes the marker. Pieces starting with "161" get
            ' "1MHG" back, while text before the first marker stays without it.
            segments = Split(data, "1MHG", -1, CompareMethod.Text)
            For ligne = 0 To segments.Length - 1
                If Mid(segments(ligne), 1, 3) = "161" Then
                    segments(ligne) = "1MHG" + segments(ligne)
                End If
            Next ligne
            ' In this forward pass, each piece holding a header stores its first 240 characters
            ' from the marker, and a following piece without one gets that header prepended.
            For ligne = 0 To segments.Length - 1
                i = InStr(segments(ligne), "1MHG")
                If i > 0 Then
                    header1MHG = Mid(segments(ligne), i, 240)
                Else
                    segments(ligne) = header1MHG + segments(ligne)
                End If
            Next
            ' This backward pass stops at index 1, so the piece at index 0 never gets a trailer. A
            ' piece without "3MTG" receives the nearest trailer found after it.
            For ligne = segments.Length - 1 To 1 Step -1
                i = InStr(segments(ligne), "3MTG")
                If i > 0 Then
                    trailer3MTG = Mid(segments(ligne), i, 240)
                Else
                    segments(ligne) += trailer3MTG
                End If
            Next ligne

            For ligne = 0 To segments.Length - 1
                ' Only pieces longer than 161 characters once trimmed are imported. Short
                ' fragments are ignored, and the file still counts as a success.
                If Len(segments(ligne).Trim) > 161 Then
                    SplitFichierDownload(segments(ligne), dateReception, fl)
                End If
            Next ligne

            Return True
        Else
            MsgBox("Fichier non trouvé : " & fl)
            Return False
        End If

    End Function

    Public Function SplitFichierDownload(ByRef infoStr As String, ByVal dateReception As Date, ByVal fl As String) As Long?
        Dim dt As cEvrorenDataTable

        Dim ligne As Long
        Dim i As Long
        Dim trailer3MTG As String = ""
        Dim header1MHG As String = ""
        Dim newrow As DataRow

        Dim segments() As String

        ' The same split-and-restore applies to "2TRG", using pieces that start with "240".
        segments = Split(infoStr, "2TRG", -1, CompareMethod.Text)
        For loopCounter = 0 To segments.Length - 1
            If segments(loopCounter).Substring(0, 3) = "240" Then
                segments(loopCounter) = "2TRG" & segments(loopCounter)
            End If
        Next
        ' The message header at the front of piece 0 is carried forward onto every transaction
        ' piece.
        For ligne = 0 To segments.Length - 1
            i = InStr(segments(ligne), "1MHG")
            If i > 0 Then
                header1MHG = Mid(segments(ligne), i, 240)
            Else
                segments(ligne) = header1MHG & segments(ligne)
            End If
        Next
        For ligne = segments.Length - 1 To 1 Step -1
            i = InStr(segments(ligne), "3MTG")
            If i > 0 Then
                trailer3MTG = Mid(segments(ligne), i, 240)
            Else
                segments(ligne) += trailer3MTG
            End If
        Next ligne

        ' PKDownload=-1 returns an empty table with the Downloads schema, to which the new rows
        ' are added.
        dt = G_DBConnection.GetDataTableWithCommands("Select * FROM Downloads WHERE PKDownload=-1;", "PKDownload", "")
        ' The loop starts at 1 because piece 0 holds only what precedes the first "2TRG" and is
        ' not stored.
        For ligne = 1 To segments.Length - 1
            newrow = dt.NewRow
            newrow("DateReception") = dateReception
            newrow("Statut") = CInt(cDownload.eDownloadStatus.JamaisTraitee)
            newrow("Contenue") = segments(ligne)

            ' InStr is 1-based and Substring 0-based, so InStr+n-1-1 indexes the n-th character of
            ' the block that starts at the marker. With the marker at position 1, AddrOrigin is
            ' block characters 11 to 28 and AddrDestination is 29 to 46.
            newrow("AddrOrigin") = segments(ligne).Substring(InStr(segments(ligne), "1MHG") + 11 - 1 - 1, 18).Trim()
            newrow("AddrDestination") = segments(ligne).Substring(InStr(segments(ligne), "1MHG") + 29 - 1 - 1, 18).Trim()

            ' A marker found at the very first character is treated as absent here, because the
            ' test is "> 1".
            newrow("NomClient") = IIf(InStr(segments(ligne), "5BIS") > 1, segments(ligne).Substring(InStr(segments(ligne), "5BIS") + 30 + 1 - 1, 51).Trim(), "")

            ' LOBCode takes 2TRG block characters 26 to 30, TrFunction takes 31 to 33, and Cycle
            ' takes 168 to 170.
            newrow("LOBCode") = IIf(InStr(segments(ligne), "2TRG") > 1, segments(ligne).Substring(InStr(segments(ligne), "2TRG") + 26 - 1 - 1, 5).Trim(), "")
            newrow("TrFunction") = IIf(InStr(segments(ligne), "2TRG") > 1, segments(ligne).Substring(InStr(segments(ligne), "2TRG") + 31 - 1 - 1, 3).Trim(), "")
            newrow("Cycle") = IIf(InStr(segments(ligne), "2TRG") > 1, segments(ligne).Substring(InStr(segments(ligne), "2TRG") + 168 - 1 - 1, 3).Trim(), "")

            newrow("CodeAgentMHG") = segments(ligne).Substring(InStr(segments(ligne), "1MHG") + 47 - 1 - 1, 10).Trim()
            ' CodeAgentBPI takes 5BPI block characters 56 to 65, and NoPolice takes 31 to 55. Both
            ' have "?" removed.
            newrow("CodeAgentBPI") = Replace(IIf(InStr(segments(ligne), "5BPI") > 1, segments(ligne).Substring(InStr(segments(ligne), "5BPI") + 56 - 1 - 1, 10).Trim(), ""), "?", "")
            newrow("TraiterPar") = 0
            newrow("NoPolice") = Replace(IIf(InStr(segments(ligne), "5BPI") > 1, segments(ligne).Substring(InStr(segments(ligne), "5BPI") + 31 - 1 - 1, 25).Trim(), ""), "?", "")

            Dim s2 As New cDownload.S2(12)

            Dim s As String = " "

            ' MontantAnn takes 5BPI block characters 112 to 123, and MontantTrans takes 124 to
            ' 135. When a value is blank, its column is left unset.
            s = Replace(IIf(InStr(segments(ligne), "5BPI") > 1, segments(ligne).Substring(InStr(segments(ligne), "5BPI") + 112 - 1 - 1, 12).Trim(), ""), "?", "") & " "
            If s.Trim <> "" Then
                ' The same s2 is reused for both amounts, with Value reset to 0 before each
                ' CSIOValue assignment.
                s2.Value = 0
                s2.CSIOValue = s.Trim
                newrow("MontantAnn") = s2.Value
            End If

            s = Replace(IIf(InStr(segments(ligne), "5BPI") > 1, segments(ligne).Substring(InStr(segments(ligne), "5BPI") + 124 - 1 - 1, 12).Trim(), ""), "?", "") & " "
            If s.Trim <> "" Then
                s2.Value = 0
                s2.CSIOValue = s.Trim
                newrow("MontantTrans") = s2.Value
            End If

            newrow("Avertissement") = ""

            newrow("EnvoyerStatus") = "A_Envoyer"
            newrow("EnvoyerNbrFois") = "0"
            newrow("Fichier") = fl
            dt.Rows.Add(newrow)
        Next
        G_DBConnection.UpdateDataTableWithCommand(dt, True)

        ' Sorting descending returns the highest PKDownload in the table after the update. Nothing
        ' is returned when no transaction row was added.
        dt.DefaultView.Sort = "PKDownload DESC"
        If dt.Rows.Count > 0 Then
            Return Long.Parse(dt.DefaultView.Item(0)("PKDownload").ToString)
        Else
            Return Nothing
        End If
    End Function

End Module
