' Fills the producer commission rate box from the policy's current mode, client data and selected
' producer, genre and insurer. The mode sets the commission-rate type and decides which client row
' is read. Most modes compute the rate through cFunctions.GetTauxProd. Cancellation and
' endorsement instead reuse the rate already stored for the policy, preferring the one on the
' latest new, renewal or move operation. Without a selected producer the rate is zero.
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Declaration"

    Public Delegate Sub ModeChangedEventHandler(Sender As Integer)
    Public Delegate Sub DeleteMeEventHandler(Sender As ucPoliceAddEdit)
    Public Delegate Sub MyDataChangedEventHandler(Sender As ucPoliceAddEdit, Data As Dictionary(Of String, Object))
    Public Delegate Sub PoliceSizeChangedEventHandler()
    Public Delegate Sub PrimeSplitChangeEventHandler()
    Public Delegate Sub RaisonAnnulationEventHandler()
    Public Delegate Sub UpdateClientDataEventHandler()

#End Region

    ''' <summary>
    ''' Does nothing while txtCommissionProd is hidden; otherwise its only output is the value
    ''' written to txtCommissionProd at the end.
    ''' </summary>
    Private Sub AjusterCommissionProd()
        If txtCommissionProd.Visible Then
            Dim TypeComInit As String

            Dim PoliceNum As Integer
            ' A numeric policy number typed in txtPolNum takes priority; text such as "12a" falls
            ' back to m_PoliceNum.
            If IsNumeric(txtPolNum.Text) Then
                PoliceNum = CInt(txtPolNum.Text)
            Else
                PoliceNum = m_PoliceNum
            End If

            Dim RowUtil As DataRow
            Dim TauxCom As Decimal
            Dim TauxComiCalculationTypeValue As Integer
            ' The mode picks the rate type: new-policy modes use NewPolice, renewal and move use
            ' RenewPolice, cancellation and endorsement read the policy's own type through
            ' TypeCommission, and pre-invoicing uses AvenentPolice.
            If m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.AjoutPW Or m_Mode = e_Mode.Consultation Or
            m_Mode = e_Mode.Proposition Or m_Mode = e_Mode.Integration Or m_Mode = e_Mode.Quote_Prop Or
            m_Mode = e_Mode.Fact_Proposition Then

                TauxComiCalculationTypeValue = mEvroren.g_Config.CommisionTauxType.NewPolice
            ElseIf m_Mode = e_Mode.Renouvellement Or m_Mode = e_Mode.Deplace Then
                TauxComiCalculationTypeValue = mEvroren.g_Config.CommisionTauxType.RenewPolice

            ElseIf m_Mode = e_Mode.Annulation Or m_Mode = e_Mode.Avenant Then
                TauxComiCalculationTypeValue = TypeCommission.GetTypeCommission(G_DBConnection, PoliceNum.ToString, cbLigne.SelectedValue.ToString, m_RowFicheClient("PKFicheClient").ToString, txtNoPol.Text, ucddcDateDebut.Value)

            ElseIf m_Mode = e_Mode.PreFacturation Then
                TauxComiCalculationTypeValue = mEvroren.g_Config.CommisionTauxType.AvenentPolice
            Else
                TauxComiCalculationTypeValue = mEvroren.g_Config.CommisionTauxType.NewPolice
                MsgBox("à verifier le taux prod")
            End If
            TypeComInit = "1900-01-01 00:00:00"


            ' Outside cancellation, a pending client row in m_NewRowFicheClient is used in
            ' preference to the stored one; cancellation always reads m_RowFicheClient.
            If m_Mode <> e_Mode.Annulation Then
                If m_NewRowFicheClient Is Nothing Then
                    RowUtil = m_RowFicheClient
                Else
                    RowUtil = m_NewRowFicheClient
                End If
            Else
                RowUtil = m_RowFicheClient
            End If

            If Not IsNothing(cbProducteur.SelectedValue) Then
                ' Cancellation and endorsement do not recompute the rate; they start from the last
                ' stored TauxComiProd for this client and policy at the start date.
                If m_Mode = e_Mode.Annulation Or m_Mode = e_Mode.Avenant Then
                    TauxCom = cFunctions.GetLastAsDecimal("TauxComiProd", EvrorenCInt(RowUtil("PKFicheClient"), 0), PoliceNum, ucddcDateDebut.Value, False)
                Else
                    TauxCom = cFunctions.GetTauxProd(RowUtil, TauxComiCalculationTypeValue, ucddcDateDebut.Value, cbProducteur.SelectedValue.ToString, cbGEnre.SelectedValue.ToString, cbAssureur.SelectedValue.ToString)
                End If
                If m_Mode = e_Mode.Annulation Or m_Mode = e_Mode.Avenant Then 'ajouter le type renouvellement si la date d'annulation < A la date debut de la renouvellement
                    ' The -1 start value and the -1 passed with the query both mean no matching
                    ' row. Only a rate of zero or more replaces TauxCom, so finding 0.15 overrides
                    ' it, while no match keeps the GetLastAsDecimal value.
                    Dim TauxPrecedantAnnulation As Decimal = -1
                    ' Takes the most recent N, R or DEP operation effective on or before the start
                    ' date, which is the rate in force before this cancellation or endorsement.
                    TauxPrecedantAnnulation = mEvroren.EvrorenCDec(G_DBConnection.GetDataScalarNumeric("SELECT TauxComiProd 
FROM Operation  
WHERE  
	FKClient = " & EvrorenCInt(RowUtil("PKFicheClient"), 0).ToString & " AND  
	FKPolice=" & PoliceNum & " AND  
	`Code` IN ('N','R','DEP') AND  
	DATE(DateEff)<='" & ucddcDateDebut.Value.ToMysqlDateString & "' 
ORDER BY DateEff DESC 
LIMIT 1;", -1))
                    If TauxPrecedantAnnulation >= 0 Then
                        TauxCom = TauxPrecedantAnnulation
                    End If
                End If
                TypeComInit = G_DBConnection.GetDataScalar("SELECT Cree FROM `CommissionsHistory` WHERE FKCabinet = " & EvrorenCInt(RowUtil("FKCabinet"), 0).ToString & " AND FKSuccursale = " & EvrorenCInt(RowUtil("FKSucc"), 0).ToString & " AND FKModule = " & EvrorenCInt(RowUtil("FKModule"), 0).ToString & " AND FKEmployer = " & EvrorenCInt(cbProducteur.SelectedValue, 0).ToString & " AND FKType =" & TauxComiCalculationTypeValue & " AND TypeUser = 'Producteur' AND `Cree` >= '1900-01-01' AND `Cree` <= '" & ucddcDateDebut.DateInMySqlString & "' AND `Expire` > '" & ucddcDateDebut.DateInMySqlString & "' ORDER BY `UpdateDate` DESC LIMIT 1", "1900-01-01 00:00:00").ToString
            Else
                ' No producer is selected, so the rate box is set to zero.
                TauxCom = 0D
                TypeComInit = "1900-01-01 00:00:00"
            End If
            txtCommissionProd.Value = TauxCom
        End If

    End Sub


End Class
