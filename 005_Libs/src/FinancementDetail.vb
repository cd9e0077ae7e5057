' Writes a status onto one financing transfer detail. Only the Process status also records the
' local completion time and the user; other statuses change just the status column.
Imports BelmeRen

Public Class FinancementDetail
    Public Shared Sub UpdateStatus(pkFinacementTransfertDetails As Integer, financementDetailsStatus As FinancementDetailsStatus, userID As Integer)
        Dim values As New Dictionary(Of String, String)
        values.Add("FKFinancementTransfertDetailsStatus", CInt(financementDetailsStatus).ToString)
        If financementDetailsStatus = FinancementDetailsStatus.Process Then
            values.Add("CompletedOn", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            values.Add("FKCompletedOnByUserID", userID.ToString)
        End If
        mEvroren.G_DBConnection.Update("FinancementTransfertDetails", values, "PKFinancementTransfertDetails = " + pkFinacementTransfertDetails.ToString, False)
    End Sub

End Class
