''' <summary>
''' Lists the open tasks of type 'Soumission' or 'Relance' (not archived) assigned to the current
''' user as stacked ucMyActivity controls. When rbAll is checked, tasks assigned to three fixed
''' employee keys are included too. The list is rebuilt whenever SetUser is assigned or either radio
''' button changes, and each child's ActiviteSelected is re-raised as Activityed. Radio changes have
''' no effect until SetUser has been assigned.
''' </summary>
Public Class ucMineTeamActivite

    Private MyUser As cEmployee
    Public WriteOnly Property SetUser() As cEmployee
        Set(ByVal value As cEmployee)
            MyUser = value
            ' Assigning the user loads the list immediately.
            GetActivityChek()
        End Set
    End Property

    Private Sub rbMine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMine.CheckedChanged, rbAll.CheckedChanged
        ' Radio events can fire before a user has been set, so nothing is queried until then.
        If Not MyUser Is Nothing Then
            GetActivityChek()
        End If
    End Sub

    Private Sub GetActivityChek()
        ' The old rows are cleared first so a reload does not stack on top of them.
        clearPanel()
        Dim SQL As String
        Dim dtDATA As cEvrorenDataTable
        Dim ucAct As ucMyActivity
        Dim dRow As DataRow
        Dim empNum As List(Of String)
        Dim curH As Integer

        empNum = New List(Of String)
        empNum.Add(MyUser.ID.ToString)
        SQL = "SELECT DISTINCT PkTache " & vbCrLf & _
              "FROM Taches AS T" & vbCrLf & _
              "JOIN TachesSousType AS TST" & vbCrLf & _
              "  ON TST.`FkType` = T.`FkType`" & vbCrLf & _
              "  AND TST.`PkSousType` = T.`FkSousType`" & vbCrLf & _
              "JOIN TachesAQui AS TAQ" & vbCrLf & _
              "  ON TAQ.`FkTache` = T.`PkTache`" & vbCrLf & _
              "WHERE TST.`CodeType` IN ('Soumission','Relance')" & vbCrLf & _
              "  AND TAQ.`FkEmployerAQui` IN ({0})" & vbCrLf & _
              "  AND ArchiveTache = 0"
        If rbAll.Checked Then
            ' With user 7 the IN list becomes "7,21,20,3".
            empNum.Add("21")
            empNum.Add("20")
            empNum.Add("3")
        End If

        dtDATA = G_DBConnection.GetDataTable(String.Format(SQL, Join(empNum.ToArray, ",")), False)
        curH = 0
        For Each dRow In dtDATA.Rows
            ucAct = New ucMyActivity
            ucAct.SetUser = MyUser
            ucAct.LoadActivite(dRow("PkTache"))
            ' The AutoScrollMargin width is subtracted from each row's width so rows fit inside
            ' the panel.
            ucAct.Width = pnlActivite.Width - pnlActivite.AutoScrollMargin.Width
            ucAct.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            With ucAct
                .Location = New Point(0, curH)
                AddHandler .ActiviteSelected, AddressOf ActiviteSelected
                pnlActivite.Controls.Add(ucAct)
                ' curH accumulates the row heights plus one pixel, stacking the rows with a 1 px
                ' gap.
                curH = curH + ucAct.Height + 1
            End With
        Next
    End Sub

    Private Sub ActiviteSelected(ByRef activite As TaskInterpreter)
        RaiseEvent Activityed(activite)
    End Sub

    Private Sub clearPanel()
        Dim UcAct As ucMyActivity
        ' Handlers are detached before disposal so disposed rows no longer reach ActiviteSelected.
        For Each UcAct In pnlActivite.Controls
            RemoveHandler UcAct.ActiviteSelected, AddressOf ActiviteSelected
        Next
        Dim oldCtrls(pnlActivite.Controls.Count - 1) As Control
        ' The controls are copied to an array before Clear, so they can be disposed after removal
        ' without changing the collection while it is enumerated.
        pnlActivite.Controls.CopyTo(oldCtrls, 0)
        pnlActivite.Controls.Clear()
        For Each oldCtrl As Control In oldCtrls
            oldCtrl.Dispose()
        Next
    End Sub

    Public Event Activityed(ByRef activite As TaskInterpreter)

End Class
