' Sends click-to-call, click-to-listen, recording upload and recording download requests to a
' phone server chosen per branch (FKSucc), and logs each attempt. Public entry points pick a
' provider from the licence flags: HasAccessToMCJ first, then HasAccessToFoneco, otherwise the
' B2B2CUrl path. They build the URL and credentials from the branch's Succursales row through the
' private Get helpers. Form posts go through HttpB2B2c.Post and file uploads through FormUpload.
' Most paths end in SaveCallDone, which records the endpoint, the sent fields and the reply text.
' SaveCallToBD chains a download with storing the file in FilesSansPapier and retiring the older
' row.
Imports System.IO
Imports System.Net
Imports System.Text
Imports BelmeRen
Imports BelmeRen.mEvroren

Public Module B2B2CConnect

    ''' <summary>
    ''' Logs one request as a row in B2B2CActionDone. Extra holds the sent fields as text lines and
    ''' MessageExtra holds the server reply or error text. The Foneco callers write key: **** here
    ''' instead of the key itself.
    ''' </summary>
    Private Sub SaveCallDone(Poste As String, URL As String, Extra As String, Message As String)
        Dim t As New Dictionary(Of String, String)
        t.Add("Poste", Poste)
        t.Add("URL", URL)
        t.Add("Extra", Extra)
        t.Add("MessageExtra", Message)
        G_DBConnection.Insert("B2B2CActionDone", t)
    End Sub

    Public Function B2B2cGetRecordingFileName(UniqueID As String) As String
        ' Backslashes and single quotes are doubled before the ID goes into the quoted literal.
        ' Only rows with a non-empty RecordingFile count, and the highest PKB2B2C wins, so the
        ' newest recorded file for that call is returned.
        Dim sql = "SELECT RecordingFile FROM B2B2C  WHERE `UniqueID` = '" & UniqueID.Replace("\", "\\").Replace("'", "''") &
            "' AND IFNULL(RecordingFile,'')<>'' ORDER BY PKB2B2C DESC LIMIT 1;"

        Return G_DBConnection.GetDataScalar(sql, "").ToString().Trim()
    End Function

    Public Sub B2B2cClickToCall(ByVal NoTel As String, ByVal Poste As String, ByVal FKSucc As Integer, ByVal IDName As String)
        ' The MCJ flag is checked first, so a licence with both flags always goes to
        ' MJCClickToCall. The code below runs only when neither flag is set.
        If g_Licence.HasAccessToMCJ Then
            MJCClickToCall(NoTel, Poste, FKSucc, IDName)
            Return
        End If

        If g_Licence.HasAccessToFoneco Then
            FonecoClickToCall(NoTel, Poste, FKSucc, IDName)
            Return
        End If

        Dim cred As NetworkCredential = GetCreds(FKSucc)
        ' B2B2CUrl is a format string whose {0} receives the branch's B2B2CAddressIP. The default
        ' pattern uses that value as a subdomain. A custom setting without {0} simply drops the
        ' address.
        Dim url As String = String.Format(g_Settings.ValueOr("B2B2CUrl", "https://{0}.vpbx.b2b2c.ca"), GetB2B2CAdress(FKSucc)) & "/ci/click2Call.php"
        ' Every non-digit is removed, for example "(555) 123-4567" becomes "5551234567".
        Dim NewNoTel As String = System.Text.RegularExpressions.Regex.Replace(NoTel, "[^0-9]", "")
        Dim par As New System.Collections.Specialized.NameValueCollection()
        par.Add("Number", NewNoTel)
        par.Add("Extension", Poste)
        ' Left caps the caller-name field at 20 characters including the 5-character "C2C: "
        ' prefix, so at most 15 characters of IDName are sent.
        par.Add("CName", Left("C2C: " & IDName, 20))
        Dim reply() As Byte = HttpB2B2c.Post(url, par, cred)
        ' The reply is decoded as UTF-8 for the log. Because Post returns error text as bytes, a
        ' failed request is logged here instead of throwing.
        SaveCallDone(Poste, url, "Number: " & NewNoTel & vbCrLf & "Extension: " & Poste & vbCrLf & "CName: " & Left("C2C: " & IDName, 20), System.Text.Encoding.UTF8.GetString(reply))
    End Sub

    Public Sub B2B2CGetMissingDay(ByVal FKSucc As Integer, ByVal DateStart As Date, ByVal DateEnd As Date)
        Dim cred As NetworkCredential = GetCreds(FKSucc)
        Dim url As String = String.Format(g_Settings.ValueOr("B2B2CUrl", "https://{0}.vpbx.b2b2c.ca"), GetB2B2CAdress(FKSucc)) & "/ci/sendCDR.php"
        Dim par As New System.Collections.Specialized.NameValueCollection()
        par.Add("Debut", DateStart.ToMysqlDateString)
        ' The end date is moved one day forward so the whole last day is covered: a single day D
        ' sends Debut as D and Fin as D+1.
        par.Add("Fin", DateEnd.AddDays(1).ToMysqlDateString)
        Dim DNLD() As Byte = HttpB2B2c.Post(url, par, cred)
    End Sub

    Public Sub MJCClickToCall(ByVal NoTel As String, ByVal Poste As String, ByVal FKSucc As Integer, ByVal IDName As String)
        ' No HTTP credentials are sent on this path; authentication travels in the secret form
        ' field instead.
        Dim cred As NetworkCredential = Nothing
        ' On this path B2B2CAddressIP is used as the whole base address, not as a subdomain inside
        ' a pattern.
        Dim url As String = GetB2B2CAdress(FKSucc) & "/clicktodial.php"
        Dim NewNoTel As String = System.Text.RegularExpressions.Regex.Replace(NoTel, "[^0-9]", "")
        Dim par As New System.Collections.Specialized.NameValueCollection()
        par.Add("number", NewNoTel)
        par.Add("user", Poste)
        ' The secret comes from B2B2CPwd, and the log line below leaves it out.
        par.Add("secret", GetMCJSecret(FKSucc))
        par.Add("name", Left("C2C: " & IDName, 20))
        Dim reply() As Byte = HttpB2B2c.Post(url, par, cred)
        SaveCallDone(Poste, url, "number: " & NewNoTel & vbCrLf & "user: " & Poste & vbCrLf & "name: " & Left("C2C: " & IDName, 20), System.Text.Encoding.UTF8.GetString(reply))
    End Sub

    Public Sub FonecoClickToCall(ByVal NoTel As String, ByVal Poste As String, ByVal FKSucc As Integer, ByVal IDName As String)
        Dim str_URL As String = g_Settings.ValueOr("FonecoUrl", "https://api.konexim.net") & "/v2/click2dial.php"
        ' Unlike the other providers, the number is normalised by FormatedSMSNumber rather than by
        ' stripping non-digits.
        Dim NewNoTel As String = NoTel.FormatedSMSNumber()
        ' The parameters go in the query string of a GET through getWebRequest, not as a form
        ' post.
        Dim reply As String = getWebRequest(str_URL & "?number=" & NewNoTel &
                                          "&user=" & Poste &
                                          "&key=" & GetFonecoKey(FKSucc))

        ' Only the base URL is logged and the key is masked, so the key does not reach
        ' B2B2CActionDone.
        SaveCallDone(Poste, str_URL, "GET: number: " & NewNoTel & vbCrLf & "user: " & Poste & vbCrLf & "key: ****", reply)
    End Sub

    ''' <summary>
    ''' Returns the response body as text. On failure it returns the error response body, or the
    ''' exception text when there is no response, so callers always get a string to log. A
    ''' WebException also shows a message box first.
    ''' </summary>
    Private Function getWebRequest(ByVal sDemande As String) As String
        Dim response As HttpWebResponse
        Dim dataStream As Stream
        Dim responseReader As StreamReader
        Dim responseFromServer As String
        Dim OldSecurity = System.Net.ServicePointManager.SecurityProtocol
        ' TLS 1.1 and 1.2 are OR-ed into the existing setting, which keeps whatever was already
        ' enabled. This setting is process-wide and affects later requests too.
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 Or OldSecurity
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(sDemande), HttpWebRequest)

            request.ContentType = "application/x-www-form-urlencoded"
            request.Method = "GET"
            response = CType(request.GetResponse(), HttpWebResponse)

            Using response
                dataStream = response.GetResponseStream()
                responseReader = New StreamReader(dataStream)
                responseFromServer = responseReader.ReadToEnd()
                responseReader.Close()
            End Using
            Return responseFromServer
        Catch webEx As WebException
            MsgBox("Error: " & webEx.ToString())
            If webEx.Response Is Nothing Then Return webEx.ToString()
            ' The error response is disposed after its body has been read.
            Using webEx.Response
                responseReader = New StreamReader(webEx.Response.GetResponseStream())
                Return responseReader.ReadToEnd()
            End Using
        Catch ex As Exception
            Return ex.ToString()
        End Try
    End Function

    Public Sub B2B2cClickListen(ByVal UniqueID As String, ByVal RecordingFile As String, ByVal Poste As String, ByVal FKSucc As Integer)
        ' The provider order is the same as in B2B2cClickToCall: MCJ first, then Foneco, then the
        ' default path.
        If g_Licence.HasAccessToMCJ Then
            MCJClickListen(UniqueID, RecordingFile, Poste, FKSucc)
            Return
        End If

        If g_Licence.HasAccessToFoneco Then
            FonecoClickListen(UniqueID, RecordingFile, Poste, FKSucc)
            Return
        End If

        Dim cred As NetworkCredential = GetCreds(FKSucc)
        Dim url As String = String.Format(g_Settings.ValueOr("B2B2CUrl", "https://{0}.vpbx.b2b2c.ca"), GetB2B2CAdress(FKSucc)) & "/ci/click2Listen.php"

        Dim par As New System.Collections.Specialized.NameValueCollection()
        ' The default path identifies the recording by UniqueID only; RecordingFile is not sent.
        par.Add("UniqueID", UniqueID)
        par.Add("Extension", Poste)
        Dim reply() As Byte = HttpB2B2c.Post(url, par, cred)
        SaveCallDone(Poste, url, "UniqueID: " & UniqueID & vbCrLf & "Extension: " & Poste, System.Text.Encoding.UTF8.GetString(reply))
    End Sub

    Public Sub MCJClickListen(ByVal UniqueID As String, ByVal RecordingFile As String, ByVal Poste As String, ByVal FKSucc As Integer)
        Dim cred As NetworkCredential = Nothing
        Dim url As String = GetB2B2CAdress(FKSucc) & "/clicktolisten.php"

        Dim par As System.Collections.Specialized.NameValueCollection

        ' A non-empty RecordingFile takes precedence and the server is asked for that file.
        ' Otherwise the call is requested by uniqueid. Both forms send secret and user.
        If RecordingFile.ToString.Length > 0 Then
            Dim n As New System.Collections.Specialized.NameValueCollection()
            n.Add("RecordingFile", RecordingFile)
            n.Add("secret", GetMCJSecret(FKSucc))
            n.Add("user", Poste)
            par = n
        Else
            Dim n As New System.Collections.Specialized.NameValueCollection()
            n.Add("uniqueid", UniqueID)
            n.Add("secret", GetMCJSecret(FKSucc))
            n.Add("user", Poste)
            par = n
        End If

        Dim reply() As Byte = HttpB2B2c.Post(url, par, cred)
        ' Both identifiers are logged, whichever one was actually sent.
        SaveCallDone(Poste, url, "uniqueid: " & UniqueID & vbCrLf & "RecordingFile: " & RecordingFile & vbCrLf & "user: " & Poste, System.Text.Encoding.UTF8.GetString(reply))
    End Sub

    Public Sub FonecoClickListen(ByVal UniqueID As String, ByVal RecordingFile As String, ByVal Poste As String, ByVal FKSucc As Integer)
        Dim cred As NetworkCredential = GetCreds(FKSucc)
        Dim url As String = g_Settings.ValueOr("FonecoUrl", "https://api.konexim.net") & "/v2/playrecording.php"

        Dim par As New System.Collections.Specialized.NameValueCollection()
        ' The call id and key go as form fields and no credentials are passed to Post;
        ' RecordingFile appears only in the log.
        par.Add("calluid", UniqueID)
        par.Add("user", Poste)
        par.Add("key", GetFonecoKey(FKSucc))
        Dim reply() As Byte = HttpB2B2c.Post(url, par, Nothing)
        SaveCallDone(Poste, url, "calluid: " & UniqueID & vbCrLf & "RecordingFile: " & RecordingFile & vbCrLf & "key: ****" & vbCrLf & "user: " & Poste, System.Text.Encoding.UTF8.GetString(reply))
    End Sub

    Public Sub B2B2cUploadListen(ByVal RecordingFile As String, ByVal Poste As String, ByVal FKSucc As Integer)
        ' With the Foneco licence the upload is skipped and no log row is written.
        If g_Licence.HasAccessToFoneco Then
            Return
        End If

        Dim cred As NetworkCredential = GetCreds(FKSucc)
        Dim url As String = String.Format(g_Settings.ValueOr("B2B2CUrl", "https://{0}.vpbx.b2b2c.ca"), GetB2B2CAdress(FKSucc)) & "/ci/click2Listen.php"

        Dim file As FileInfo = New FileInfo(RecordingFile)
        Dim fs As FileStream = New FileStream(RecordingFile, FileMode.Open, FileAccess.Read)
        ' VB array bounds are upper indices, so Length-1 gives exactly Length bytes. A single Read
        ' call is made for the whole length.
        Dim data(CInt(fs.Length - 1)) As Byte
        fs.Read(data, 0, data.Length)
        fs.Close()

        Dim postParameters As New Dictionary(Of String, Object)
        postParameters.Add("Extension", Poste)
        ' The part carries the file's own name, and its type is always audio/wav whatever the
        ' extension.
        postParameters.Add("RecordingFile", New FormUpload.FileParameter(data, file.Name, "audio/wav"))
        ' The credential's user name doubles as the User-Agent header, and the same credential is
        ' also set on the request.
        Dim rq As Net.HttpWebResponse = FormUpload.MultipartFormDataPost(url, cred.UserName, postParameters, cred)

        Dim s As IO.StreamReader = New IO.StreamReader(rq.GetResponseStream())
        Dim retour As String = s.ReadToEnd()
        rq.Close()

        SaveCallDone(Poste, url, "UploadToListen RecordFile", retour)
    End Sub

    ''' <summary>
    ''' Uploads a recording from memory. ToArray sends the stream's whole content regardless of its
    ''' Position, under the name temp plus the extension.
    ''' </summary>
    Public Sub B2B2cUploadListen(ByRef memStr As MemoryStream, ByVal ext As String, ByVal Poste As String, ByVal FKSucc As Integer)
        If g_Licence.HasAccessToFoneco Then
            Return
        End If

        Dim cred As NetworkCredential = GetCreds(FKSucc)
        Dim url As String = String.Format(g_Settings.ValueOr("B2B2CUrl", "https://{0}.vpbx.b2b2c.ca"), GetB2B2CAdress(FKSucc)) & "/ci/click2Listen.php"

        ' For example "wav" becomes ".wav", while ".wav" is kept as is.
        If Not ext.StartsWith(".") Then ext = "." & ext

        Dim postParameters As New Dictionary(Of String, Object)
        postParameters.Add("Extension", Poste)
        postParameters.Add("RecordingFile", New FormUpload.FileParameter(memStr.ToArray, "temp" & ext, "audio/wav"))

        Dim rq As Net.HttpWebResponse = FormUpload.MultipartFormDataPost(url, cred.UserName, postParameters, cred)

        Dim s As IO.StreamReader = New IO.StreamReader(rq.GetResponseStream())
        Dim retour As String = s.ReadToEnd()
        rq.Close()

        SaveCallDone(Poste, url, "UploadToListen MemStream", retour)
    End Sub

    ''' <summary>
    ''' Downloads a recording to a new file and returns its path. It returns "" when the request
    ''' fails, when the server answers with one of the two no-recording texts, or when the saved
    ''' file is 200 bytes or less.
    ''' </summary>
    Public Function B2B2cClickDownload(ByVal UniqueID As String, ByVal RecordingFile As String, ByVal Poste As String, ByVal FKSucc As Integer, Optional ByVal Path As String = "") As String
        Dim cred As NetworkCredential = GetCreds(FKSucc)
        Dim url As String = String.Format(g_Settings.ValueOr("B2B2CUrl", "https://{0}.vpbx.b2b2c.ca"), GetB2B2CAdress(FKSucc)) & "/ci/click2Download.php"

        Dim par As New System.Collections.Specialized.NameValueCollection()
        par.Add("UniqueID", UniqueID)

        Dim ext_file As String = ".WAV"
        ' For Foneco, the key and call id move into the URL query, the form is emptied, no
        ' credentials are sent and the file is saved as .mp3 instead of .WAV.
        If g_Licence.HasAccessToFoneco Then
            cred = Nothing
            url = g_Settings.ValueOr("FonecoUrl", "https://api.konexim.net") & "/v2/getrecording.php?key=" & GetFonecoKey(FKSucc) & "&calluid=" & UniqueID
            par = New System.Collections.Specialized.NameValueCollection()
            ext_file = ".mp3"
        End If

        Dim reply() As Byte
        Try
            ' With throwErrors set to True, Post rethrows. A failure is then caught here, logged
            ' and turned into "" instead of being saved as a file of error text.
            reply = HttpB2B2c.Post(url, par, cred, True)
        Catch ex As Exception
            ' Splitting on ? drops the query string, which keeps the Foneco key out of the log.
            SaveCallDone(Poste, url.Split("?"c)(0), "UniqueID: " & UniqueID, ex.Message)
            Return ""
        End Try

        If Path.IsNullOrEmpty() Then Path = g_FolderIntermediaireTemp
        Dim newfilename = GetNextFileName(Path, RecordingFile, ext_file, True, False)

        Dim fs As FileStream = New FileStream(newfilename, FileMode.Create, FileAccess.Write)
        Dim b As Byte
        ' The reply is written even when it is an error message; the checks below clear such
        ' results afterwards.
        For Each b In reply
            fs.WriteByte(b)
        Next b
        fs.Close()

        ' Only replies under 500 bytes are decoded and searched for the two no-recording texts. A
        ' match deletes the file and clears the name.
        If reply.Length < 500 Then
            Dim Retour As String = System.Text.Encoding.UTF8.GetString(reply)
            If Retour.Contains("Fichier d'enregistrement introuvable") Or Retour.Contains("Aucun enregistrement disponible") Then
                File.Delete(newfilename)
                newfilename = ""
            End If
        End If

        ' File.Exists("") is false, so a name cleared above stays empty. Otherwise a file of 200
        ' bytes or fewer is treated as no recording, although it stays on disk.
        If Not File.Exists(newfilename) OrElse FileLen(newfilename) <= 200 Then newfilename = ""

        ' The message logged is the resulting path, or empty when nothing usable was saved.
        SaveCallDone(Poste, url.Split("?"c)(0), "UniqueID: " & UniqueID, newfilename)

        Return newfilename
    End Function

    ''' <summary>
    ''' Returns the branch's B2B2CAddressIP. The default path uses it inside the B2B2CUrl pattern
    ''' and the MCJ path uses it as the full base address.
    ''' </summary>
    Private Function GetB2B2CAdress(ByRef FKSucc As Integer) As String
        Dim sqlsite As String = "SELECT B2B2CAddressIP FROM Succursales WHERE ID = " & FKSucc
        Return G_DBConnection.GetDataScalar(sqlsite).ToString()
    End Function

    ''' <summary>
    ''' GetFonecoKey and GetMCJSecret both read B2B2CPwd, the same column GetCreds uses as the HTTP
    ''' password.
    ''' </summary>
    Private Function GetFonecoKey(ByRef FKSucc As Integer) As String
        Dim sql = "SELECT B2B2CPwd FROM Succursales WHERE ID = " & FKSucc
        Return G_DBConnection.GetDataScalar(sql).ToString()
    End Function

    Private Function GetMCJSecret(ByRef FKSucc As Integer) As String
        Dim sql = "SELECT B2B2CPwd FROM Succursales WHERE ID = " & FKSucc
        Return G_DBConnection.GetDataScalar(sql).ToString()
    End Function

    Private Function GetCreds(ByRef FKSucc As Integer) As NetworkCredential
        Dim sql = "SELECT B2B2CUser, B2B2CPwd FROM Succursales WHERE ID = " & FKSucc
        Dim dt As DataTable = G_DBConnection.GetDataTable(sql, False)

        ' Only the first row is read. A branch ID with no Succursales row leaves the table empty,
        ' and Rows(0) then throws.
        Return New NetworkCredential(dt.Rows(0)("B2B2CUser").ToString, dt.Rows(0)("B2B2CPwd").ToString)
    End Function

    ''' <summary>
    ''' Replaces an existing FilesSansPapier entry (inforow) with a freshly downloaded recording. It
    ''' downloads the file, stores it, copies the links and description from the old row to the new
    ''' one, and then marks the old row deleted. It returns False and changes nothing when no file
    ''' was downloaded.
    ''' </summary>
    Public Function SaveCallToBD(ByRef UniqueID As String, ByRef inforow As DataRow, ByRef Poste As Integer, ByRef UserID As Integer, ByRef FKSuccursale As Integer) As Boolean
        Dim FileName As String = B2B2cClickDownload(UniqueID, inforow("FileName").ToString, Poste.ToString, FKSuccursale)
        If Not FileName.IsNullOrEmpty Then
            ' The extension passed is the text after the last dot of the saved name, for example
            ' abc.WAV gives WAV. The [empty] no-op is passed as the callback.
            Dim PKFile As Integer = G_DBConnection.SaveFileToBD(FileName, "FilesSansPapier", "1", FKSuccursale.ToString, "0", "0", AddressOf [empty],
                                                              FileName.Split({"."}, StringSplitOptions.None).Last, UserID, -1, g_UploadChunk, g_UploadTick, "0", Date.MinValue)
            Dim t As New Dictionary(Of String, String)
            t.Add("FKFicheClient", inforow("FKFicheClient").ToString)
            t.Add("FKPolice", inforow("FKPolice").ToString)
            t.Add("B2B2CUniqueId", UniqueID)
            t.Add("Desc", inforow("Desc").ToString)
            t.Add("Assigned", inforow("Assigned").ToString)
            ' Ordre is copied only when OrdreListe is not DBNull; otherwise the new row's Ordre is
            ' left untouched.
            If Not IsDBNull(inforow("OrdreListe")) Then
                t.Add("Ordre", inforow("OrdreListe").ToString)
            End If
            ' The new row is addressed by the PKFile that SaveFileToBD returned.
            G_DBConnection.Update("FilesSansPapier", t, "PKFile = " & PKFile, False)

            Dim fileval As Integer = CInt(inforow("PKFile"))
            ' The old row is soft-deleted by its own PKFile, through ExecuteNonQueryDistant rather
            ' than Update.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE FilesSansPapier SET Deleted = TRUE WHERE PKFile = " & fileval)

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' No-op callback handed to SaveFileToBD.
    ''' </summary>
    Private Sub [empty](arg As Object)

    End Sub

    ''' <summary>
    ''' An instance only starts a one-second timer and holds connection, extension and employee
    ''' values. The rest of this module calls only the shared Post.
    ''' </summary>
    Public NotInheritable Class HttpB2B2c
        Implements IDisposable

        ''' <summary>
        ''' The timer's interval is set to 1000 ms and it is started in the constructor; Dispose
        ''' disposes it.
        ''' </summary>
        Private WithEvents m_tmr As New System.Timers.Timer

        Private m_Conn As String
        Private m_LastDate As Date = Now
        Private m_NoPoste As String = "0"
        Private m_user As cEmployee

        Public Sub New(connString As String, noPoste As String, user As cEmployee)
            m_NoPoste = noPoste
            m_user = user
            m_Conn = connString
            m_tmr.Interval = 1000
            m_tmr.Start()
        End Sub

        Public Sub openSearchForm()
            threadToFront()
        End Sub

        Private Sub threadToFront()
        End Sub

        <System.Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
        Private Shared Function FindWindow(lpClassName As String, lpWindowName As String) As IntPtr
        End Function

        <System.Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
        Private Shared Function SetForegroundWindow(hWnd As IntPtr) As Long
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_tmr.Dispose()
        End Sub

        ''' <summary>
        ''' Errors are turned into UTF-8 text bytes instead of being thrown, unless throwErrors is
        ''' set. Every other caller therefore gets an array to decode and log, whether the call
        ''' worked or not.
        ''' </summary>
        Public Shared Function Post(uri As String, pairs As System.Collections.Specialized.NameValueCollection, cred As NetworkCredential, Optional throwErrors As Boolean = False) As [Byte]()
            ' The old protocol set is saved so that the success path and the rethrow path can
            ' restore it after the request.
            Dim OldSecurity = System.Net.ServicePointManager.SecurityProtocol
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 Or OldSecurity

            Dim response() As [Byte] = Nothing
            Try
                Using client As WebClient = New WebClient()
                    client.Credentials = cred
                    response = client.UploadValues(uri, pairs)
                End Using
                System.Net.ServicePointManager.SecurityProtocol = OldSecurity

            Catch ex As Exception When throwErrors
                System.Net.ServicePointManager.SecurityProtocol = OldSecurity
                Throw
            Catch ex As WebException
                ' An HTTP error that has a body yields the status message followed by the server's
                ' body, as UTF-8 bytes.
                If ex.Response IsNot Nothing Then
                    Using errResponse As WebResponse = ex.Response
                        Dim resp As IO.StreamReader = New IO.StreamReader(errResponse.GetResponseStream())
                        Dim rep As String = resp.ReadToEnd()
                        resp.Close()
                        response = Encoding.UTF8.GetBytes(ex.Message & vbCrLf & rep)
                    End Using
                Else
                    response = Encoding.UTF8.GetBytes(ex.ToString)
                End If
            Catch ex As Exception
                response = Encoding.UTF8.GetBytes(ex.Message)
            End Try

            Return response
        End Function

    End Class

    ''' <summary>
    ''' Builds a multipart/form-data body in memory, posts it, and returns the raw HttpWebResponse
    ''' for the caller to read and close. The private constructor leaves only the shared members
    ''' usable.
    ''' </summary>
    Public NotInheritable Class FormUpload

        Private Shared ReadOnly m_Encoding As Encoding = System.Text.Encoding.UTF8

        Private Sub New()
        End Sub

        Public Shared Function MultipartFormDataPost(ByVal postUrl As String, ByVal userAgent As String, ByVal postParameters As Dictionary(Of String, Object), ByVal cred As NetworkCredential) As HttpWebResponse
            ' A new GUID in N format, 32 hex digits with no dashes, follows ten dashes to form the
            ' boundary, which makes a clash with file bytes unlikely.
            Dim formDataBoundary As String = String.Format("----------{0:N}", Guid.NewGuid())
            Dim contentType As String = Convert.ToString("multipart/form-data; boundary=") & formDataBoundary
            Dim formData As Byte() = GetMultipartFormData(postParameters, formDataBoundary)

            Return PostForm(postUrl, userAgent, contentType, formData, cred)
        End Function


        Private Shared Function PostForm(ByVal postUrl As String, ByVal userAgent As String, ByVal contentType As String, ByVal formData As Byte(), ByVal cred As NetworkCredential) As HttpWebResponse

            Dim request As HttpWebRequest = TryCast(WebRequest.Create(postUrl), HttpWebRequest)

            If request Is Nothing Then
                ' WebRequest.Create returns a non-HTTP request for other schemes such as ftp or
                ' file, so those are rejected here.
                Throw New NullReferenceException("request is not a http request")
            End If

            ' Set up the request properties.
            request.Method = "POST"
            request.ContentType = contentType
            request.UserAgent = userAgent
            ' A new, empty cookie container is created for each request, so no cookies are shared
            ' between calls.
            request.CookieContainer = New CookieContainer()
            ' ContentLength is set to the full body length before GetRequestStream, and the body
            ' is then written in one go.
            request.ContentLength = formData.Length
            request.Credentials = cred

            ' Send the form data to the request.
            Using requestStream As Stream = request.GetRequestStream()
                requestStream.Write(formData, 0, formData.Length)
                requestStream.Close()
            End Using

            ' GetResponse throws a WebException on an HTTP error status instead of returning, and
            ' TryCast yields Nothing for a non-HTTP response.
            Return TryCast(request.GetResponse(), HttpWebResponse)
        End Function

        ''' <summary>
        ''' Each part starts with --boundary. A CRLF is written before every part except the first,
        ''' and the body ends with CRLF--boundary--CRLF. With two parameters the layout is: part 1,
        ''' CRLF, part 2, footer.
        ''' </summary>
        Private Shared Function GetMultipartFormData(ByVal postParameters As Dictionary(Of String, Object), ByVal boundary As String) As Byte()
            Dim formDataStream As Stream = New MemoryStream()
            Dim needsCLRF As Boolean = False

            For Each param As KeyValuePair(Of String, Object) In postParameters

                ' Add a CRLF to allow multiple parameters to be added.
                ' Skip it on the first parameter, add it to subsequent parameters.
                If needsCLRF Then
                    formDataStream.Write(m_Encoding.GetBytes(vbCrLf), 0, m_Encoding.GetByteCount(vbCrLf))
                End If

                needsCLRF = True

                If TypeOf param.Value Is FormUpload.FileParameter Then
                    Dim fileToUpload As FormUpload.FileParameter = CType(param.Value, FormUpload.FileParameter)

                    ' Add just the first part of this param, since we will write the file data directly to the Stream
                    Dim header As String = String.Format("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""; filename=""{2}""" & vbCrLf & "Content-Type: {3}" & vbCrLf & vbCrLf, boundary, param.Key, If(fileToUpload.FileName, param.Key), If(fileToUpload.ContentType, "application/octet-stream"))

                    formDataStream.Write(m_Encoding.GetBytes(header), 0, m_Encoding.GetByteCount(header))

                    ' Write the file data directly to the Stream, rather than serializing it to a string.
                    formDataStream.Write(fileToUpload.File, 0, fileToUpload.File.Length)
                Else
                    ' Non-file values go through String.Format, so any object is written as its
                    ' text form.
                    Dim postData As String = String.Format("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""" & vbCrLf & vbCrLf & "{2}", boundary, param.Key, param.Value)
                    formDataStream.Write(m_Encoding.GetBytes(postData), 0, m_Encoding.GetByteCount(postData))
                End If
            Next param

            ' Add the end of the request.  Start with a newline
            Dim footer As String = Convert.ToString(vbCrLf & "--") & boundary & "--" & vbCrLf
            formDataStream.Write(m_Encoding.GetBytes(footer), 0, m_Encoding.GetByteCount(footer))

            ' Dump the Stream into a byte[]
            formDataStream.Position = 0
            ' Length-1 as the upper bound gives exactly Length bytes. An empty dictionary still
            ' produces the footer.
            Dim formData As Byte() = New Byte(CInt(formDataStream.Length - 1)) {}
            formDataStream.Read(formData, 0, formData.Length)
            formDataStream.Close()

            Return formData
        End Function
        ''' <summary>
        ''' Holds one file part: its raw bytes, the name for the filename attribute, and a content
        ''' type. The shorter constructors leave the missing values as Nothing, so
        ''' GetMultipartFormData applies its fallbacks.
        ''' </summary>
        Public Class FileParameter
            Private m_File As Byte()
            Public Property File() As Byte()
                Get
                    Return m_File
                End Get
                Set(ByVal value As Byte())
                    m_File = value
                End Set
            End Property
            Private m_FileName As String
            Public Property FileName() As String
                Get
                    Return m_FileName
                End Get
                Set(ByVal value As String)
                    m_FileName = value
                End Set
            End Property
            Private m_ContentType As String
            Public Property ContentType() As String
                Get
                    Return m_ContentType
                End Get
                Set(ByVal value As String)
                    m_ContentType = value
                End Set
            End Property
            Public Sub New(ByVal fileData As Byte())
                Me.New(fileData, Nothing)
            End Sub
            Public Sub New(ByVal fileData As Byte(), ByVal fileNameValue As String)
                Me.New(fileData, fileNameValue, Nothing)
            End Sub
            Public Sub New(ByVal fileData As Byte(), ByVal fileNameValue As String, ByVal contentTypeValue As String)
                Me.File = fileData
                Me.FileName = fileNameValue
                Me.ContentType = contentTypeValue
            End Sub
        End Class
    End Class

End Module
