' Wraps a session with an XML-over-HTTP message web service: sign in, list and retrieve messages,
' save each raw reply and its attachments under a storage folder, optionally delete messages on
' the server, send messages, and sign out. Every command is built as a Request XML string and
' passed through Demande, which posts it with PostWebRequest and returns the reply as an
' XmlDocument whose Status element decides success. Connect must run first, because it stores the
' session and user GUIDs that every later request sends. Disconnect, also called from Dispose
' while a session GUID is set, clears that state. Progress and log controls are optional; Addlog
' writes every entry to the log file and also to the text box when one is attached.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Xml


Public Class CSIOConnection
  Implements IDisposable
  Private m_CSIOUser As String = String.Empty
  Private m_CSIOPwd As String = String.Empty
  Private m_Entrepot As String = String.Empty
  Private m_SessionGUID As String = String.Empty
  Private m_UserGUID As String = String.Empty
  Private m_Progress As ProgressBar
  Private m_txtLog As TextBox

  ''' <summary>
  ''' The service address comes from the shared settings dictionary when the key exists, otherwise
  ''' from the built-in default, and is read once when the instance is created.
  ''' </summary>
  Private _MessageWebServiceURL As String = If(mEvroren.g_Settings.ContainsKey("CSIOMessageServiceURL"), mEvroren.g_Settings("CSIOMessageServiceURL"), "https://web.csionet.com/v1/MessageServices.aspx")
  Private m_LogFles As String

#Region "Constructor"
  ''' <summary>
  ''' Entrepot.Last() needs a non-empty string. The trailing backslash added here lets later code
  ''' append sub-folder names directly, for example a storage root of C:\Data becomes C:\Data\ so
  ''' that a sub-folder FDRC\ forms C:\Data\FDRC\.
  ''' </summary>
  Public Sub New(ByVal CSIOUser As String, ByVal CSIOPwd As String, ByVal Entrepot As String, LogFile As String, ByRef progress As ProgressBar, ByRef txtLog As TextBox)
    m_CSIOUser = CSIOUser
    m_CSIOPwd = CSIOPwd
    If Entrepot.Last() <> "\" Then
      m_Entrepot = Entrepot & "\"
    Else
      m_Entrepot = Entrepot
    End If

    Me.m_LogFles = LogFile
    m_Progress = progress
    m_txtLog = txtLog
  End Sub

  ''' <summary>
  ''' Each entry is forced to end with a newline. It is appended to the log file and inserted at the
  ''' start of the text box, so the newest entry shows first on screen while the file stays in time
  ''' order.
  ''' </summary>
  Private Sub Addlog(ByVal tx As String)
    If Not tx.EndsWith(vbNewLine) Then
      tx &= vbNewLine
    End If
    File.AppendAllText(m_LogFles, tx)
    If Not m_txtLog Is Nothing Then
      m_txtLog.Text = m_txtLog.Text.Insert(0, tx)
    End If
  End Sub

#End Region


