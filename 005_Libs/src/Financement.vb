' Matches financing payment details to policies and applies them. TreatDownload asks each
' financier with an integration for payments since its last request, then hands every Loaded
' detail to TreatEncaissements. For each detail, FindPolices selects policies by contract number
' and financier, then narrows them with a DataView filter. A single match goes to
' ApplyEncaissement, while none or several mark the detail InError. ApplyEncaissement marks the
' detail Process and closes its transfer once every sibling detail is Process.
Imports BelmeRen

Public Class Financement

    ''' <summary>
    ''' Returns Nothing when the detail key is unknown; otherwise it returns a view of candidate
    ''' policies. Unless forTacheAutomatique is set, the user's branch and module clauses restrict
    ''' the search; the automatic task replaces them with 1=1.
    ''' </summary>
    Public Shared Function FindPolices(ByRef connexion As cConnectDatabase, user As cEmployee, pKFinancementTransfertDetails As Integer, forTacheAutomatique As Boolean) As DataView
        Using dt As cEvrorenDataTable = connexion.GetDataTable("SELECT * FROM FinancementTransfertDetails JOIN FinancementTransfert ON FinancementTransfert.PKFinancementTransfert = FinancementTransfertDetails.FKFinancementTransfert WHERE PKFinancementTransfertDetails = " & pKFinancementTransfertDetails, False)
            If dt.Rows.Count > 0 Then
                Dim rowDetails As DataRow = dt.Rows(0)
                Using result As cEvrorenDataTable = connexion.GetDataTable("SELECT * FROM Polices WHERE (NoContractFinancement = '" + MySql.Data.MySqlClient.MySqlHelper.EscapeString(rowDetails("NoContractFinancement").ToString) + "') AND FKFinancier = " + rowDetails("FKFinancier").ToString + " AND (" + If(forTacheAutomatique = False, user.UserAvailableSuccursales("FKSuccursales"), "1=1").ToString() + ") AND (" + If(forTacheAutomatique = False, user.UserAvailableModule("FKModule"), "1=1").ToString + ")", False)
                    ' Filters accumulate in requestList, so each RowFilter repeats the earlier
                    ' conditions. For example, NoPoliceAssureur "P1", an empty FKCies and FKClasse
                    ' "3" give "NoPolice = 'P1' AND FKClasse = '3'".
                    If result.Rows.Count > 1 Then
                        Dim requestList As New List(Of String)
                        FilterPoliceList(result, requestList, "NoPolice", rowDetails("NoPoliceAssureur").ToString)
                        FilterPoliceList(result, requestList, "FKCies", rowDetails("FKCies").ToString)
                        FilterPoliceList(result, requestList, "FKClasse", rowDetails("FKClasse").ToString)
                    End If
                    ' The DefaultView carries any RowFilter set above, so the caller counts only
                    ' the rows left after filtering.
                    Return result.DefaultView
                End Using
            End If
            Return Nothing
        End Using

    End Function

    Private Shared Sub FilterPoliceList(ByRef polices As cEvrorenDataTable, ByRef listOfFilter As List(Of String), columnName As String, columnValue As String)
        ' Rows.Count counts the whole table, which a RowFilter does not shrink. Once the table has
        ' two or more rows, every non-empty value therefore adds its condition.
        If polices.Rows.Count > 1 AndAlso columnValue.IsNullOrEmpty = False Then
            listOfFilter.Add(String.Format("{0} = '{1}'", columnName, columnValue))
            polices.DefaultView.RowFilter = String.Join(" AND ", listOfFilter)
        End If
    End Sub

    ''' <summary>
    ''' Only CompletedOn is written; the transfer counts as closed once that date is set.
    ''' </summary>
    Public Shared Sub SetAsClose(pkFinancementTransfert As Integer, completeDate As Date, userID As Integer)
        Dim values As New Dictionary(Of String, String)
        values.Add("CompletedOn", completeDate.ToMysqlDateTimeString())
        mEvroren.G_DBConnection.Update("FinancementTransfert", values, "PkFinancementTransfert = " + pkFinancementTransfert.ToString, False)
    End Sub

    Public Shared Sub ApplyEncaissement(ByRef user As cEmployee, pkFinancementTransfert As Integer, pkFinancementTransfertDetails As Integer, policeNum As Integer, fKFicheClient As Integer)
        ' A missing operation ID means the payment could not be applied, and the detail is flagged
        ' InError instead.
        Dim operationID As Integer? = Police.ApplyFinancementOperation(user, policeNum, fKFicheClient, pkFinancementTransfertDetails)
        If operationID.HasValue Then
            FinancementDetail.UpdateStatus(pkFinancementTransfertDetails, FinancementDetailsStatus.Process, user.ID)
            ' The count runs after this detail is set to Process, so a zero means every detail of
            ' the transfer, this one included, is processed. Only then is the transfer closed.
            If Integer.Parse(mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM FinancementTransfertDetails  WHERE  FKFinancementTransfertDetailsStatus <> " + CInt(FinancementDetailsStatus.Process).ToString + " AND FKFinancementTransfert = " + pkFinancementTransfert.ToString).ToString) = 0 Then
                Financement.SetAsClose(pkFinancementTransfert, DateTime.Now, user.ID)
            End If
        Else
            FinancementDetail.UpdateStatus(pkFinancementTransfertDetails, FinancementDetailsStatus.InError, user.ID)
        End If
    End Sub

    Public Shared Sub TreatEncaissements(connexion As cConnectDatabase, user As cEmployee, forTacheAutomatique As Boolean, particularFinancier As Integer?)
        ' Picks up only details still in Loaded status. A Nothing particularFinancier leaves out
        ' the financier clause, so every financier's details are handled.
        Dim dt As cEvrorenDataTable = connexion.GetDataTable("SELECT * FROM FinancementTransfert JOIN FinancementTransfertDetails ON FinancementTransfert.PKFinancementTransfert = FinancementTransfertDetails.FKFinancementTransfert WHERE FKFinancementTransfertDetailsStatus = " & CInt(FinancementDetailsStatus.Loaded) & If(particularFinancier.HasValue, " AND FKFinancier = " & particularFinancier.Value.ToString, String.Empty), False)
        Dim resultPolice As DataView
        For Each row As DataRow In dt.Rows
            resultPolice = Financement.FindPolices(connexion, user, Integer.Parse(row("PKFinancementTransfertDetails").ToString), forTacheAutomatique)
            ' Exactly one candidate policy is required; both zero and several are treated as
            ' errors for a person to resolve.
            If resultPolice.Count = 1 Then
                Financement.ApplyEncaissement(user, Integer.Parse(row("PkFinancementTransfert").ToString), Integer.Parse(row("PkFinancementTransfertDetails").ToString), Integer.Parse(resultPolice(0)("PoliceNum").ToString), Integer.Parse(resultPolice(0)("FKFicheClient").ToString))
            Else
                FinancementDetail.UpdateStatus(Integer.Parse(row("PKFinancementTransfertDetails").ToString), FinancementDetailsStatus.InError, user.ID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A failure while downloading for one financier is caught, and the loop moves on to the next
    ''' financier. All loaded details are then processed, whatever their financier.
    ''' </summary>
    Public Shared Sub TreatDownload(connexion As cConnectDatabase, user As cEmployee, forTacheAutomatique As Boolean)
        For Each row As DataRow In Financier.GetFinancierForDownload(connexion).Rows
            Try
                Dim integration As FinancierIntegrationPossible = CType([Enum].Parse(GetType(Libs.FinancierIntegrationPossible), row("Integration").ToString), FinancierIntegrationPossible)
                Dim currentFinancier As Financier
                Dim dateFrom As Date? = Financier.GetLastFetchDate(connexion, Financier.GetPKFinancier(connexion, integration))
                ' A financier with no earlier transfer request starts from a fixed date.
                If Not dateFrom.HasValue Then
                    dateFrom = New Date(2013, 10, 1)
                End If
                ' Only Vellatix downloads anything. Other integrations reach no case and fetch
                ' nothing.
                Select Case integration
                    Case FinancierIntegrationPossible.Vellatix
                        currentFinancier = New Vellatix
                        Dim paswdAss As New VellatixUserNamePassword(user.ID, connexion)
                        currentFinancier.GetEncaissements(connexion, user.ID, paswdAss.UserName, paswdAss.Password, dateFrom.Value, DateTime.Now)
                End Select
            Catch ex As Exception

            End Try
        Next
        Financement.TreatEncaissements(connexion, user, forTacheAutomatique, Nothing)
    End Sub

End Class
