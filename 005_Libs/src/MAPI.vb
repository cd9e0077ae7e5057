Imports System.IO

''' <summary>
''' Hands a new mail to the PC's mail program (Simple MAPI on Windows). Here the message is
''' written as an .eml file in the user's outlookMail folder: SendMailPopup opens it in the mail
''' program, SendMailDirect leaves it there to be sent.
''' </summary>
Public Class MAPI
    Private ReadOnly m_To As New List(Of String)
    Private ReadOnly m_CC As New List(Of String)
    Private ReadOnly m_Attachments As New List(Of String)

    Public Sub AddRecipientTo(ByVal email As String)
        m_To.Add(email)
    End Sub

    Public Sub AddRecipientCC(ByVal email As String)
        m_CC.Add(email)
    End Sub

    Public Sub AddAttachment(ByVal path As String)
        m_Attachments.Add(path)
    End Sub

    Public Function SendMailPopup(ByVal subject As String, ByVal body As String) As String
        Dim path As String = WriteMessage(subject, body, True)
        Try
            Process.Start(path)
        Catch ex As Exception
        End Try
        Return path
    End Function

    Public Function SendMailDirect(ByVal subject As String, ByVal body As String) As String
        Return WriteMessage(subject, body, False)
    End Function

    Private Function WriteMessage(ByVal subject As String, ByVal body As String, ByVal draft As Boolean) As String
        Using msg As New Net.Mail.MailMessage()
            For Each address As String In m_To
                msg.To.Add(address.Replace(";", ","))
            Next
            For Each address As String In m_CC
                msg.CC.Add(address)
            Next
            For Each path As String In m_Attachments
                msg.Attachments.Add(New Net.Mail.Attachment(path))
            Next
            msg.From = New Net.Mail.MailAddress("mapi@localhost")
            msg.Subject = subject
            msg.Body = body
            If draft Then msg.Headers.Add("X-Unsent", "1")
            Dim folder As String = mEvroren.g_FolderIntermediaireUser & "outlookMail\"
            Directory.CreateDirectory(folder)
            Dim client As New Net.Mail.SmtpClient() With {.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = folder}
            client.Send(msg)
            Return Directory.GetFiles(folder, "*.eml").OrderByDescending(Function(f) File.GetLastWriteTime(f)).First()
        End Using
    End Function
End Class
