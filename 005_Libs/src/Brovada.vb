Imports System.IO
Imports BelmeRen

Public Class Brovada
#Region "Variables"
    ''' <summary>
    ''' Registry key read by Prepare, value name PATH_NEXISYS, which gives the full path of the
    ''' integration executable.
    ''' </summary>
    Private Const RegisteryKey = "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\Deltek\TOOLS"
    ''' <summary>
    ''' Fallback executable path, used when the registry value is missing or blank.
    ''' </summary>
    Private Const DefaultPath = "C:\Program Files\Brovada Technologies Inc\Nexisys Client\AppStart.exe"

#End Region
    ''' <summary>
    ''' Finds the policy for the given client file and policy number, writes an EDI file for it, and
    ''' returns two strings: the quoted executable path, then its argument line. It returns an empty
    ''' list when no Polices row matches, and Nothing when the executable is not found or the class
    ''' table has no row. It throws for a commercial ("C") class. Callers must tell Nothing apart
    ''' from an empty list.
    ''' </summary>
    Public Shared Function Prepare(ByVal ficheClientID As Long, ByVal numPol As Integer, ByVal codeEmployer As String, ByRef connexion As cConnectDatabase) As List(Of String)
        Dim listParam As New List(Of String)
        Dim sSql As String = "SELECT Polices.FKClient, Polices.PoliceNum, Polices.NoPolice, Classes.Classe, Cies.`Code`, Polices.FKFicheClient " &
                " FROM Polices JOIN Classes ON Polices.FKClasse = Classes.PKClasse INNER JOIN CieDetails ON Polices.FKCie = CieDetails.PKCieDetail" &
                " INNER JOIN Cies ON CieDetails.FKCie = Cies.PKCie WHERE (Polices.FKFicheClient = " & ficheClientID & " And Polices.PoliceNum = " & numPol & ")"

        ' Only the first matching row is used.
        Dim dt = connexion.GetDataTable(sSql, False)
        If dt.Rows.Count > 0 Then
            Dim dr = dt.Rows(0)

            ' Registry.GetValue returns the default path when the value name is absent, and
            ' Nothing when the key itself does not exist.
            Dim path = My.Computer.Registry.GetValue(RegisteryKey, "PATH_NEXISYS", DefaultPath)
            ' A Nothing or whitespace-only value also falls back to the default path.
            If path IsNot Nothing AndAlso path.ToString().Trim() <> "" Then
                path = path.ToString()
            Else
                path = DefaultPath
            End If
            ' The user is told, and Nothing is returned, so no EDI file is written.
            If Not System.IO.File.Exists(path) Then
                MsgBox("Programme d'intégration brovada non trouvé: " + path, MsgBoxStyle.OkOnly, "Configuration")
                Return Nothing
            End If
            If Not String.IsNullOrEmpty(path) Then
                ' This code names both output files and becomes FILENAMEPREFIX. ReadMSFTFile later
                ' takes it back from the start of a file name, so the two methods must agree on
                ' the "_" separator.
                Dim cpCode = mDeltek.GenerateCPCode(ficheClientID, numPol, codeEmployer)
                Dim baseFolder = mDeltek.g_FolderIntermediaireLocalApp & "Nexisys"
                ' The folder is created on first use.
                If Not IO.Directory.Exists(baseFolder) Then IO.Directory.CreateDirectory(baseFolder)

                Dim ediFilePath = baseFolder & "\" & cpCode & ".edi"
                Dim ediFlagFilePath = baseFolder & "\" & cpCode & ".MFST"

                ' Both files from an earlier run for the same code are removed, so that nothing
                ' from that run remains once this one starts.
                DeleteFileIfExist(ediFilePath)
                DeleteFileIfExist(ediFlagFilePath)

                Dim lineOfBusiness = "PER"
                Dim typePolice = String.Empty
                Dim strTypePolice = String.Empty
                Dim isAuto As Boolean = False
                ' "C" throws. Any class other than C, P or A leaves typePolice and strTypePolice
                ' empty, and that empty table name goes into the next query.
                If dr("Classe").ToString().ToUpper() = "C" Then
                    Throw New InvalidParameterException("The provided policy number refere to a commercial policy wich is not supported.")
                ElseIf dr("Classe").ToString().ToUpper() = "P" Then
                    typePolice = "HAB"
                    strTypePolice = "HabiProp"
                ElseIf dr("Classe").ToString().ToUpper() = "A" Then
                    typePolice = "AUTO"
                    strTypePolice = "AutoProp"
                    isAuto = True
                End If

                ' Rows with the larger actif value come first, then the highest DlSequence. For
                ' example, rows (actif 1, seq 3) and (actif 0, seq 5) give sequence 3.
                Dim dtPolice = connexion.GetDataTable("SELECT * FROM " & strTypePolice & " WHERE FKFicheClient = " & ficheClientID & " AND NoPolice = " & numPol & " ORDER BY actif DESC, DlSequence DESC", False)
                If dtPolice.Rows.Count > 0 Then
                    ' Integer.Parse throws when DlSequence is not an integer.
                    CreateEdi(ediFilePath, ficheClientID, Integer.Parse(dtPolice.Rows(0).Item("DlSequence").ToString()), numPol, isAuto)

                    ' The path is quoted because the default path contains spaces and must stay
                    ' one token.
                    listParam.Add("""" + path + """")

                    ' OUTDIR, MANIFEST and FILENAMEPREFIX all point into baseFolder. The manifest
                    ' path is the .MFST file that ReadMSFTFile reads later.
                    listParam.Add("-PLUGIN=INSURANCEPLUGIN -SOURCE=Deltek -EDI=""" + ediFilePath +
                                  """ -POLICYNUM=" + dr("NoPolice").ToString + " -CARRIER=" + dr("Code").ToString + " -LINEOFBUSINESS=" + lineOfBusiness + " -POLICYTYPE=" + typePolice +
                                  " -OUTDIR=""" + baseFolder + """ -MANIFEST=""" + ediFlagFilePath + """ -FILENAMEPREFIX=""" + cpCode + "_""")
                Else
                    listParam = Nothing
                End If
            End If
        End If

        Return listParam
    End Function

    Private Shared Sub DeleteFileIfExist(ByVal file As String)
        If System.IO.File.Exists(file) Then
            IO.File.Delete(file)
        End If
    End Sub

    ''' <summary>
    ''' Builds the EDI text with the auto or the habitation generator, always with transaction type
    ''' N, True and five empty strings. It writes the text to pathToFile, and StreamWriter replaces
    ''' any existing file.
    ''' </summary>
    Public Shared Sub CreateEdi(ByVal pathToFile As String, noFicheClient As Long, noSequece As Integer, noPolice As Integer, ByVal isAuto As Boolean)
        Dim ediContent = String.Empty

        If isAuto Then
            ediContent = ModuleUpload.GenererUploadAuto(noFicheClient, noPolice, noSequece, TypeTransaction.N, True, "", "", "", "", "")
        Else
            ediContent = ModuleUpload.GenererUploadHabi(noFicheClient, noPolice, noSequece, TypeTransaction.N, True, "", "", "", "", "")
        End If

        Using objWriter = New StreamWriter(pathToFile)
            objWriter.Write(ediContent)
            objWriter.Flush()
            objWriter.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Reads a manifest whose file name starts with a code from GenerateCPCode. For example,
    ''' "C:\out\K12_a.MFST" becomes "K12_a.MFST", then "K12_a", then "K12", which is passed to
    ''' ExtractFromCPCode. The file's lines are queued and then uploaded.
    ''' </summary>
    Public Sub ReadMSFTFile(ByVal filePath As String, ByRef connexion As cConnectDatabase)
        Dim ficheClientId As String = String.Empty
        Dim policeNum As String = String.Empty
        Dim typePolice As String = String.Empty
        Dim sqlQuery As String = " "
        Dim dt As DataTable
        Dim listTemp = filePath.Split("\").ToList()
        Dim result = listTemp(listTemp.Count - 1)
        Dim listTemp2 = result.Split(".").ToList()
        Dim listTemp3 = listTemp2(0).Split("_").ToList()
        mDeltek.ExtractFromCPCode(listTemp3(0), ficheClientId, policeNum, typePolice)

        Dim ficheClientValue As Long
        Dim policeNumValue As Long
        ' NumberStyles.None accepts digits only, with no sign, spaces or separators. Anything else
        ' ends the method silently.
        If Not Long.TryParse(ficheClientId, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, ficheClientValue) OrElse
           Not Long.TryParse(policeNum, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, policeNumValue) Then
            Return
        End If
        ' Only the parsed numbers go into the query, in normalized form; "007" becomes "7".
        ficheClientId = ficheClientValue.ToString(Globalization.CultureInfo.InvariantCulture)
        policeNum = policeNumValue.ToString(Globalization.CultureInfo.InvariantCulture)

        sqlQuery = "SELECT * FROM Polices WHERE FKFicheClient = " & ficheClientId & " AND PoliceNum = " & policeNum
        dt = connexion.GetDataTable(sqlQuery, False)

        ' Nothing is queued when no policy matches.
        If dt.Rows.Count > 0 Then
            PushInQueud(connexion, filePath, policeNum, dt.Rows(0))
            InsertPushToDatabase(connexion)
        End If
    End Sub

    ''' <summary>
    ''' Passed to SaveFileToBD as its callback; it does nothing with the argument.
    ''' </summary>
    Private Sub StatusUpload(ByVal Args As Object)
    End Sub

    ''' <summary>
    ''' Each non-empty, trimmed manifest line is taken as a file path and inserted into FileToUpload
    ''' with status ToBeUploaded. The destination is FilesSansPapier, with the client and branch
    ''' taken from the Polices row.
    ''' </summary>
    Private Sub PushInQueud(ByVal connexion As cConnectDatabase, ByVal filePath As String, ByVal policyNum As String, ByVal currentPolice As DataRow)
        Dim key As Integer
        Dim line As String = String.Empty
        Dim dico As Dictionary(Of String, String)

        Using objReader As StreamReader = New StreamReader(filePath)
            line = String.Empty

            'Ajout des ID des fichiers supprimés
            While Not objReader.EndOfStream
                line = objReader.ReadLine().Trim()
                If line = String.Empty Then Continue While

                ' The key is one more than the current maximum. It is read again for each line so
                ' that it follows the row inserted just before.
                key = Integer.Parse(connexion.GetDataScalar("SELECT MAX(PKFileToUpload) FROM FileToUpload;", -1).ToString()) + 1
                dico = New Dictionary(Of String, String)
                dico.Add("PKFileToUpload", key.ToString())
                dico.Add("Path", line)
                dico.Add("TableDestinataire", "FilesSansPapier")
                dico.Add("FKCabinet", "1")

                dico.Add("FKFicheClient", currentPolice("FKFicheClient").ToString())
                ' When called from ReadMSFTFile, policyNum is a parsed number, so this branch is
                ' the one taken. ExtraData is a SET fragment that InsertPushToDatabase later adds
                ' to an UPDATE.
                If Not StringExtension.IsNullOrEmpty(policyNum) Then
                    dico.Add("ExtraData", "FKPolice = " & policyNum & ", Assigned = 'FKPolice'")
                Else
                    dico.Add("ExtraData", "Assign = 'FKFicheClient'")
                End If
                dico.Add("FKSuccursale", currentPolice("FKSuccursales").ToString())
                dico.Add("Uploader", "1")
                dico.Add("FileIDOriginal", "-1")
                ' The extension includes its dot, for example ".pdf".
                dico.Add("FileType", IO.Path.GetExtension(line))
                dico.Add("Life", "-1")
                dico.Add("Status", "ToBeUploaded")
                mDeltek.G_DBConnection.Insert("FileToUpload", dico)
            End While
        End Using
    End Sub
    ''' <summary>
    ''' Uploads every FileToUpload row with status ToBeUploaded, including rows queued by other
    ''' manifests. It then deletes the rows that uploaded.
    ''' </summary>
    Private Sub InsertPushToDatabase(ByRef connexion As cConnectDatabase)
        Dim p As DataRowView
        Dim result = 0
        Dim dt As cEvrorenDataTable = connexion.GetDataTable("Select * From  `FileToUpload` where Status = 'ToBeUploaded'", False)
        ' Setting a row's Status removes it from this filtered view, so index 0 is always the next
        ' pending row. The loop ends only because both branches change Status.
        dt.DefaultView.RowFilter = "Status = 'ToBeUploaded'"
        Dim totalFile As Integer = dt.DefaultView.Count
        While dt.DefaultView.Count > 0
            p = dt.DefaultView(0)
            p("Status") = "Uploading"
            ' A result of -2 means a zero-size file. Any other value is used as the PKFile of the
            ' new row in the destination table.
            result = mDeltek.G_DBConnection.SaveFileToBD(p("Path").ToString(), p("TableDestinataire").ToString(), p("FKCabinet").ToString(), p("FKSuccursale").ToString(), p("FKFicheClient").ToString(), p("FileIDOriginal").ToString(), AddressOf StatusUpload, p("FileType").ToString(), CInt(p("Uploader")), CInt(p("Life")), mDeltek.g_UploadChunk, mDeltek.g_UploadTick, "0", Date.MinValue)

            If result = -2 Then
                p("Status") = "Error"
                p("Note") = "Cant upload file whit 0K size"
                mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE `FileToUpload` SET Status = 'Error', Note = 'Cant upload file whit 0K size' WHERE PKFileToUpload = " & p("PKFileToUpload").ToString())
            Else
                p("Status") = "Uploaded"
                mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE FileToUpload SET Status = 'Uploaded' WHERE PKFileToUpload = " & p("PKFileToUpload").ToString())

                mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE " & p("TableDestinataire").ToString() & " SET FilesDate = NOW() WHERE PKFile = " & result)

                If p("ExtraData").ToString().Trim() <> "" Then
                    ' For example, ExtraData "FKPolice = 42, Assigned = 'FKPolice'" gives "UPDATE
                    ' FilesSansPapier SET FKPolice = 42, Assigned = 'FKPolice' WHERE PKFile =
                    ' <result>".
                    mDeltek.G_DBConnection.ExecuteNonQueryDistant("UPDATE " & p("TableDestinataire").ToString() & " SET " & p("ExtraData").ToString() & " WHERE PKFile = " & result)
                End If
            End If
        End While

        Dim dateTraitement As Date = Now.Year.ToString() + "-" + Now.Month.ToString("00") + "-" + Now.Day.ToString("00") + " " + Now.Hour.ToString() + ":" + Now.Minute.ToString() + ":" + Now.Second.ToString() + "." + Now.Millisecond.ToString()
        ' Rows marked Error stay in the table together with their Note.
        mDeltek.G_DBConnection.ExecuteNonQueryDistant("Delete from `FileToUpload` where Status = 'Uploaded'")
    End Sub
End Class