#Region "Connection/Deconnection"

  Public Function Connect() As Boolean
    Dim bRet As Boolean = False
    ' SecurityElement.Escape turns characters such as < and & in the credentials into XML
    ' entities, so they cannot break the request markup.
    Dim sDemande As String = "<Request> " & vbNewLine & "  <CommandType>SignIn</CommandType> " & vbNewLine & "  <CSIOnetID>" & System.Security.SecurityElement.Escape(m_CSIOUser) & "</CSIOnetID> " & vbNewLine & "  <CSIOnetPassword>" & System.Security.SecurityElement.Escape(m_CSIOPwd) & "</CSIOnetPassword> " & vbNewLine & "</Request>"
    Addlog("Connect : " & m_CSIOUser & " (" & Now.ToString & ")")

    Dim doc As XmlDocument = Demande(sDemande)
    ' Both GUIDs are cleared before the reply is checked, so a failed sign-in leaves no stale
    ' session; Dispose relies on an empty session GUID to skip sign-out.
    m_SessionGUID = String.Empty
    m_UserGUID = String.Empty
    If doc.GetElementsByTagName("Status").Count > 0 AndAlso doc.GetElementsByTagName("Status").Item(0).InnerText.ToString.ToUpper = "SUCCESS" Then
      Addlog("Etat de la connection: " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString())
      bRet = True
      ' A SUCCESS status without both GUIDs still returns True but leaves them empty, so later
      ' commands would send empty GUIDs.
      If doc.GetElementsByTagName("SessionGUID").Count > 0 And doc.GetElementsByTagName("UserGUID").Count > 0 Then
        m_SessionGUID = doc.GetElementsByTagName("SessionGUID").Item(0).InnerText.ToString
        m_UserGUID = doc.GetElementsByTagName("UserGUID").Item(0).InnerText.ToString
      End If
    ElseIf doc.GetElementsByTagName("Status").Count > 0 Then
      Addlog("Etat de la connection: FAIL (" & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString() & ")")
    Else
      Addlog("Etat de la connection: FAIL")
    End If
    Return bRet
  End Function

  ''' <summary>
  ''' The GUIDs are cleared only when the server confirms sign-out. The UI references are dropped in
  ''' every case, so after this call Addlog writes only to the file.
  ''' </summary>
  Function Disconnect() As Boolean
    Dim bRet As Boolean = False
    Dim sDemande As String = "<Request> " & vbNewLine & "  <CommandType>SignOut</CommandType> " & vbNewLine & "  <SessionGUID>" & m_SessionGUID & "</SessionGUID> " & vbNewLine & "</Request>"

    Dim doc As XmlDocument = Demande(sDemande)

    If doc.GetElementsByTagName("Status").Count > 0 AndAlso doc.GetElementsByTagName("Status").Item(0).InnerText.ToString.ToUpper = "SUCCESS" Then
      Addlog("Déconnect : " & m_CSIOUser & " (" & Now.ToString & ")")
      Addlog("    État: " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString() & " (" & Now.ToString & ")")
      bRet = True
      m_SessionGUID = String.Empty
      m_UserGUID = String.Empty
    Else
      Addlog("Déconnect : FAIL (" & Now.ToString & ")")
    End If
    m_txtLog = Nothing
    m_Progress = Nothing
    Return bRet
  End Function
#End Region

