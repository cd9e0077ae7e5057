' Part of a user control for one client record: asks the user to confirm before switching the
' client's TypeClient to "Personnel", opens a modal address-management form for the same
' m_PKPersonne, and relays call and SMS requests from the ucpcNumber child control as the C2CClick
' and SMSClick events.
Partial Public Class ucCompagnie
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub C2CClickEventHandler(ByVal PhoneNumber As String)
    Public Delegate Sub DeleteMeEventHandler(ByVal Position As Integer, ByVal Height As Integer, ByVal PkClient As Integer)
    Public Delegate Sub DisplaySizeChangeEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    Public Delegate Sub ExtendEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    Public Delegate Sub MinimizeEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    Public Delegate Sub SMSClickEventHandler(ByVal PhoneNumber As String)

    Private Sub btChangeTypeClient_Click(sender As Object, e As EventArgs) Handles btChangeTypeClient.Click

        ' Both the prompt text and the message box use the user's current language.
        Dim sTraduction As String = mEvroren.GetTraduction("CustomStringSureDeChangerType", m_ParentFormName, CType(m_user.LangueCourrante, e_LangueCode))
        If cMessageBox.Show(sTraduction, MessageBoxButtons.YesNo, m_user.LangueCourrante) = Windows.Forms.DialogResult.Yes Then
            ' Only the Clients row whose PKClient equals m_PKPersonne is updated, and then the
            ' button turns yellow; answering No changes nothing.
            G_DBConnection.Update("Clients", New Dictionary(Of String, String) From {{"TypeClient", "Personnel"}}, "PKClient = " & CStr(m_PKPersonne), False)
            btChangeTypeClient.BackColor = Color.Yellow
        End If
    End Sub

    Private Sub btGestionAddresse_Click(sender As Object, e As EventArgs) Handles btGestionAddresse.Click
        ' Using disposes the form once ShowDialog returns, so this click blocks until it is
        ' closed.
        Using frmTemp As New frmGestionAddresse(m_user, m_PKPersonne)
            frmTemp.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The number is passed on unchanged; dialling happens in the C2CClick handler.
    ''' </summary>
    Private Sub ucpcNumber_CallNumber(Number As String) Handles ucpcNumber.CallNumber
        RaiseEvent C2CClick(Number)
    End Sub

    Private Sub ucpcNumber_ShowSMSConvo(Number As String) Handles ucpcNumber.ShowSMSConvo
        RaiseEvent SMSClick(Number)
    End Sub
End Class
