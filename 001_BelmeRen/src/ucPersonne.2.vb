Imports System.Windows.Forms
Imports BelmeRen.Windows

Partial Public Class ucPersonne
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub ChangeToAddPrincEventHandler(ByRef sender As ucPersonne)
    Public Delegate Sub ExtendEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    Public Delegate Sub MinimizeEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    Public Delegate Sub DisplaySizeChangeEventHandler(ByVal Position As Integer, ByVal HeightModifier As Integer)
    Public Delegate Sub DeleteMeEventHandler(ByVal Position As Integer, ByVal Height As Integer, ByVal PkClient As Integer)

    Public Delegate Sub SMSClickEventHandler(ByVal PhoneNumber As String)
    Public Delegate Sub C2CClickEventHandler(ByVal PhoneNumber As String)

#Region "MiniMize/Extend"
    Private Sub ucbtDown_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ExtendMe()
    End Sub

    Private Sub ucbtUp_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        MinimizeMe()
    End Sub
#End Region

    Private Sub selectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf (sender) Is EvrorenCombobox AndAlso CType(sender, EvrorenCombobox).HisInError Then
            CType(sender, EvrorenCombobox).SetInError(False)
        End If
    End Sub

    Private Sub btCopyAdress_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mParent As Form = Me.ParentForm
        ' The event is raised only when the parent form's full type name is one of these two; any
        ' other host form gets nothing.
        If mParent.GetType.ToString = "Intermediare.frmClientPersonnel" Or mParent.GetType.ToString = "Intermediare.frmClientCommercial" Then
            RaiseEvent ChangeToAddPrinc(Me)
        End If
    End Sub

    Private Sub btChangRel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Relation 1 and the current relation are left out, so the list holds only other choices.
        Dim DTRelation As DataTable = mEvroren.G_DBConnection.GetDataTable("SELECT PKRelIndividu, DescFR, DescEN FROM LstRelationIndividu WHERE Active AND PKRelIndividu <> 1 AND PKRelIndividu <> " & PKRelIndividus, False)

        If DTRelation.Rows.Count > 0 Then
            ' The display column name is built from the user's language code, so that code must
            ' match one of the selected Desc columns.
            Dim frmDropDown As New frmPopupDropDown(m_user, GetTraduction("CustomStringChangeRelation", m_ParentFormName, m_user.LangueCourrante), DTRelation, "Desc" & m_user.CodeLangueCourrante, "PKRelIndividu", GetTraduction("CustomStringChangeRelation", m_ParentFormName, m_user.LangueCourrante))
            If frmDropDown.ShowDialog() = DialogResult.OK Then
                PKRelIndividus = CInt(frmDropDown.cboList.SelectedValue)
                Title = DirectCast(frmDropDown.cboList.SelectedItem, DataRowView).Row("Desc" & m_user.CodeLangueCourrante).ToString
            Else
                Exit Sub
            End If
        Else
            ' With no other relation available, a message is shown and the relation and title stay
            ' unchanged.
            MsgBox(GetTraduction("CustomStringAucuneRelation", m_ParentFormName, m_user.LangueCourrante))
            Exit Sub
        End If
    End Sub

    Private Sub btChangeTypeClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If cMessageBox.Show(GetTraduction("CustomStringSureDeChangerType", m_ParentFormName, m_user.LangueCourrante), MessageBoxButtons.YesNo, e_Langue.Français) = Windows.Forms.DialogResult.Yes Then
            ' The client row is matched on m_PKPersonne. The yellow back colour follows the update
            ' call.
            mEvroren.G_DBConnection.Update("Clients", New Collections.Generic.Dictionary(Of String, String) From {{"TypeClient", "Commercial"}}, "PKClient = " & m_PKPersonne, False)
            btChangeTypeClient.BackColor = Color.Yellow
        End If
    End Sub

    ''' <summary>
    ''' Requests from the child phone control go to the host with the number unchanged.
    ''' </summary>
    Private Sub ucpcNumber_CallNumber(ByVal Number As String)
        RaiseEvent C2CClick(Number)
    End Sub

    Private Sub ucpcNumber_ShowSMSConvo(ByVal Number As String)
        RaiseEvent SMSClick(Number)
    End Sub

End Class