#Region "Get Liste Email"
  ''' <summary>
  ''' Lists messages from 60 days before today up to 5 days after. Each one is retrieved and saved
  ''' under a folder chosen from its sender, and its attachments are extracted. When EffaceDwl is
  ''' True, a message is deleted on the server only after its attachments were written, so a failed
  ''' extraction keeps it available for a later run.
  ''' </summary>
  Function GetListEmail(ByVal EffaceDwl As Boolean) As List(Of CSIOEmail)
    Dim allOnDisk As Boolean = True
    Dim LOWDTTM As String = Now.AddDays(-60).Date.ToString("yyyy-MM-dd")
    Dim HIGHDTTM As String = Now.AddDays(5).Date.ToString("yyyy-MM-dd")

    Dim sDemande As String = "<Request> " & vbNewLine & vbTab & "<CommandType>List</CommandType> " & vbNewLine _
                             & "   <SessionGUID>" & m_SessionGUID & "</SessionGUID> " & vbNewLine _
                            & "   <UserGUID>" & m_UserGUID & "</UserGUID> " & vbNewLine _
                            & vbTab & "<FromDateTime>" & LOWDTTM & "</FromDateTime> " & vbNewLine _
                            & vbTab & "<ToDateTime>" & HIGHDTTM & "</ToDateTime> " & vbNewLine _
                            & vbTab & "<Page>1</Page> " & vbNewLine _
                            & vbTab & "<PageSize>500000</PageSize> " & vbNewLine _
                            & "</Request>"
    Dim doc As XmlDocument = Demande(sDemande)
    Dim lstMail As New List(Of CSIOEmail)
    If doc.GetElementsByTagName("Status").Count > 0 AndAlso doc.GetElementsByTagName("Status").Item(0).InnerText.ToString.ToUpper = "SUCCESS" Then
      Addlog("Get Email list : " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString())
      Addlog("    Nb Email : " & doc.GetElementsByTagName("MessagesAvailable").Item(0).InnerText)
      If m_Progress IsNot Nothing Then
        ' The progress maximum starts at the count the server reports. It is raised in the loop if
        ' more messages are actually received.
        m_Progress.Maximum = CInt(doc.GetElementsByTagName("MessagesAvailable").Item(0).InnerText)
      End If
      For Each email As XmlNode In doc.GetElementsByTagName("Message")
        ' The sender address picks the storage sub-folder. The same sub-folder is used for both
        ' the raw copy and the extracted attachments.
        Dim subFolder As String = GetSubFolderAssureur(email("FromEmailAddress").InnerText.ToString())
        Dim mail As CSIOEmail = RetreiveEmail(email("MessageGUID").InnerText.ToString(), subFolder, False)
        If mail IsNot Nothing Then
          lstMail.Add(mail)
          If allOnDisk Then
            If ExtraireAttachement(mail, m_Entrepot & subFolder, True) Then
              If EffaceDwl Then
                DeleteEmail(email("MessageGUID").InnerText.ToString())
              End If
            End If
          End If
        End If
        If m_Progress IsNot Nothing Then
          If lstMail.Count >= m_Progress.Maximum Then
            m_Progress.Maximum = lstMail.Count
          End If
          ' Assigning a Value outside Minimum..Maximum throws, and that exception is swallowed
          ' here so a progress display problem never stops the download.
          Try
            m_Progress.Value = lstMail.Count
          Catch ex As Exception

          End Try
        End If
      Next
    ElseIf doc.GetElementsByTagName("Status").Count > 0 Then
      Addlog("Get Email list: " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString() & " (FAIL)")
    Else
      Addlog("Get Email list: " & doc.InnerXml.ToString() & " (FAIL)")
    End If
    ' This check compares the number of messages actually retrieved with MessagesAvailable and
    ' logs a mismatch, including failed retrievals that were skipped above.
    If doc.GetElementsByTagName("MessagesAvailable").Count = 0 Then
      Addlog("Get Email : FAIL, Erreur Nb courriel reçu (" & lstMail.Count & ") et courriel disponible (0)")
    ElseIf lstMail.Count <> CInt(doc.GetElementsByTagName("MessagesAvailable").Item(0).InnerText) Then
      Addlog("Get Email : FAIL, Erreur Nb courriel reçu (" & lstMail.Count & ") et courriel disponible (" & doc.GetElementsByTagName("MessagesAvailable").Item(0).InnerText & ")")
    End If
    Return lstMail
  End Function

  ''' <summary>
  ''' Gets a folder code from a sender address. Mid first takes the three characters after '@', or
  ''' the first three characters when there is no '@', since InStr then returns 0. The special cases
  ''' that follow run in order, and a later match overwrites an earlier one. The Select then maps
  ''' codes or whole addresses to the final folder name, and an unmatched value passes through
  ''' unchanged. For example, a domain starting with 'fed' gives 'fed', which is mapped to FDRC and
  ''' returned as FDRC\.
  ''' </summary>
  Public Shared Function GetSubFolderAssureur(ByVal Email As String) As String
    Dim Retour = String.Empty

    Retour = Mid(Email, InStr(Email, "@") + 1, 3)
    ' A 'uni' prefix is widened to four characters so it can match the four-letter cases in the
    ' Select.
    If UCase(Retour) = "UNI" Then Retour = Mid(Email, InStr(Email, "@") + 1, 4)
    ' For a 'bro' prefix the whole address is kept, which lets the full-address cases in the
    ' Select match it.
    If UCase(Retour) = "BRO" Then Retour = Email

    ' The > 5 test requires the text to be found past the fifth character of the address, not just
    ' anywhere in it.
    If InStr(UCase(Email), "ROYAL.EDI.CSIO.COM") > 5 Then Retour = "UCCA"
    If UCase(Email) = "ve0001a@mastercom.edi.csio.com".ToUpper Then Retour = "ECHELON"
    If InStr(UCase(Email), "PAFCO.CSIO.COM") > 5 Then Retour = "PAFCO"
    If UCase(Email).Contains("CARRIER.EDI.CSIO.COM") Then Retour = Email
    If UCase(Email) = "CSIOXML2@CSIO.COM" Or UCase(Email) = "CSIOXML1@broker.edi.csio.com".ToUpper Or UCase(Email) = "CSIOXML2@broker.edi.csio.com".ToUpper Then Retour = "CSIOTest"
    If (UCase(Email) = "avanade@vendor.edi.csio.com".ToUpper) Or (UCase(Email) = "edelivery@csio.com".ToUpper) Then Retour = "CSIOeDelivery"

    ' Comparison is on the upper-cased value, while the assigned result keeps the original casing
    ' when no case matches.
    Select Case UCase(Retour)
      Case "CE2498G@broker.edi.csio.com".ToUpper
        Retour = "Northbridge"
      Case "FED"
        Retour = "FDRC"
      Case "AXA"
        Retour = "AXAR"
      Case "ING", "INT"
        Retour = "GRPC"
      Case "UNI", "UNIQ"
        Retour = "UNIQ"
      Case "EIG", "ce0003b@broker.edi.csio.com".ToUpper
        Retour = "ECMU"
      Case "UCCA", "UNCN", "UNIO"
        Retour = "UCCA"
      Case "CG", "TRG", "CGI", "CGU"
        Retour = "TRG"
      Case "OPT"
        Retour = "SOCNAT"
      Case "JEVCO", "JEVCOQ", "CK3751A@BROKER.EDI.CSIO.COM", "CK3751A@BROKER.CSIO.COM"
        Retour = "JEVCOQ"
      Case "PAFCO", "PAFCOQ", "PEM", "CE0032A@PEMBRIDGE.EDI.CSIO.COM"
        Retour = "PAFCO"
      Case "PRO", "BK3509A@BROKER.CSIO.COM", "BK3509A@BROKER.EDI.CSIO.COM", "BK3530A@BROKER.CSIO.COM", "BK3530A@BROKER.EDI.CSIO.COM", "BK3378A@BROKER.CSIO.COM", "BK3378A@BROKER.EDI.CSIO.COM", _
            "CK2218A@BROKER.CSIO.COM", "CK2218A@BROKER.EDI.CSIO.COM", "CK2222A@BROKER.CSIO.COM", "CK2222A@BROKER.EDI.CSIO.COM", "CK2288A@BROKER.CSIO.COM", "CK2288A@BROKER.EDI.CSIO.COM", "CK0003A@BROKER.CSIO.COM", "CK0003A@BROKER.EDI.CSIO.COM"
        Retour = "PROMUT"
      Case "BK3624A@PROMUTUEL-19.CSIO.COM", "CE3890A@PROMUTUEL-55.CSIO.COM", "CK2124A@BROKER.EDI.CSIO.COM", "CE3575A@PROMUTUEL-36.CSIO.COM", "BK3650A@PROMUTUEL-12.CSIO.COM", _
            "CE3571A@PRO-BOIS-FRANCS.EDI.CSIO.COM", "CE3569A@PROMUTUEL-45.CSIO.COM", "BK3626A@PROMUTUEL-26.CSIO.COM", "CK2222A@BROKER.EDI.CSIO.COM", _
            "CE3804A@PROMUTUEL-15.CSIO.COM", "CK3675A@PROMUTUEL-40.CSIO.COM", "CE3562A@BROKER.EDI.CSIO.COM", "CE3568A@PROMUTUEL-31.CSIO.COM", "BK3530A@BROKER.EDI.CSIO.COM", _
            "BK3509A@BROKER.EDI.CSIO.COM", "CK2288A@BROKER.EDI.CSIO.COM", "CE3576A@PROMUTUEL-47.CSIO.COM", "CK2218A@BROKER.EDI.CSIO.COM", "BK3378A@BROKER.EDI.CSIO.COM", _
            "CK3567A@PROMUTUEL-52.CSIO.COM", "CK0003A@PROMUTUEL-VALMONT.CSIO.COM", "BK2040A@BROKER.EDI.CSIO.COM", "BK3625A@PROMUTUEL-28.CSIO.COM", "BK2327A@BROKER.EDI.CSIO.COM", _
            "BK2344A@BROKER.EDI.CSIO.COM", "BK2713Y@BROKER.EDI.CSIO.COM"
        Retour = "PROMUT"
      Case "CK1290Q@CARRIER.EDI.CSIO.COM", "CK4864S@CARRIER.EDI.CSIO.COM", "CK6053Q@CARRIER.EDI.CSIO.COM", "CK1986C@CARRIER.EDI.CSIO.COM", "CK1290Q@CARRIER.EDI.CSIO.COM", _
             "CK8832S@CARRIER.EDI.CSIO.COM", "CK5351F@CARRIER.EDI.CSIO.COM", "CK5517G@CARRIER.EDI.CSIO.COM", "CK3602U@CARRIER.EDI.CSIO.COM", "CK9256F@CARRIER.EDI.CSIO.COM", _
             "CK9449F@CARRIER.EDI.CSIO.COM", "CK6689W@CARRIER.EDI.CSIO.COM", "CK6155E@CARRIER.EDI.CSIO.COM", "CK4864S@CARRIER.EDI.CSIO.COM", "CK5584U@CARRIER.EDI.CSIO.COM", _
             "CK8036L@CARRIER.EDI.CSIO.COM", "CK9104P@CARRIER.EDI.CSIO.COM", "CK7769E@CARRIER.EDI.CSIO.COM", "CK4100Q@CARRIER.EDI.CSIO.COM"
        Retour = "PROMUT"
      Case "LED", "CK3388A@BROKER.CSIO.COM", "CK3388A@BROKER.EDI.CSIO.COM"
        Retour = "LEDOR"
      Case "ECHELON", "CE2074B@BROKER.EDI.CSIO.COM", "CE2074B@BROKER.CSIO.COM", "CE2074A@BROKER.EDI.CSIO.COM", "CE2074A@BROKER.CSIO.COM", "CE2074D@BROKER.EDI.CSIO.COM", "CE2074D@BROKER.CSIO.COM"
        Retour = "ECHE"
    End Select
    ' The trailing backslash lets callers join the result straight onto a path. An empty result
    ' adds nothing, so the file goes in the storage root.
    If Retour <> String.Empty Then Retour &= "\"
    Return Retour
  End Function

  ''' <summary>
  ''' The request always sends Delete 0, so retrieval never removes the message on the server;
  ''' removal happens only through DeleteEmail. The reply counts as valid only with a SUCCESS status
  ''' and a non-empty MessageGUID, and Nothing is returned otherwise.
  ''' </summary>
  Private Function RetreiveEmail(ByVal msgID As String, ByVal SubFolder As String, ByVal EffaceDwl As Boolean) As CSIOEmail
    Dim sDemande As String = "<Request> " & vbNewLine & "  <CommandType>Retrieve</CommandType> " & vbNewLine & "  <SessionGUID>" & m_SessionGUID & "</SessionGUID> " & vbNewLine _
                             & "  <UserGUID>" & m_UserGUID & "</UserGUID> " & vbNewLine _
                             & "  <MessageGUID>" & msgID & "</MessageGUID> " & vbNewLine _
                             & "  <Delete>0</Delete> " & vbNewLine _
                             & "</Request>"
    Dim doc As XmlDocument = Demande(sDemande)
    If doc.GetElementsByTagName("Status").Count > 0 AndAlso doc.GetElementsByTagName("Status").Item(0).InnerText.ToString.ToUpper = "SUCCESS" And doc.GetElementsByTagName("MessageGUID").Count > 0 AndAlso doc.GetElementsByTagName("MessageGUID").Item(0).InnerText <> String.Empty Then
      Addlog("Get Email " & msgID)
      ' Raw replies are grouped by the day they were downloaded. For the 3rd month and 7th day,
      ' the folder ends in RawData\ followed by the year and -03-07\.
      Dim rawDataFolder As String = m_Entrepot & SubFolder & "RawData\" & Now.Year & "-" & Now.Month.ToString("00") & "-" & Now.Day.ToString("00") & "\"
      If Not IO.Directory.Exists(rawDataFolder) Then
        IO.Directory.CreateDirectory(rawDataFolder)
      End If
      Dim file As String = GetNextFileName(rawDataFolder, msgID, ".csio", True, False)
      ' The full service reply is saved before the CSIOEmail is built, so the raw XML stays on
      ' disk even if later parsing or extraction fails.
      doc.Save(file)
      Addlog("    recu " & rawDataFolder & msgID & ".csio")
      If EffaceDwl Then DeleteEmail(msgID)
      Return New CSIOEmail(doc)
    ElseIf doc.GetElementsByTagName("Status").Count > 0 Then
      Addlog("Get Email " & msgID & ": recu VIDE ERREUR " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString() & " (FAIL)")
    Else
      Addlog("Get Email " & msgID & ": recu VIDE ERREUR " & doc.InnerXml.ToString() & " (FAIL)")
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Success depends only on the status. A missing echoed MessageGUID is logged but does not change
  ''' the result, and GetListEmail ignores the returned value.
  ''' </summary>
  Private Function DeleteEmail(ByVal msgID As String) As Boolean
    Dim bRet As Boolean = False
    Dim sDemande As String = "<Request> " & vbNewLine & "  <CommandType>Delete</CommandType> " & vbNewLine & "  <SessionGUID>" & m_SessionGUID & "</SessionGUID> " & vbNewLine _
                                               & "  <UserGUID>" & m_UserGUID & "</UserGUID> " & vbNewLine _
                                               & "  <MessageGUID>" & msgID & "</MessageGUID> " & vbNewLine _
                                               & "</Request>"
    Dim doc As XmlDocument = Demande(sDemande)

    If doc.GetElementsByTagName("Status").Count > 0 AndAlso doc.GetElementsByTagName("Status").Item(0).InnerText.ToString.ToUpper = "SUCCESS" Then
      If doc.GetElementsByTagName("MessageGUID").Count > 0 AndAlso doc.GetElementsByTagName("MessageGUID").Item(0).InnerText <> String.Empty Then
        Addlog("Delete Email " & msgID & ": " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString() & " (" & doc.GetElementsByTagName("MessageGUID").Item(0).InnerText & ")")
      Else
        Addlog("Delete Email " & msgID & ": " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString() & " (sans msgID)")
      End If
      bRet = True
    ElseIf doc.GetElementsByTagName("Status").Count > 0 Then
      Addlog("Delete Email " & msgID & ": recu VIDE ERREUR " & doc.GetElementsByTagName("Status").Item(0).InnerText.ToString() & " (FAIL)")
    Else
      Addlog("Delete Email " & msgID & ": " & doc.InnerXml.ToString() & " (FAIL)")
    End If
    Return bRet
  End Function

  ''' <summary>
  ''' Returns True unless a supported type yields no attachment files, or the type is neither EDI
  ''' nor eDoc. eDoc attachments go into an eDoc\ sub-folder of the given path.
  ''' </summary>
  Public Function ExtraireAttachement(ByRef em As CSIOEmail, ByVal pathEntrepot As String, ByVal AllOnDisk As Boolean) As Boolean
    ExtraireAttachement = True
    Select Case em.MessageType
      Case "EDI"
        If AllOnDisk Then
          If em.AttachmentsFilesPath(pathEntrepot, m_LogFles, m_txtLog).Count = 0 Then
            ExtraireAttachement = False
            Addlog("Attention courriel sans piece jointe: " & em.MessageGUID)
          End If
        Else
          ' With AllOnDisk False, EDI attachments are not written to disk; each attachment string
          ' is shown in a message box instead.
          For Each piece In em.AttachmentsAsListString()
            MsgBox(piece)
          Next
        End If
      Case "eDoc"
        If AllOnDisk Then
          If em.AttachmentsFilesPath(pathEntrepot & "eDoc\", m_LogFles, m_txtLog).Count = 0 Then
            Addlog("Attention courriel sans piece jointe: " & em.MessageGUID)
            ExtraireAttachement = False
          End If
        Else
          ' Both eDoc branches write to disk in the same way, so AllOnDisk has no effect for this
          ' type.
          If em.AttachmentsFilesPath(pathEntrepot & "eDoc\", m_LogFles, m_txtLog).Count = 0 Then
            Addlog("Attention courriel sans piece jointe: " & em.MessageGUID)
            ExtraireAttachement = False
          End If
        End If

      Case Else
        Addlog("type de email non supporter : " & em.MessageType & " (FAIL)")
        ExtraireAttachement = False
    End Select
  End Function

#End Region


  ''' <summary>
  ''' Builds a Send request for the EDI type from this user's address, attaching each file that
  ''' exists as Base64 with line breaks. Missing files are skipped, so the count attribute reflects
  ''' only the files included. A Nothing list omits the Attachments element altogether.
  ''' </summary>
  Public Function SendTestEmail(ByVal ToEmailAddress As String, ByVal FilesEmail As List(Of IO.FileInfo)) As Boolean
    Dim attachments As String = ""
    If FilesEmail IsNot Nothing Then
      Dim lstFile As New List(Of String)
      For Each fi As FileInfo In FilesEmail
        If fi.Exists Then
          lstFile.Add("    <Attachment filename=""" & fi.Name & """ mimetype=""" & "application/octet-stream" & """>" & Convert.ToBase64String(File.ReadAllBytes(fi.FullName), Base64FormattingOptions.InsertLineBreaks) & vbLf & "</Attachment> " & vbNewLine)
        End If
      Next
      attachments &= "  <Attachments count=""" & lstFile.Count & """>" & vbNewLine & String.Join(vbNewLine, lstFile) & "  </Attachments>" & vbNewLine
    End If

    ' The subject identifier joins the date as yyyyMMdd, the fractional-seconds digits of the
    ' current time, and the user. For a time of 14:05:09.1234567 that gives the date followed by
    ' 1234567, a dot and the user name.
    Dim dateStr As String = Now.ToString("yyyyMMdd") & Split(Now.TimeOfDay.ToString, ".")(1).ToString & "." & m_CSIOUser

    Dim sDemande As String = "<Request> " & vbNewLine & "  <CommandType>Send</CommandType> " & vbNewLine & "  <SessionGUID>" & m_SessionGUID & "</SessionGUID> " & vbNewLine _
                             & "  <UserGUID>" & m_UserGUID & "</UserGUID> " & vbNewLine _
                             & "  <ToEmailAddress>" & ToEmailAddress & "</ToEmailAddress> " & vbNewLine _
                             & "  <FromEmailAddress>" & m_CSIOUser & "</FromEmailAddress> " & vbNewLine _
                             & "  <MessageType>EDI</MessageType> " & vbNewLine _
                             & "  <MessageSubject>EDI Xmit Msg-Id#:" & dateStr & "</MessageSubject> " & vbNewLine _
                             & attachments _
                             & vbNewLine & "</Request>"

    Dim doc As XmlDocument = Demande(sDemande)

    If doc.GetElementsByTagName("Status").Count > 0 AndAlso doc.GetElementsByTagName("Status").Item(0).InnerText.ToString.ToUpper = "SUCCESS" Then
      Addlog("Envoie à " & ToEmailAddress & " reussi")
      Return True
    End If
    Addlog("Envoie à " & ToEmailAddress & " PAS reussi: FAIL")
    Return False
  End Function

#Region "Demande via le service web"
  ''' <summary>
  ''' The XElement from PostWebRequest is wrapped in an XDocument and read into an XmlDocument, so
  ''' callers can use GetElementsByTagName on every reply.
  ''' </summary>
  Private Function Demande(ByVal sDemande As String) As XmlDocument
    Dim retour As New XmlDocument
    retour.Load(New XDocument(PostWebRequest(sDemande)).CreateReader)
    Return retour
  End Function

  ''' <summary>
  ''' Returns the parsed reply, or on error an element named ID that carries no Status, or a FAIL
  ''' Status for timeout-like errors. Callers therefore always receive a document and only need to
  ''' check Status.
  ''' </summary>
  Private Function PostWebRequest(ByVal sCommand As String) As Xml.Linq.XElement
    Dim reply As New Xml.Linq.XElement("ID")
    Dim tmpSecurityProtocol As SecurityProtocolType = ServicePointManager.SecurityProtocol

    Try
      ' pour la criptographie du protocole on utilise le TLS1.2 plutot que le SSL3 qui est maintenant non sécure.
      ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 Or tmpSecurityProtocol

      Dim request As HttpWebRequest = WebRequest.Create(_MessageWebServiceURL)
      Dim encoding As New ASCIIEncoding()
      ' ASCIIEncoding replaces any non-ASCII character in the request with a question mark, and
      ' ContentLength is the byte count after that encoding.
      Dim byteSoumis As Byte() = encoding.GetBytes(sCommand)

      request.ContentType = "application/XML"
      request.Method = "POST"
      request.ContentLength = byteSoumis.Length

      Dim requestStream As Stream = request.GetRequestStream()
      requestStream.Write(byteSoumis, 0, byteSoumis.Length)
      requestStream.Close()
      Dim response As HttpWebResponse = request.GetResponse()

      Dim responseReader As New StreamReader(response.GetResponseStream())
      Dim sReponse As String = responseReader.ReadToEnd()
      response.Close()
      reply = Xml.Linq.XElement.Parse(sReponse)

      ServicePointManager.SecurityProtocol = tmpSecurityProtocol
      Return reply
    Catch ex As Exception

      ' Timeout-style errors are matched by French or English words in the exception text. They
      ' become a FAIL Status so the caller logs them silently, while any other error opens a
      ' message box and returns the reply with no Status.
      If ex.ToString.ToLower.Contains("délai d'attente") Or _
        ex.ToString.ToLower.Contains("expir") Or _
        ex.ToString.ToLower.Contains("timed out") Or _
        ex.ToString.ToLower.Contains("tentative") Or _
        ex.ToString.ToLower.Contains("échoué") Then
        reply.Add(New XElement("Status", "FAIL: " & Now.ToString & " erreur trouvé: " & ex.ToString))
      Else
        MsgBox("Error " & Now.ToString & ": " & ex.ToString)
      End If

      ServicePointManager.SecurityProtocol = tmpSecurityProtocol

      Return reply
    End Try
  End Function
#End Region

#Region "IDisposable Support"
  Private disposedValue As Boolean ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' The service is signed out only while a session GUID is held, so a failed Connect or a prior
    ' successful Disconnect makes disposal perform no request.
    If Not Me.disposedValue Then
      If m_SessionGUID <> String.Empty Then
        Disconnect()
      End If
    End If
    ' The flag is set even when nothing was done, so a second Dispose never contacts the service
    ' again.
    Me.disposedValue = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region
End Class
