' Lets a user compose and send an HTML email for one client file, and optionally files a copy of
' the sent message as an .eml document in the FilesSansPapier table. The constructor fills the
' sender, recipients, subject, body and attachments from the client file and policy, and the send
' button validates the fields before EnvoyerCourriel builds and sends the message over SMTP. After
' a successful send, the message is sent a second time to a pickup folder, stored in the database
' and linked to each checked policy. The form then closes, and FormClosing writes a LogEmail row
' from the EmailSent, InError and FKSansPapier fields that sending left behind. Attachments can
' come from a file dialog, from dropped files, or from stored documents that are downloaded to the
' temporary folder first.
Imports System.IO

Partial Public Class frmCourriel
    ''' <summary>
    ''' Per-form working folder, made unique by a timestamp, which holds the "email" pickup
    ''' subfolder used for the stored copy.
    ''' </summary>
    Private m_tmpFolder As String
    Private m_PKFicheClient As Integer
    ''' <summary>
    ''' Backing table of the attachment list, holding the full path (the value), the file name (the
    ''' display) and the extension without its dot.
    ''' </summary>
    Private m_tbAttachement As New DataTable("lsFichierAttachement")
    ''' <summary>
    ''' Send status read by LogEmail when the form closes; it stays False if the form is closed
    ''' without sending.
    ''' </summary>
    Private EmailSent As Boolean = False
    Private InError As Boolean = False
    Private InErrorMsg As String
    ''' <summary>
    ''' Primary key of the stored email copy, filled after SaveFileToBD; it stays 0 when no copy was
    ''' stored.
    ''' </summary>
    Private FKSansPapier As Integer
    ''' <summary>
    ''' The To address comes from the main, active email of a client. With no policy (PoliceNum
    ''' &lt;= 0), that is the client of the file. With a policy, it is that policy's insured, and
    ''' the file's client goes in CC unless the address is the same. If the insured has no address,
    ''' To falls back to the file's client. A non-empty eMailTo overrides To in every case.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, ByVal PKFicheClient As Integer, ByVal PoliceNum As Integer, ByVal Sujet As String, ByVal Body As String, Optional ByVal lsFicher As List(Of String) = Nothing, Optional ByVal eMailTo As String = "")
        m_CustomStringUsed = New List(Of String)({"CustomStringListeCourrielVide"})

        InitializeComponent()

        ' ':' and '.' from the round-trip timestamp become '-' so the name is a valid Windows
        ' folder name; the global prefix is concatenated directly, so any separator must come from
        ' it.
        m_tmpFolder = g_FolderIntermediaireTemp & "Client_" & PKFicheClient & "_" & Now.ToString("o").Replace(":", "-").Replace(".", "-")
        If IO.Directory.Exists(m_tmpFolder) = False Then IO.Directory.CreateDirectory(m_tmpFolder)
        lblTmpPath.Text = m_tmpFolder

        Me.m_user = user
        Me.m_PKFicheClient = PKFicheClient
        TextOngletParam = New String() {m_PKFicheClient.ToString}

        With m_tbAttachement
            .Columns.Add(New DataColumn("PathFile", GetType(String)))
            .Columns.Add(New DataColumn("File", GetType(String)))
            .Columns.Add(New DataColumn("Extention", GetType(String)))
        End With

        ' The table is bound before any file is added, so the rows added by AjoutAttachement
        ' appear in the list immediately.
        lstAttachement.DataSource = m_tbAttachement
        lstAttachement.DisplayMember = "File"
        lstAttachement.ValueMember = "PathFile"
        If lsFicher IsNot Nothing Then
            For Each fichier As String In lsFicher
                Me.AjoutAttachement(fichier)
            Next
        End If
        ' Loading the policy list here pre-checks PoliceNum, and that check later decides which
        ' policy the stored copy is assigned to.
        LoadPolice(PoliceNum)
        txtDe.Text = Me.m_user.EmailFusion.Trim
        If PoliceNum <= 0 Then
            txtTo.Text = G_DBConnection.GetDataScalar(String.Format("SELECT E.eMail FROM Clients AS C LEFT JOIN eMail AS E ON Courriel=PKEmail WHERE C.PKClient={0} AND E.Actif=1 AND E.Main=1 ORDER BY PKEmail DESC LIMIT 1;", "(SELECT FKClient FROM FicheClient WHERE PKFicheClient=" & m_PKFicheClient & ")"), "").ToString
        Else
            Me.txtTo.Text = G_DBConnection.GetDataScalar(String.Format("SELECT E.eMail FROM Clients AS C LEFT JOIN eMail AS E ON Courriel=PKEmail WHERE C.PKClient={0} AND E.Actif=1 AND E.Main=1 ORDER BY PKEmail DESC LIMIT 1;", "(SELECT FKAssure FROM Polices WHERE FKFicheClient=" & m_PKFicheClient & " AND PoliceNum=" & PoliceNum & ")"), "").ToString
            If Me.txtTo.Text.Trim <> String.Empty Then
                Me.txtCC.Text = G_DBConnection.GetDataScalar(String.Format("SELECT E.eMail FROM Clients AS C LEFT JOIN eMail AS E ON Courriel=PKEmail WHERE C.PKClient={0} AND E.Actif=1 AND E.Main=1 ORDER BY PKEmail DESC LIMIT 1;", "(SELECT FKClient FROM FicheClient WHERE PKFicheClient=" & m_PKFicheClient & ")"), "").ToString
                If Me.txtTo.Text.Trim = Me.txtCC.Text.Trim Then Me.txtCC.Text = String.Empty
            Else
                Me.txtTo.Text = G_DBConnection.GetDataScalar(String.Format("SELECT E.eMail FROM Clients AS C LEFT JOIN eMail AS E ON Courriel=PKEmail WHERE C.PKClient={0} AND E.Actif=1 AND E.Main=1 ORDER BY PKEmail DESC LIMIT 1;", "(SELECT FKClient FROM FicheClient WHERE PKFicheClient=" & m_PKFicheClient & ")"), "").ToString
            End If
        End If
        If eMailTo <> "" Then
            Me.txtTo.Text = eMailTo
        End If
        Me.txtBcc.Text = String.Empty
        txtSujet.Text = Sujet
        txtBody.Text = Body

        lblTmpPath.Visible = False
    End Sub
    ''' <summary>
    ''' Appends one row to the attachment table without checking that the file exists; the check
    ''' happens when sending. For example, "dir\rapport.pdf" gives File "rapport.pdf" and Extention
    ''' "pdf".
    ''' </summary>
    Sub AjoutAttachement(ByVal fl As String)
        With m_tbAttachement.NewRow
            .Item("PathFile") = fl
            .Item("File") = IO.Path.GetFileName(fl)
            .Item("Extention") = IO.Path.GetExtension(fl).Replace(".", "")
            ' The new row is never attached itself; its values are copied into a fresh row by
            ' Rows.Add(ItemArray).
            m_tbAttachement.Rows.Add(.ItemArray)
        End With
    End Sub

    ''' <summary>
    ''' Both properties return the same per-form temporary folder.
    ''' </summary>
    Public ReadOnly Property GetTempFolder As String
        Get
            Return m_tmpFolder
        End Get
    End Property

    Public ReadOnly Property TempPathFolder As String
        Get
            Return m_tmpFolder
        End Get
    End Property

    ''' <summary>
    ''' Every check runs and shows its own message, so several messages can appear before sending is
    ''' refused. An empty document name can take the subject instead; refusing that aborts the send.
    ''' </summary>
    Private Sub btnEnvoyer_Click(sender As Object, e As EventArgs) Handles btnEnvoyer.Click
        Dim okSend As Boolean = True
        If txtDe.Text.Trim = String.Empty Then
            MsgBox("De obligatoire")
            okSend = False
        End If
        If (txtTo.Text.Trim = String.Empty And txtCC.Text.Trim = String.Empty And txtBcc.Text.Trim = String.Empty) Then
            MsgBox("Au moin un destinataire est obligatoire")
            okSend = False
        End If
        If txtSujet.Text.Trim = String.Empty Then
            MsgBox("Sujet obligatoire")
            okSend = False
        Else
            If txtNomSansPapier.Text.Trim = String.Empty Then
                If MsgBox("Nom SansPapier vide, utiliser le sujet comme nom?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    txtNomSansPapier.Text = txtSujet.Text
                Else
                    okSend = False
                End If
            End If
        End If
        If okSend Then
            ' Send failures are caught inside EnvoyerCourriel; this catch handles other errors,
            ' such as a badly formed address that MailAddress rejects or an unreadable signature
            ' file.
            Try
                EnvoyerCourriel()
            Catch ex As Exception
                MsgBox("Une erreur c'est produite. Courriel non envoyé")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds the HTML body with the optional signature and its embedded images, adds the
    ''' recipients and attachments, and sends through the SMTP host read from Cabinets. On success
    ''' it can also store an .eml copy. The form closes after any send attempt, but stays open when
    ''' there is no recipient or no sender.
    ''' </summary>
    Private Sub EnvoyerCourriel()
        ' The SmtpEmail setting is either "host" or "host;port"; it is split further down.
        Dim SMTPEmail As String = G_DBConnection.GetDataScalar("SELECT SmtpEmail FROM Cabinets LIMIT 1;", String.Empty).ToString
        Dim SMTPEmailTab() As String

        Dim CompleteBody As String
        Dim BodyContent As System.Net.Mail.AlternateView
        Dim nbdestinataire As Integer
        Dim SignatureBodyFilePath As String = String.Empty
        Dim SignatureFilePath As String = String.Empty

        If Strings.Trim(SMTPEmail) = String.Empty Then
            MsgBox("Configuration du serveur SMTP non fait.  Courriel non envoyé")
        Else
            Dim EmailMessage As New System.Net.Mail.MailMessage
            Dim LinkRessource As System.Net.Mail.LinkedResource
            Dim StreamRessource As IO.MemoryStream
            Dim imgPath As Integer = 0
            Dim dctEmbbedImg As New Dictionary(Of String, String)

            If chkSignature.Checked Then
                Dim SignatureBodyString As String
                ' A WebBrowser is used only as an HTML parser, so the signature's img elements can
                ' be listed and their src rewritten.
                Dim browser As New WebBrowser

                SignatureBodyString = IO.File.ReadAllText(m_user.getPreferencePathSignatureEmail, System.Text.Encoding.Default)
                SignatureFilePath = New IO.FileInfo(m_user.getPreferencePathSignatureEmail).DirectoryName
                browser.DocumentText = SignatureBodyString.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)
                Dim htmlDoc As HtmlDocument = browser.Document.OpenNew(False)
                browser.Dispose()
                htmlDoc.Write(SignatureBodyString)

                For Each img As HtmlElement In htmlDoc.Images
                    If img.GetAttribute("src").ToLower.Contains(".jpg") Then
                        ' The browser reports a relative src with an "about:" prefix; removing it
                        ' gives the path as written in the signature file, which is resolved
                        ' further down.
                        Dim ori As String = img.GetAttribute("src").Replace("about:", String.Empty)
                        ' Each .jpg or .gif source is mapped to a content id ("imgSign0",
                        ' "imgSing1", ...), and the src becomes "cid:" plus that id so the mail
                        ' client shows the matching LinkedResource. The counter grows at every
                        ' match, so ids stay distinct.
                        dctEmbbedImg.AddIfNotExist(ori, "imgSign" & imgPath.ToString)
                        imgPath += 1

                        img.SetAttribute("src", "cid:" & dctEmbbedImg.Item(ori))
                    End If
                    If img.GetAttribute("src").ToLower.Contains(".gif") Then
                        Dim ori As String = img.GetAttribute("src").Replace("about:", String.Empty)
                        dctEmbbedImg.AddIfNotExist(ori, "imgSing" & imgPath.ToString)
                        imgPath += 1

                        img.SetAttribute("src", "cid:" & dctEmbbedImg.Item(ori))
                    End If
                Next

                ' Only the inner HTML of the body is kept, preceded by two line breaks, so that it
                ' fits inside the body element built next.
                SignatureBodyFilePath = "<br><br>" + htmlDoc.Body.InnerHtml
            End If
            ' The plain-text body has CRLF replaced by <br>, so line breaks survive in the HTML
            ' view; the subject is also used as the page title.
            CompleteBody = "<html><head><meta http-equiv=""Content-Language"" content=""fr-ca""><meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252""><title>" & txtSujet.Text.Trim & "</title></head><body bgcolor=""#FFFFFF"">" & txtBody.Text.Trim.Replace(vbCrLf, "<br>") & SignatureBodyFilePath & "</body></html>"

            BodyContent = System.Net.Mail.AlternateView.CreateAlternateViewFromString(CompleteBody, Nothing, System.Net.Mime.MediaTypeNames.Text.Html)

            ' An image path is tried first as given, then relative to the signature file's folder.
            ' A missing image still gets an empty resource, so its cid reference stays valid.
            For Each cardeImg As KeyValuePair(Of String, String) In dctEmbbedImg
                Dim bytes As Byte()
                If IO.File.Exists(cardeImg.Key) Then
                    bytes = IO.File.ReadAllBytes(cardeImg.Key)
                ElseIf IO.File.Exists(SignatureFilePath & "\" & cardeImg.Key) Then
                    bytes = IO.File.ReadAllBytes(SignatureFilePath & "\" & cardeImg.Key)
                Else
                    bytes = New Byte() {}
                End If

                ' .gif keys get the GIF media type, and everything else is treated as JPEG.
                If cardeImg.Key.ToLower.Contains(".gif") Then
                    StreamRessource = New IO.MemoryStream(bytes)
                    LinkRessource = New System.Net.Mail.LinkedResource(StreamRessource, Net.Mime.MediaTypeNames.Image.Gif)
                    LinkRessource.ContentId = cardeImg.Value
                    LinkRessource.ContentType = New System.Net.Mime.ContentType(Net.Mime.MediaTypeNames.Image.Gif)
                    BodyContent.LinkedResources.Add(LinkRessource)
                Else
                    StreamRessource = New IO.MemoryStream(bytes)
                    LinkRessource = New System.Net.Mail.LinkedResource(StreamRessource, Net.Mime.MediaTypeNames.Image.Jpeg)
                    LinkRessource.ContentId = cardeImg.Value
                    LinkRessource.ContentType = New System.Net.Mime.ContentType(Net.Mime.MediaTypeNames.Image.Jpeg)
                    BodyContent.LinkedResources.Add(LinkRessource)
                End If
            Next

            EmailMessage.AlternateViews.Add(BodyContent)

            nbdestinataire = 0
            For Each courriel As String In Split(txtTo.Text.Trim, ";")
                courriel = courriel.Trim
                If courriel.Contains("@") Then
                    EmailMessage.To.Add(New System.Net.Mail.MailAddress(courriel, courriel))
                    nbdestinataire += 1
                End If
            Next
            For Each courriel As String In Split(txtCC.Text.Trim, ";")
                courriel = courriel.Trim
                If courriel.Contains("@") Then
                    EmailMessage.CC.Add(New System.Net.Mail.MailAddress(courriel, courriel))
                    nbdestinataire += 1
                End If
            Next
            For Each courriel As String In Split(txtBcc.Text.Trim, ";")
                courriel = courriel.Trim
                If courriel.Contains("@") Then
                    EmailMessage.Bcc.Add(New System.Net.Mail.MailAddress(courriel, courriel))
                    nbdestinataire += 1
                End If
            Next

            ' The count is converted from Integer to Boolean, so any non-zero number of recipients
            ' continues.
            If nbdestinataire Then
                EmailMessage.Subject = txtSujet.Text.Trim
                If txtDe.Text.Trim = String.Empty Then
                    MsgBox("Veuillez avoir un courriel d'origine.")
                    EmailMessage.Dispose()
                    Me.txtDe.Focus()
                    Exit Sub
                Else
                    EmailMessage.From = New System.Net.Mail.MailAddress(txtDe.Text.Trim, txtDe.Text.Trim)
                End If
                ' Missing attachment files are reported one by one and left out; the message is
                ' still sent without them.
                For Each r As DataRow In Me.m_tbAttachement.Rows
                    Dim filePath As String = r.Item("PathFile").ToString
                    If IO.File.Exists(filePath) Then
                        EmailMessage.Attachments.Add(New System.Net.Mail.Attachment(filePath))
                    Else
                        MsgBox("Attachement non trouver: " & filePath)
                    End If

                Next

                SMTPEmailTab = Split(SMTPEmail, ";")
                Dim SMTPClient As System.Net.Mail.SmtpClient

                If SMTPEmailTab.Length > 1 Then
                    ' With "host;port", the port string is converted implicitly to the Integer
                    ' port argument.
                    SMTPClient = New System.Net.Mail.SmtpClient(SMTPEmailTab(0), SMTPEmailTab(1))
                Else
                    SMTPClient = New System.Net.Mail.SmtpClient(SMTPEmail)
                End If
                ' The flag is set before sending and reset by the catch, so LogEmail sees the real
                ' outcome together with the exception text.
                EmailSent = True
                Try
                    SMTPClient.EnableSsl = False
                    SMTPClient.Send(EmailMessage)
                Catch ex As Exception
                    EmailSent = False
                    InError = True
                    InErrorMsg = ex.ToString
                End Try
                If EmailSent Then
                    If cbSaveSansPapier.Checked Then
                        ' Vers copy dans Sans-Papier
                        Dim OutlookPath As String = m_tmpFolder & "\" & "email"
                        IO.Directory.CreateDirectory(OutlookPath)
                        ' The same message is sent again, this time written as a file into the new
                        ' "email" subfolder. That folder belongs to this form instance, so the
                        ' first file found is the copy just written.
                        SMTPClient.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory
                        SMTPClient.PickupDirectoryLocation = OutlookPath
                        SMTPClient.Send(EmailMessage)
                        Dim OutlookEmailFilePath As String = IO.Directory.GetFiles(OutlookPath)(0)
                        Dim FileExtension As String = IO.Path.GetExtension(OutlookEmailFilePath).Replace(".", "")
                        Dim FileType As String = "FilesSansPapier"
                        Dim fkCabinet As Integer = G_DBConnection.GetDataScalarNumeric(String.Concat("SELECT FKCabinet FROM FicheClient WHERE PKFicheClient=", m_PKFicheClient, ";"), 1)
                        Dim fkSucc As Integer = G_DBConnection.GetDataScalarNumeric(String.Concat("SELECT FKSucc FROM FicheClient WHERE PKFicheClient=", m_PKFicheClient, ";"), 1)
                        ' AssuranceNum is read from cmbPolice, while the policy assignment below
                        ' comes from the checked items of bclbPolice.
                        Dim AssuranceNum As Integer = cmbPolice.SelectedValue
                        Dim extraSQL As String = String.Empty
                        ' Checked values are policy numbers, and life policies carry a "V" prefix
                        ' (see LoadPolice).
                        Dim NewPoice As List(Of String) = Me.bclbPolice.getLstChecked("PoliceNum")
                        If txtNomSansPapier.Text.Trim <> String.Empty Then
                            extraSQL = extraSQL + ", FileName = '" & txtNomSansPapier.Text.Trim.MySQLEscape & "'"
                        End If
                        ' The first checked policy is written into the stored row itself. Life
                        ' policies lose their "V" and set FKVie, others set FKPolice, and with
                        ' none checked the document is assigned to the client file. For example,
                        ' {"V3","7"} gives FKVie = 3 here, and "7" is left for CopySansPapierRow.
                        If NewPoice.Count > 0 Then
                            If NewPoice(0).StartsWith("V") Then
                                extraSQL = String.Concat(extraSQL, ",FKVie = ", NewPoice(0).Substring(1), ", Assigned = 'FKVie'")
                            Else
                                extraSQL = String.Concat(extraSQL, ",FKPolice = ", NewPoice(0), ", Assigned = 'FKPolice'")
                            End If
                            NewPoice.RemoveAt(0)
                        Else
                            extraSQL = extraSQL & ", Assigned = 'FKFicheClient'"
                        End If

                        Try
                            ' SaveFileToBD returns the new PKFile, which the UPDATE,
                            ' CopySansPapierRow and LogEmail all rely on.
                            FKSansPapier = G_DBConnection.SaveFileToBD(OutlookEmailFilePath.MySQLEscape, FileType, fkCabinet.ToString, fkSucc.ToString, m_PKFicheClient.ToString, "0", AddressOf empty, FileExtension, m_user.ID, -1, 1048576, 0, "0", Date.MinValue)
                            G_DBConnection.ExecuteNonQueryDistant(String.Format("UPDATE FilesSansPapier SET `Desc` = '" & "Log automatique du courriel".MySQLEscape & "'{0} WHERE PKFile = " & FKSansPapier & ";", extraSQL))
                            UpdatePoliceSansPapier(m_PKFicheClient.ToString)

                            ' Runs after the UPDATE, so each copy inherits the file name and
                            ' description set just above.
                            CopySansPapierRow(NewPoice)
                        Catch ex As Exception
                            MsgBox("Copie Sans-Papier non enregistrée" & vbCrLf & ex.Message)
                        End Try
                    End If
                Else
                    MsgBox("Courriel non envoyer" & vbCrLf & InErrorMsg)
                End If

                EmailMessage.Dispose()
                SMTPClient.Dispose()
                ' Closing raises FormClosing, which writes the log entry.
                Me.Close()
            Else
                MsgBox("Veuillez avoir un destinataire.")
                EmailMessage.Dispose()
                Me.txtTo.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Duplicates the stored email row once for each remaining checked policy. {0} is used both as
    ''' the policy column and as the Assigned value, {1} is the policy number, and {2} is the source
    ''' PKFile. For example, "V3" inserts a copy with FKVie = 3 and Assigned = 'FKVie'.
    ''' </summary>
    Private Sub CopySansPapierRow(ByVal NewPolice As List(Of String))
        Dim sqlStat As String = "INSERT INTO FilesSansPapier(`FKCabinet`,`FKSuccursale`,`FKEmployer`,`FKFicheClient`,{0},`FileID`,`FileIDOriginal`,`FileName`,`FileType`,`FileSize`,`MD5`,`Status`,`Desc`,`Assigned`,`Created`,`ToBeDeleted`,`FilesDate`)" & vbCrLf &
            "(SELECT `FKCabinet`,`FKSuccursale`,`FKEmployer`,`FKFicheClient`,{1},`FileID`,`FileIDOriginal`,`FileName`,`FileType`,`FileSize`,`MD5`,`Status`,`Desc`,'{0}',`Created`,`ToBeDeleted`,`FilesDate` " & vbCrLf &
            "FROM FilesSansPapier" & vbCrLf &
            "WHERE PKFile = {2});"
        Dim colIDPolice As String

        For Each strID As String In NewPolice
            colIDPolice = "FKPolice"
            If strID.StartsWith("V") Then
                colIDPolice = "FKVie"
                strID = strID.Substring(1)
            End If
            G_DBConnection.ExecuteNonQueryDistant(String.Format(sqlStat, colIDPolice, strID, FKSansPapier))
        Next
    End Sub
    ''' <summary>
    ''' Changes only the current selection in RichTextBoxBody, rebuilt from its base font; the body
    ''' that is sent comes from txtBody.
    ''' </summary>
    Private Sub chkBold_CheckedChanged(sender As Object, e As EventArgs) Handles chkBold.CheckedChanged

        If chkBold.Checked = True Then

            RichTextBoxBody.SelectionFont = New Font(RichTextBoxBody.Font, FontStyle.Bold)

        Else

            RichTextBoxBody.SelectionFont = New Font(RichTextBoxBody.Font, FontStyle.Regular)

        End If


    End Sub

    ''' <summary>
    ''' Keeps the labels and the signature checkbox the same colour as the form.
    ''' </summary>
    Private Sub frmCourriel_BackColorChanged(sender As Object, e As EventArgs) Handles Me.BackColorChanged
        lblBcc.BackColor = Me.BackColor
        lblBody.BackColor = Me.BackColor
        lblDe.BackColor = Me.BackColor
        lblNomDansSansPapier.BackColor = Me.BackColor
        lblPolice.BackColor = Me.BackColor
        lblSujet.BackColor = Me.BackColor
        lblTo.BackColor = Me.BackColor
        chkSignature.BackColor = Me.BackColor
    End Sub
    ''' <summary>
    ''' Runs on every close, including a cancel, so each opening of the form leaves one log row.
    ''' </summary>
    Private Sub frmCourriel_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        LogEmail()
    End Sub

    Private Sub LogEmail()
        Dim logContent As New Dictionary(Of String, Object)
        logContent.Add("FKEmployer", Me.m_user.ID)
        ' For an Integer, Nothing is 0, so the linked document is logged only when a copy was
        ' stored.
        If FKSansPapier <> Nothing AndAlso FKSansPapier > 0 Then logContent.Add("FKFilesSansPapier", FKSansPapier)
        logContent.Add("Sujet", txtSujet.Text)
        logContent.Add("Message", MessageInOne())
        logContent.Add("StatusEnvoyer", EmailSent)
        logContent.Add("IsInError", InError)
        ' The error text is logged only when the SMTP send threw.
        If InError Then logContent.Add("ErrorMessage", InErrorMsg)
        logContent.Add("DateInsertion", G_DBConnection.GetCurrentDateTime)
        G_DBConnection.Insert("LogEmail", logContent)
    End Sub

    ''' <summary>
    ''' Builds a plain-text summary for the log, one "label: value" line each, with CC and BCC only
    ''' when filled. The CC label comes from the btCCMail button text, and attachment names are
    ''' joined with commas.
    ''' </summary>
    Private Function MessageInOne() As String
        Dim lstOutString As New List(Of String)
        Dim MessageObj As String
        lstOutString.Add(lblDe.Text & ": " & txtDe.Text)
        lstOutString.Add(lblTo.Text & ": " & txtTo.Text)
        If Not txtCC.Text.Trim.isNullOrEmpty Then
            lstOutString.Add(btCCMail.Text & ": " & txtCC.Text)
        End If
        If Not txtBcc.Text.Trim.isNullOrEmpty Then
            lstOutString.Add(lblBcc.Text & ": " & txtBcc.Text)
        End If

        If lstAttachement.Count > 0 Then
            Dim ListOfAttachement As String
            Dim AFile As DataRowView
            For Each AFile In lstAttachement.Items
                If ListOfAttachement.isNullOrEmpty Then
                    ListOfAttachement = AFile("File").ToString
                Else
                    ListOfAttachement = ListOfAttachement & "," & AFile("File").ToString
                End If
            Next
            lstOutString.Add("Attachement: " & ListOfAttachement)
        End If

        lstOutString.Add(lblSujet.Text & ": " & txtSujet.Text)
        lstOutString.Add(lblBody.Text & ": " & txtBody.Text)

        MessageObj = String.Join(vbNewLine, lstOutString.ToArray)

        Return MessageObj
    End Function

    ''' <summary>
    ''' The signature option is available only with the personalised-email licence and an existing
    ''' signature file; otherwise it is unchecked and disabled, so EnvoyerCourriel never reads a
    ''' missing file.
    ''' </summary>
    Private Sub frmCourriel_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetLogParameter()

        If g_Licence.HasAccessEmailPersonalise AndAlso Not m_user.getPreferencePathSignatureEmail.isNullOrEmpty AndAlso System.IO.File.Exists(m_user.getPreferencePathSignatureEmail) Then
            chkSignature.Enabled = True
            chkSignature.Checked = True
        Else
            chkSignature.Checked = False
            chkSignature.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Lists the file's regular policies and its life policies in one table, with life policy
    ''' numbers prefixed by "V" so both kinds share the PoliceNum value column. StatusOrdre puts
    ''' status 2 after all others. LPAD makes numbers sort numerically within a group, for example
    ''' "0005" before "0012".
    ''' </summary>
    Private Sub LoadPolice(NumPolice As Integer)
        Dim sqlstat As String = "(SELECT IF(LSP.PKStatusPolice <> 2,0,1) AS StatusOrdre,
CONVERT(CAST(PoliceNum AS CHAR(11)) USING utf8) AS PoliceNum,
CONVERT(CONCAT(CAST(PoliceNum AS CHAR(11)), ' - ', C.Classe,' - ',NoPolice,' (', LSP.NomCourtFR, ')') USING utf8) AS DisplayFR,
CONVERT(CONCAT(CAST(PoliceNum AS CHAR(11)), ' - ', C.Classe,' - ',NoPolice,' (', LSP.NomCourtEN, ')') USING utf8) AS DisplayEN
FROM Polices AS P
LEFT JOIN lstStatusPolice AS LSP
  ON P.FKStatusPolice = LSP.PKStatusPolice
JOIN Classes AS C
  ON P.FKClasse = C.PKClasse
WHERE FKFicheClient = {0})
UNION
(SELECT IF(LSP.PKStatusPolice <> 2,0,1) AS StatusOrdre,
CONVERT(CONCAT('V', CAST(PoliceNum AS CHAR(11))) USING utf8) AS PKPolice,
CONVERT(CONCAT('V',CAST(PoliceNum AS CHAR(11)),' - ',NoPolice,' (', LSP.NomCourtFR, ')') USING utf8) AS DisplayFR,
CONVERT(CONCAT('V',CAST(PoliceNum AS CHAR(11)),' - ',NoPolice,' (', LSP.NomCourtEN, ')') USING utf8) AS DisplayEN
FROM PoliceVie AS PV
LEFT JOIN lstStatusPolice AS LSP
  ON PV.FKStatusPolice = LSP.PKStatusPolice
WHERE FKFicheClient = {0})
ORDER BY StatusOrdre,LPAD(PoliceNum,4,0);"

        Me.bclbPolice.DataSource = G_DBConnection.GetDataTable(String.Format(sqlstat, m_PKFicheClient), False)
        ' "Display" plus the user's language code must name a returned column, DisplayFR or
        ' DisplayEN.
        Me.bclbPolice.DisplayMember = "Display" & m_user.CodeLangueCourrante
        Me.bclbPolice.ValueMember = "PoliceNum"

        Me.bclbPolice.SetCheckedItems(New List(Of String)({NumPolice.ToString}), "PoliceNum")
    End Sub
    ''' <summary>
    ''' Both log ids are set to the client file's key, which the constructor has already stored
    ''' before Load runs.
    ''' </summary>
    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
        LogInformation.ClientID = m_PKFicheClient
        LogInformation.FicheClientID = m_PKFicheClient
    End Sub
    ''' <summary>
    ''' A delegate argument that does nothing, passed where SaveFileToBD and GetFileFromBD expect a
    ''' callback.
    ''' </summary>
    Private Sub empty(ByVal arg As Object)

    End Sub
    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
        If Me.ofdBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The constructor always binds m_tbAttachement, so this branch runs only if the data
            ' source has been cleared elsewhere.
            If lstAttachement.DataSource Is Nothing Then
                Dim AttrachDT As New cEvrorenDataTable
                AttrachDT.Columns.Add(New DataColumn("PathFile", GetType(String)))
                AttrachDT.Columns.Add(New DataColumn("File", GetType(String)))
                AttrachDT.Columns.Add(New DataColumn("Extention", GetType(String)))

                lstAttachement.DataSource = AttrachDT
                lstAttachement.DisplayMember = "File"
                lstAttachement.ValueMember = "PathFile"
            End If

            With CType(lstAttachement.DataSource, DataTable).NewRow
                .Item("PathFile") = Me.ofdBrowser.FileName
                .Item("File") = IO.Path.GetFileName(ofdBrowser.FileName)
                .Item("Extention") = IO.Path.GetExtension(ofdBrowser.FileName).Replace(".", "")
                CType(lstAttachement.DataSource, DataTable).Rows.Add(.ItemArray)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Removes by index, which assumes the list shows the table rows in their stored order.
    ''' </summary>
    Private Sub btRemove_Click(sender As Object, e As EventArgs) Handles btRemove.Click
        If lstAttachement.SelectedIndex > -1 Then
            CType(lstAttachement.DataSource, DataTable).Rows.RemoveAt(lstAttachement.SelectedIndex)
        End If
    End Sub

    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub btCCMail_Click(sender As Object, e As EventArgs) Handles btCCMail.Click
        AddEmail(CheckIfCC(m_PKFicheClient))
    End Sub

    Private Sub btAssu_Click(sender As Object, e As EventArgs) Handles btAssu.Click
        AddEmail(CheckAssu(m_PKFicheClient))
    End Sub
    ''' <summary>
    ''' Shows the candidate addresses in a check-list popup and appends the chosen ones to CC,
    ''' separated by ';'. An empty candidate list shows a translated message and disables btCCMail,
    ''' whichever button made the call.
    ''' </summary>
    Private Sub AddEmail(ByVal tableMail As cEvrorenDataTable)
        If tableMail.Rows.Count > 0 Then
            Dim lstEmail As List(Of String)
            Using popUpMail As New frmPopupCheckListBox("Adresse en CC")
                popUpMail.chklbChoix.DataSource = tableMail
                popUpMail.chklbChoix.DisplayMember = "Display"
                popUpMail.chklbChoix.ValueMember = "eMail"
                popUpMail.BackColor = Me.BackColor
                popUpMail.ShowDialog()
                If popUpMail.DialogResult = Windows.Forms.DialogResult.OK Then
                    lstEmail = popUpMail.chklbChoix.getLstChecked("eMail")
                End If
            End Using
            If lstEmail IsNot Nothing AndAlso lstEmail.Count > 0 Then
                Dim AlreayHere As String
                AlreayHere = txtCC.Text.Trim
                If AlreayHere.isNullOrEmpty = False AndAlso lstEmail.Count > 0 Then
                    AlreayHere = AlreayHere & ";"
                End If
                txtCC.Text = AlreayHere & String.Join(";", lstEmail.ToArray)
            End If
        Else
            MsgBox(GetTraduction("CustomStringListeCourrielVide", StripName(Me.Name), CType(m_user.LangueCourrante, e_LangueCode)))
            btCCMail.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Returns the active company contacts (admin, sous and sin addresses) for the file's branch,
    ''' plus active normal employees. Employees get order 1000000, so they sort after the companies.
    ''' UNION drops duplicate rows, and the result is ordered by FirstOrder and then Display.
    ''' </summary>
    Private Function CheckAssu(ByVal ClientID As Integer) As cEvrorenDataTable
        Dim sqlStat As String = "SELECT DISTINCT CD.`AdminEmail` AS eMail, CONCAT(CD.`NomMoyenFR`,' Admin: ', CD.`AdminEmail`) AS Display, CD.DisplayOrder AS FirstOrder
FROM CieDetails AS CD
JOIN FicheClient AS FC
  ON FC.PKFicheClient = {0}
  AND CD.FKSuccursale = FC.FKSucc
WHERE TRIM(IFNULL(CD.`AdminEmail`, '')) <> ''
  AND CD.FKMode = 1
  AND CD.`Active`
UNION   
SELECT DISTINCT CD.`SousEmail`, CONCAT(CD.`NomMoyenFR`,' Sous: ', CD.`SousEmail`) AS Display, CD.DisplayOrder
FROM CieDetails AS CD
JOIN FicheClient AS FC
  ON FC.PKFicheClient = {0}
  AND CD.FKSuccursale = FC.FKSucc
WHERE TRIM(IFNULL(CD.`SousEmail`, '')) <> ''
  AND CD.FKMode = 1
  AND CD.`Active`
UNION  
SELECT DISTINCT CD.`SinEmail`, CONCAT(CD.`NomMoyenFR`,' Sin: ', CD.`SinEmail`) AS Display, CD.DisplayOrder
FROM CieDetails AS CD
JOIN FicheClient AS FC
  ON FC.PKFicheClient = {0}
  AND CD.FKSuccursale = FC.FKSucc
WHERE TRIM(IFNULL(CD.`SinEmail`,'')) <> ''
  AND CD.FKMode = 1
  AND CD.`Active`
UNION  
SELECT EmailFusion, CONCAT('Employe: ',REPLACE(Prenom,'.',''),' ',Nom) AS Display, 1000000
FROM Employers 
WHERE TRIM(`EmailFusion`) <> '' 
  AND EstActif 
  AND TypeEmployer = 'Normal'
GROUP BY EmailFusion
ORDER BY FirstOrder, Display"

        Return G_DBConnection.GetDataTable(String.Format(sqlStat, ClientID), False)
    End Function
    ''' <summary>
    ''' Returns the clients' addresses first (order -1), skipping the main address of clients whose
    ''' FKRelIndividu is 1. Then come the company contacts and the financier addresses (order 10000)
    ''' for the file's policies. A policy counts only if its status is not 2, its balance is
    ''' non-zero, or its due date is later than two months before today.
    ''' </summary>
    Private Function CheckIfCC(ByVal ClientID As Integer) As cEvrorenDataTable
        Dim sqlstat As String = "SELECT EM.eMail, CONCAT(TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')))),' Courriel: ', EM.eMail) AS Display, -1 AS FirstOrder
FROM Clients AS C
JOIN eMail AS EM
  ON EM.FKClient = C.PKClient
WHERE IF(C.FKRelIndividu = 1, NOT EM.Main, TRUE)
  AND C.FKFicheClient = {0}
UNION
SELECT DISTINCT CD.`AdminEmail`, CONCAT(CD.`NomMoyenFR`,' Admin: ', CD.`AdminEmail`) AS Display, CD.DisplayOrder
FROM CieDetails AS CD
JOIN FicheClient AS FC
  ON FC.PKFicheClient = {0}
JOIN Polices AS P
  ON P.FKFicheClient = FC.PKFicheClient
  AND CD.PKCieDetail = P.FKCie
  AND (P.`FKStatusPolice` <> 2 OR P.`Solde` <> 0 OR DATE(P.`DateEcheance`) > DATE(NOW()) - INTERVAL 2 MONTH)
WHERE CD.`AdminEmail` IS NOT NULL
UNION   
SELECT DISTINCT CD.`SousEmail`, CONCAT(CD.`NomMoyenFR`,' Sous: ', CD.`SousEmail`) AS Display, CD.DisplayOrder
FROM CieDetails AS CD
JOIN FicheClient AS FC
  ON FC.PKFicheClient = {0}
JOIN Polices AS P
  ON P.FKFicheClient = FC.PKFicheClient
  AND CD.PKCieDetail = P.FKCie
  AND (P.`FKStatusPolice` <> 2 OR P.`Solde` <> 0 OR DATE(P.`DateEcheance`) > DATE(NOW()) - INTERVAL 2 MONTH)
WHERE CD.`SousEmail` IS NOT NULL
UNION  
SELECT DISTINCT CD.`SinEmail`, CONCAT(CD.`NomMoyenFR`,' Sin: ', CD.`SinEmail`) AS Display, CD.DisplayOrder
FROM CieDetails AS CD
JOIN FicheClient AS FC
  ON FC.PKFicheClient = {0}
JOIN Polices AS P
  ON P.FKFicheClient = FC.PKFicheClient
  AND CD.PKCieDetail = P.FKCie
  AND (P.`FKStatusPolice` <> 2 OR P.`Solde` <> 0 OR DATE(P.`DateEcheance`) > DATE(NOW()) - INTERVAL 2 MONTH)
WHERE CD.`SinEmail` IS NOT NULL
UNION
SELECT DISTINCT F.`EMail`, CONCAT(F.`NomMoyenFR`, ' ', F.`EMail`) AS Display, 10000
FROM Polices AS P
JOIN `Financiers` AS F
  ON P.`FKFinancier` = F.`PKFinancier`
  AND IFNULL(EMail,'') <> ''
WHERE P.FKFicheClient = {0}
  AND (P.`FKStatusPolice` <> 2 OR P.`Solde` <> 0 OR DATE(P.`DateEcheance`) > DATE(NOW()) - INTERVAL 2 MONTH)
ORDER BY FirstOrder, Display"

        Return G_DBConnection.GetDataTable(String.Format(sqlstat, ClientID), False)
    End Function
    ''' <summary>
    ''' Dropped files are attached as they are. A dropped stored document with a numeric FileId is
    ''' downloaded to the temp folder and attached by SaveFileAndGetName.
    ''' </summary>
    Private Sub lstAttachement_DragDrop(sender As Object, e As DragEventArgs) Handles lstAttachement.DragDrop
        Dim FileList As List(Of String)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            FileList = New List(Of String)
            FileList.AddRange(CType(e.Data.GetData(DataFormats.FileDrop), String()).ToList)
            For Each fl In FileList
                Me.AjoutAttachement(fl)
            Next

        ElseIf e.Data.GetDataPresent(GetType(SansPapierDragDrop)) Then
            Dim sansPapierObj As SansPapierDragDrop = e.Data.GetData(GetType(SansPapierDragDrop))
            Dim FilePath As String
            If IsNumeric(sansPapierObj.FileId) Then
                FilePath = SaveFileAndGetName(sansPapierObj.FileId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads one FilesSansPapier document into the temporary folder under a free name, runs the
    ''' conversion helper on it, and attaches the written path. FileType "B2B2C" is refused. For
    ''' example, FileName "Rapport.pdf" with FileType "pdf" becomes ".pdf" and "Rapport", and is
    ''' then saved as "Rapport.pdf", "Rapport0.pdf" and so on.
    ''' </summary>
    Private Function SaveFileAndGetName(ByVal PKFile As String) As String
        Dim FULLFilePathNAME As String
        Dim FilePathNAME As String = ""
        Dim FileToDownload As FileStream
        Dim fType As String
        Dim Fichier As String
        Dim sql As String

        sql = "SELECT FileName, FileID, FileType, FilesDate
FROM FilesSansPapier
WHERE PKFile = {0};"

        Dim FileDT As DataTable = G_DBConnection.GetDataTable(String.Format(sql, PKFile), False)
        ' Assumes the key exists; an empty result fails at Rows(0).
        Dim row As DataRow = FileDT.Rows(0)
        Dim dynFichier As MemoryStream

        If row.Item("FileType").ToString = "B2B2C" Then
            cMessageBox.Show(GetTraduction("CusTomStringCantTrasnferCall", Me.Name, CType(m_user.LangueCourrante, e_LangueCode)), e_Langue.Français)
            Return Nothing
        Else

            Fichier = row.Item("FileName").ToString
            fType = row.Item("FileType").ToString
        End If

        If fType.Contains(".") = False Then
            fType = "." & fType
        End If

        ' When the name contains the extension, the last characters, as many as the extension is
        ' long, are removed, so the extension is not doubled when it is joined back.
        If InStr(Fichier, fType) > 0 Then
            Fichier = Fichier.Substring(0, Fichier.Length - fType.Length)
        End If

        If fType.Trim <> "" And Fichier.Trim <> "" Then
            FilePathNAME = GetNextFileName(g_FolderIntermediaireTemp, Fichier, fType, True, False)
        Else
            MsgBox(GetTraduction(Me.Name, m_CustomString, "CustomStringRenommerLeFicherPourLOuvrir", m_user.GetLangueCode))
            Return Nothing
        End If

        If System.IO.File.Exists(FilePathNAME) Then System.IO.File.Delete(FilePathNAME)

        ' CreateNew throws if the file exists, which is why any leftover file is deleted just
        ' before.
        FileToDownload = New FileStream(FilePathNAME, FileMode.CreateNew)

        ' The content is stored in a chunk table whose name ends with the year and month of
        ' FilesDate, formatted as yyyy_MM.
        dynFichier = G_DBConnection.GetFileFromBD(CInt(row.Item("FileID")), "FilesSansPapierChunk" & CDate(row.Item("FilesDate")).ToString("yyyy_MM"), AddressOf empty, "")

        dynFichier.Seek(0, SeekOrigin.Begin)
        dynFichier.WriteTo(FileToDownload)

        dynFichier.Close()
        FileToDownload.Close()

        LibreOffice.Wait(1)
        LibreOffice.Fichier_FODT_RTF_ToPDF(FilePathNAME, False)
        LibreOffice.Wait(1)
        If Not FilePathNAME.isNullOrEmpty Then AjoutAttachement(FilePathNAME)

        Return FULLFilePathNAME
    End Function
    ''' <summary>
    ''' Returns path + name + counter + extension joined with no separator, so path must end with
    ''' one. Existing names are tried with counter "", "0", "1", and so on. With KeepOldFile False,
    ''' the existing file is deleted and its name reused, unless it is locked, in which case the
    ''' counter moves on.
    ''' </summary>
    Private Function GetNextFileName(path As String, ByVal FileName As String, Optional ByVal Extention As String = ".pdf", Optional ByVal KeepOldFile As Boolean = True, Optional ByVal KeepSpace As Boolean = False) As String
        Dim bExit As Boolean
        FileName = FileName.ValideFileName(KeepSpace)

        Dim files() As String = {path, FileName, "", Extention}

        bExit = False
        ' Aller chercher un nom de fichier qui existe pas
        IO.Directory.CreateDirectory(path)
        While bExit = False
            If FileIO.FileSystem.FileExists(Join(files, "")) Then
                'Le fichier existe
                If KeepOldFile Then
                    'Enregistrer UN nouveau fichier et gérer le numéro de version
                    If files(2).ToString = "" Then
                        files(2) = "0"
                    Else
                        files(2) = CInt(files(2)) + 1
                    End If
                Else
                    'Enlever le fichier et utiliser le même nom de fichier
                    Try
                        Kill(Join(files, ""))
                        bExit = True
                    Catch ex As Exception
                        ' Fichier en cours d'utilisation => 'Verrou Exclusif'
                        If files(2).ToString = "" Then
                            files(2) = "0"
                        Else
                            files(2) = CInt(files(2)) + 1
                        End If
                    End Try

                End If
            Else
                'Le Fichier n'existe pas
                bExit = True
            End If
        End While
        Return Join(files, "")
    End Function
    ''' <summary>
    ''' Shows the same copy or move effect for dropped files and for stored documents; any other
    ''' data is refused.
    ''' </summary>
    Private Sub lstAttachement_DragEnter(sender As Object, e As DragEventArgs) Handles lstAttachement.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            If e.KeyState = 9 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        ElseIf e.Data.GetDataPresent(GetType(SansPapierDragDrop)) Then
            If e.KeyState = 9 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Open is allowed only while an attachment is selected, which btOpen_Click relies on when it
    ''' reads SelectedItem.
    ''' </summary>
    Private Sub lstAttachement_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAttachement.SelectedIndexChanged
        If lstAttachement.Items.Count > 0 AndAlso lstAttachement.SelectedIndex > -1 Then
            btOpen.Enabled = True
        Else
            btOpen.Enabled = False
        End If
    End Sub
    Private Sub btOpen_Click(sender As Object, e As EventArgs) Handles btOpen.Click

        Dim rowSelected As DataRow = CType(lstAttachement.SelectedItem, DataRowView).Row
        Dim FilePath As String = rowSelected.Item("PathFile").ToString
        ' Opens the file with the application Windows associates with it.
        System.Diagnostics.Process.Start(FilePath)
    End Sub
    ''' <summary>
    ''' Text chosen in the selector is added to the end of the body on a new line, and the subject
    ''' is filled only when empty.
    ''' </summary>
    Private Sub btImportText_Click(sender As Object, e As EventArgs) Handles btImportText.Click
        Dim frmMessage As New frmMessageSelector(m_user, "Courriel")
        frmMessage.ShowDialog(Me)
        If frmMessage.DialogResult = Windows.Forms.DialogResult.OK Then
            If txtBody.Text.isNullOrEmpty Then
                txtBody.Text = frmMessage.GetTexte
            Else
                txtBody.Text = txtBody.Text & vbCrLf & frmMessage.GetTexte
            End If
            If txtSujet.Text.Trim = "" Then txtSujet.Text = frmMessage.GetSujet
        End If
    End Sub
End Class
