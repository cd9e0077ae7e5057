' Saves Outlook mail items that the user drops or has selected as .msg files in a folder under
' g_FolderIntermediaireUser, and returns their paths. GetMails chooses between one item and
' several based on the line count of the drop text. For one item, GetMail parses the text and
' saves the first selected item; for several, every mail in the active explorer's selection is
' saved. Both get an Outlook.Application object through GetObject and name each file after the
' subject (aucun when empty) through GetNextFileName. Both wrap any lookup failure in
' OutlookRequestNotFoundException.
Imports BelmeRen

'*** IntegrationOutlook
Public Class OutlookIntegration

  Private Shared TransferedPath As String = mEvroren.g_FolderIntermediaireUser + "DocTrf\"
  Private Shared PathMail As String = mEvroren.g_FolderIntermediaireUser + "outlookMail\"
  Public Shared DragEnterKey As String = "RenPrivateMessages"
  Public Shared Function GetMail(ByVal dropString As String) As String
    Dim mailData As Hashtable = ParseOutlookDropData(dropString)
    Dim mail As Microsoft.Office.Interop.Outlook.MailItem = FindOutlookItem(mailData)
    Dim path As String = String.Empty
    If Not IsNothing(mail) Then
      Dim name As String = mail.Subject
      If name.IsNullOrEmpty() Then
        name = "aucun"
      End If
      path = ModuleGeneral.GetNextFileName(OutlookIntegration.PathMail, name, ".msg")
      mail.SaveAs(path)
    End If
    Return path
  End Function
  Public Shared Function GetMails(ByVal dropString As String) As List(Of String)
    ' More than two CRLF-separated lines counts as several items; those are then taken from the
    ' current selection, not from the text.
    Dim spt = Split(dropString, Chr(13) & Chr(10))
    Dim path As String = String.Empty
    Dim lstPath As New List(Of String)
    Dim name As String
    If spt.Count > 2 Then
      For Each mail As Microsoft.Office.Interop.Outlook.MailItem In FindOutlookSelectedItems()
        name = mail.Subject
        If name.IsNullOrEmpty() Then
          name = "aucun"
        End If
        path = ModuleGeneral.GetNextFileName(OutlookIntegration.PathMail, name, ".msg")
        mail.SaveAs(path)
        lstPath.Add(path)
      Next
    Else
      path = GetMail(dropString)
      If path <> String.Empty Then
        lstPath.Add(path)
      End If
    End If
    Return lstPath
  End Function

  ''' <summary>
  ''' The first line holds tab-separated key names and the second their values, paired by position.
  ''' Fewer than two lines or fewer values than keys throws IndexOutOfRangeException, and a repeated
  ''' key makes Hashtable.Add throw.
  ''' </summary>
  Private Shared Function ParseOutlookDropData(ByVal data As String) As Hashtable
    Dim stringArr As String() = data.Split(New [Char]() {vbLf})
    Dim keyNames As String() = stringArr(0).Split(New [Char]() {vbTab})
    Dim values As String() = stringArr(1).Split(New [Char]() {vbTab})

    Dim pairs As New Hashtable()

    Dim count As Integer = 0
    While count < keyNames.Length
        pairs.Add(keyNames(count), values(count))
        count += 1
    End While

    Return pairs
  End Function

  Private Shared Function FindOutlookItem(ByVal mailData As Hashtable) As Microsoft.Office.Interop.Outlook.MailItem

    Dim mail As Microsoft.Office.Interop.Outlook.MailItem
    Try
      Dim OutlookApp = CType(GetObject("", "Outlook.Application"), Microsoft.Office.Interop.Outlook.Application)
      Dim explorer = OutlookApp.ActiveExplorer()
      ' Outlook collections are 1-based, so this is the first selected item; a selected item that
      ' is not a MailItem fails the conversion and is wrapped like any other error.
      mail = explorer.Selection(1)
    Catch ex As System.Exception
      Throw New OutlookRequestNotFoundException(ex)
    End Try
    Return mail
  End Function
  Private Shared Function FindOutlookSelectedItems() As List(Of Microsoft.Office.Interop.Outlook.MailItem)

    Dim mail As List(Of Microsoft.Office.Interop.Outlook.MailItem)
    Try
      Dim OutlookApp = CType(GetObject("", "Outlook.Application"), Microsoft.Office.Interop.Outlook.Application)
      Dim explorer = OutlookApp.ActiveExplorer()
      mail = New List(Of Microsoft.Office.Interop.Outlook.MailItem)
      For Each mailItem In explorer.Selection
        ' Non-mail items in the selection are skipped rather than failing.
        If TypeOf mailItem Is Microsoft.Office.Interop.Outlook.MailItem Then
          mail.Add(mailItem)
        End If
      Next

    Catch ex As System.Exception
      Throw New OutlookRequestNotFoundException(ex)
    End Try
    Return mail
  End Function

End Class
Public Class OutlookRequestNotFoundException : Inherits Exception
  Private _ex As Exception
  Public Sub New(ByVal ex As Exception)
    _ex = ex
  End Sub


End Class
