Imports System.Globalization
Imports EvrorenSubmit
Imports SharedControls

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl

#Region "Variables"
#End Region

#Region "Controls"
#End Region

#Region "Calendar Events"

    ''' <summary>
    ''' Runs only once loading is over (m_Loading False). Outside Consultation mode it keeps the
    ''' dependent values in step with the new start date. In Avenant mode it first moves the end
    ''' date, then refreshes the insurer-dependent values, the term, the rate and the fee split.
    ''' AjusterCommissionProd runs in every mode.
    ''' </summary>
    Private Sub ucddcDateDebut_ValueChanged(sender As Object, e As EventArgs) Handles ucddcDateDebut.ValueChanged
        If Not m_Loading Then

            If m_Mode <> e_Mode.Consultation Then
                Dim polNumAvenant As Long
                ' TryParse fails while txtPolNum still shows the translated "new policy" text that
                ' the Load handler puts there, so the end date is only moved for an existing
                ' numeric policy number with a client row present.
                If m_Mode = e_Mode.Avenant AndAlso Long.TryParse(txtPolNum.Text, NumberStyles.Integer, CultureInfo.InvariantCulture, polNumAvenant) AndAlso m_RowFicheClient IsNot Nothing Then
                    ' The policy is looked up by number and client. If no row matches, Rows(0)
                    ' throws instead of returning Nothing.
                    Dim rowPolice As DataRow = mEvroren.G_DBConnection.GetDataTable("SELECT DateEffective, DateEcheance FROM Polices WHERE PoliceNum = " & polNumAvenant.ToString(CultureInfo.InvariantCulture) & " AND FKFicheClient = " & m_RowFicheClient("PKFicheClient").ToString(), False).Rows(0)

                    ' A start date earlier than the policy's effective date pulls the end date
                    ' back to that effective date. For example, a start one month before the
                    ' effective date gives an end date equal to the effective date. Any start on
                    ' or after it puts the end date at the policy's existing DateEcheance.
                    If ucddcDateDebut.Value.Date < DateTime.Parse(rowPolice("DateEffective").ToString()).Date Then
                        ucddcDateFin.Value = DateTime.Parse(rowPolice("DateEffective").ToString())
                    Else
                        ucddcDateFin.Value = DateTime.Parse(rowPolice("DateEcheance").ToString())
                    End If
                End If
                ' Calls the insurer handler directly, with Me as sender, so the insurer-based
                ' values are recomputed for the new date without the user reselecting an insurer.
                cbAssureur_SelectedIndexChanged(Me, New EventArgs())

                ' g_DateNull marks an empty date, so the term is computed only when both ends of
                ' the period are filled.
                If ucddcDateDebut.Value <> mEvroren.g_DateNull And ucddcDateFin.Value <> mEvroren.g_DateNull Then
                    calculTerme()
                End If

                ' The rate is recalculated only for amendments and cancellations, and only when
                ' the policy number is numeric.
                If m_Mode = e_Mode.Avenant Or m_Mode = e_Mode.Annulation Then
                    If IsNumeric(txtPolNum.Text) Then CalculateTaux()
                End If

                GetDivisionHonoraire()
            End If

            ' Sits outside the Consultation check, so the producer commission is adjusted even in
            ' consultation mode.
            AjusterCommissionProd()

        End If

    End Sub
    ''' <summary>
    ''' Colors the end date as an error when it falls before the start date. The Year &gt; 1 test
    ''' ignores a start date still at the default DateTime (year 1). Validation is skipped during
    ''' internal date changes or when no user is set. The annual premium recalculation depends only
    ''' on updateDateValue.
    ''' </summary>
    Private Sub ucddcDateFin_ValueChange(Sender As Object, e As System.EventArgs)
        If Not m_InternalDateChange AndAlso Not IsNothing(m_user) Then
            If ucddcDateFin.Value < ucddcDateDebut.Value And ucddcDateDebut.Value.Year > 1 Then
                ucddcDateFin.MskBackColor = mEvroren.g_DisplayColors.ErrorColor
                ucddcDateFin.MyStatus = e_ControlStatus.ValidatedNotOK
            Else
                ucddcDateFin.MskBackColor = mEvroren.g_DisplayColors.DefaultColor
                ucddcDateFin.MyStatus = e_ControlStatus.Normal
            End If
        End If
        If updateDateValue Then RecalculPrimeAnuel()

    End Sub
    ''' <summary>
    ''' Recomputes the term whenever the end date changes after loading, outside Consultation mode,
    ''' and only when both dates are non-null.
    ''' </summary>
    Private Sub ucddcDateFin_ValueChanged(sender As Object, e As EventArgs) Handles ucddcDateFin.ValueChanged
        If Not m_Loading Then
            If m_Mode <> e_Mode.Consultation Then
                If ucddcDateDebut.Value <> mEvroren.g_DateNull And ucddcDateFin.Value <> mEvroren.g_DateNull Then
                    calculTerme()
                End If
            End If
        End If
    End Sub

#End Region

#Region "Form events"

    Private Sub ucPoliceAddEdit_Disposed(sender As System.Object, e As System.EventArgs) Handles Me.Disposed
        ' Drops the reference to the current user when the control is disposed.
        m_user = Nothing
    End Sub
    ''' <summary>
    ''' Sets the control up according to m_Mode. It decides on rights, fills placeholder texts,
    ''' enables or locks the date pickers, and loads the client's total balance into m_SoldeFC.
    ''' </summary>
    Private Sub ucPoliceAddEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim PKFicheClient As Integer
        ' EvrorenCInt falls back to 0 when FKModule or FKSucc cannot be read as an integer.
        Dim mod_client As Integer = mEvroren.EvrorenCInt(m_RowFicheClient("FKModule"), 0)
        Dim succ_client As Integer = mEvroren.EvrorenCInt(m_RowFicheClient("FKSucc"), 0)

        ' A duplicate is checked against the branch and module of the new client row rather than
        ' the source client.
        If m_Mode = e_Mode.Duplicata Then
            succ_client = mEvroren.EvrorenCInt(m_NewRowFicheClient("FKSucc"), 0)
            mod_client = mEvroren.EvrorenCInt(m_NewRowFicheClient("FKModule"), 0)
        End If

        ' The producer commission box is only ever made visible here, and only for users holding
        ' this right for the client's branch and module.
        If m_user.DoesHeHasThisUserRights("D_Client_Changer-ProducteurTaux", succ_client, mod_client) Then
            txtCommissionProd.Visible = True
        End If

        Dim nbQuoteOrProposition As Integer
        ' Quotes and proposals with no policy number typed get a translated placeholder text
        ' instead.
        If (m_Mode = e_Mode.Quote_Prop Or m_Mode = e_Mode.Proposition) And StringExtension.IsNullOrEmpty(txtNoPol.Text.Trim) Then
            txtNoPol.Text = mEvroren.GetTraduction(ParentForm.Name, m_CustomString, "CustomStringPolNumProp", m_user.GetLangueCode)
        End If
        ' After this step txtPolNum is never empty. Code that needs a real number has to parse it,
        ' as the start-date handler does with TryParse and IsNumeric.
        If StringExtension.IsNullOrEmpty(txtPolNum.Text) Then
            txtPolNum.Text = mEvroren.GetTraduction(ParentForm.Name, m_CustomString, "CustomStringNouvelPolice", m_user.GetLangueCode)
        End If

        ' Amendments and cancellations lock the end date. txtNonTax is set to 10 and then to 0, so
        ' it changes value twice and finishes at 0.
        If m_Mode = e_Mode.Avenant Or m_Mode = e_Mode.Annulation Then
            ucddcDateFin.Enabled = False
            txtNonTax.Value = 10
            txtNonTax.Value = 0
        ElseIf m_Mode = e_Mode.Read_Only Then
            ucddcDateDebut.Enabled = False
            ucddcDateFin.Enabled = False
        ElseIf m_Mode = e_Mode.Consultation Then
            ' Counts the rows of this policy for this client whose active status code is Q, P or
            ' X.
            nbQuoteOrProposition = Integer.Parse(mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Polices JOIN lstStatusPolice ON Polices.FKStatusPolice = lstStatusPolice.PKStatusPolice WHERE PoliceNum = " & m_PoliceNum.ToString() & " AND FKFicheClient = " & m_RowFicheClient("PKFicheClient").ToString() & " AND lstStatusPolice.Code IN ('Q', 'P', 'X') AND lstStatusPolice.Active = 1").ToString())

            ' In consultation, the dates can be edited on a quotation or proposition, or by a user
            ' with the admin right checked here with -1 for both branch and module.
            If (IsQuotationOrProposition() = True Or m_user.DoesHeHasThisAdminRights("D_Gestion--ModifierDateContratEnConsultation", -1, -1)) Then
                ucddcDateDebut.Enabled = True
                ucddcDateDebut.Read_Only = False

                ucddcDateFin.Enabled = True
                ucddcDateFin.Read_Only = False

            Else
                ucddcDateDebut.Enabled = False
                ucddcDateDebut.Read_Only = True

                ucddcDateFin.Enabled = False
                ucddcDateFin.Read_Only = True

            End If

        End If

        ' Stays 0 when there is no client row, so the balance query then runs with FKFicheClient =
        ' 0.
        PKFicheClient = 0
        If Not m_RowFicheClient Is Nothing Then
            PKFicheClient = m_RowFicheClient("PKFicheClient")
        End If

        ' Sums the Solde column over every policy of the client into m_SoldeFC.
        m_SoldeFC = mEvroren.G_DBConnection.GetDataScalar("SELECT SUM(Solde) FROM Polices WHERE FKFicheClient = " & PKFicheClient, 0)

    End Sub
    ''' <summary>
    ''' Runs when the start date picker gets focus. The renewal/move branch does nothing. In
    ''' cancellation mode the first entry sets m_RenewDateChange, with m_InternalDateChange raised
    ''' around the change.
    ''' </summary>
    Private Sub ucPoliceAddEdit_MyDataChanged(Sender As Object, e As EventArgs) Handles ucddcDateDebut.Enter
        If (m_Mode = e_Mode.Renouvellement Or m_Mode = e_Mode.Deplace) And Not m_RenewDateChange Then
        ElseIf m_Mode = e_Mode.Annulation And Not m_RenewDateChange Then
            m_InternalDateChange = True
            m_RenewDateChange = True
            m_InternalDateChange = False
        End If
    End Sub

#End Region

#Region "update"

    ''' <summary>
    ''' Compares each form value with the loaded row m_data(0). Changed columns go into lsChanged,
    ''' which is written to Polices. Where an audit entry is wanted, an old-to-new pair also goes
    ''' into lsValues under the column name, and that dictionary is passed to the log.
    ''' </summary>
    Private Sub UpdatePoliceConsultation(ByVal PKAssure As Integer, ByVal Notes As String)

        Dim lsValues As Dictionary(Of String, Object)
        Dim FKStatusFC As Integer
        Dim lsChanged As New Dictionary(Of String, Object)
        lsValues = New Dictionary(Of String, Object)

        ' FKAssure is written when it changes but gets no entry in lsValues, so it does not appear
        ' in the log.
        If (PKAssure <> CInt(m_data(0)("FKAssure").ToString())) Then
            lsChanged.Add("FKAssure", PKAssure)
        End If

        Dim StrFKFinancier As String
        Dim lNum As Long
        Dim count_operation_FC As Integer
        Dim fieldValues As Dictionary(Of String, String)

        If txtNoPol.Text <> m_data(0)("NoPolice").ToString Then
            lsChanged.Add("NoPolice", txtNoPol.Text)
            fieldValues = New Dictionary(Of String, String)
            ' Each log entry is a one-item dictionary whose key is the old value as text and whose
            ' value is the new value as text.
            fieldValues.Add(m_data(0)("NoPolice").ToString, txtNoPol.Text)
            lsValues.Add("NoPolice", fieldValues)
        End If

        If Notes <> m_data(0)("Notes").ToString() Then
            lsChanged.Add("Notes", Notes)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("Notes").ToString, Notes)
            lsValues.Add("Notes", fieldValues)
        End If

        ' FKGenre is added here without a log entry. The mode check further down relies on this
        ' when it updates the key instead of adding it.
        If cbGEnre.SelectedValue.ToString() <> m_data(0)("FKGenre").ToString() Then
            lsChanged.Add("FKGenre", cbGEnre.SelectedValue.ToString())
        End If

        If txtPrimeTerme.Value <> mEvroren.EvrorenCDec(m_data(0)("PrimeTotal")) Then
            lsChanged.Add("PrimeTotal", txtPrimeTerme.Value)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("PrimeTotal").ToString, txtPrimeTerme.Value.ToString)
            lsValues.Add("PrimeTotal", fieldValues)
        End If

        If txtNonTax.Value <> mEvroren.EvrorenCDec(m_data(0)("NonTaxable")) Then
            lsChanged.Add("NonTaxable", txtNonTax.Value)
            ' New quotes and proposals keep their SoldeNonTax. Otherwise the balance moves by the
            ' change in the non-taxable amount. For example, a balance of 50 with NonTaxable going
            ' from 100 to 80 gives 50 - (100 - 80) = 30.
            If (mEvroren.EvrorenCInt(m_data(0)("FKStatusPolice"), 0) = mEvroren.g_Config.PoliceStatus.NewQuote Or mEvroren.EvrorenCInt(m_data(0)("FKStatusPolice"), 0) = mEvroren.g_Config.PoliceStatus.NewProp) Then
            Else
                lsChanged.Add("SoldeNonTax", mEvroren.EvrorenCDec(m_data(0)("SoldeNonTax")) - (mEvroren.EvrorenCDec(m_data(0)("NonTaxable")) - txtNonTax.Value))
            End If
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("NonTaxable").ToString, txtNonTax.Value.ToString)
            lsValues.Add("NonTaxable", fieldValues)
        End If

        If ucddcDateDebut.Value <> mEvroren.EvrorenCDate(m_data(0)("DateEffective")) Then
            ' The database gets the MySQL date string, while the log records the DateTime's
            ' default ToString text.
            lsChanged.Add("DateEffective", ucddcDateDebut.DateInMySqlString)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("DateEffective").ToString, ucddcDateDebut.Value.ToString)
            lsValues.Add("DateEffective", fieldValues)
        End If

        If ucddcDateFin.Value <> mEvroren.EvrorenCDate(m_data(0)("DateEcheance")) Then
            lsChanged.Add("DateEcheance", ucddcDateFin.DateInMySqlString)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("DateEcheance").ToString, ucddcDateFin.Value.ToString)
            lsValues.Add("DateEcheance", fieldValues)
        End If

        ' DateDiff with Month counts calendar month boundaries crossed, not full months. A period
        ' from the last day of one month to the first day of the next counts as 1.
        lNum = DateDiff(DateInterval.Month, ucddcDateDebut.Value, ucddcDateFin.Value)

        If (lNum <> mEvroren.EvrorenCInt(m_data(0)("Periode"), 0)) Then
            lsChanged.Add("Periode", lNum)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("Periode").ToString, lNum.ToString)
            lsValues.Add("Periode", fieldValues)
        End If

        If txtPrimAnuel.Value <> mEvroren.EvrorenCDec(m_data(0)("PrimeAnnuel")) Then
            lsChanged.Add("PrimeAnnuel", txtPrimAnuel.Value)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("PrimeAnnuel").ToString, txtPrimAnuel.Value.ToString)
            lsValues.Add("PrimeAnnuel", fieldValues)
        End If

        If txtCommission.Value <> mEvroren.EvrorenCDec(m_data(0)("CommissionPourcent")) Then
            lsChanged.Add("CommissionPourcent", txtCommission.Value)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(m_data(0)("CommissionPourcent").ToString, txtCommission.Value.ToString)
            lsValues.Add("CommissionPourcent", fieldValues)
        End If
        If m_Commission <> mEvroren.EvrorenCDec(m_data(0)("CommissionMontant")) Then
            lsChanged.Add("CommissionMontant", m_Commission)
            fieldValues = New Dictionary(Of String, String)
            ' The old amount is logged formatted as "0.00 $", while the new one uses the plain
            ' decimal ToString.
            fieldValues.Add(mEvroren.EvrorenCDec(m_data(0)("CommissionMontant")).ToString("0.00 $"), m_Commission.ToString)
            lsValues.Add("CommissionMontant", fieldValues)
        End If

        If m_Taxe <> mEvroren.EvrorenCDec(m_data(0)("Taxe")) Then
            lsChanged.Add("Taxe", m_Taxe)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(mEvroren.EvrorenCDec(m_data(0)("Taxe")).ToString("0.00 $"), m_Taxe.ToString)
            lsValues.Add("Taxe", fieldValues)
        End If

        If txtTaxTPA.Value <> mEvroren.EvrorenCDec(m_data(0)("TaxeTaux")) Then
            lsChanged.Add("TaxeTaux", txtTaxTPA.Value)
            fieldValues = New Dictionary(Of String, String)
            fieldValues.Add(mEvroren.EvrorenCDec(m_data(0)("TaxeTaux")).ToString("0.00 $"), txtTaxTPA.Value.ToString)
            lsValues.Add("TaxeTaux", fieldValues)
        End If

        ' The payment mode is compared only while the policy is still a new quote or proposal.
        If mEvroren.EvrorenCInt(m_data(0)("FKStatusPolice"), 0) = mEvroren.g_Config.PoliceStatus.NewQuote Or mEvroren.EvrorenCInt(m_data(0)("FKStatusPolice"), 0) = mEvroren.g_Config.PoliceStatus.NewProp Then
            If cbMode.SelectedValue.ToString() <> m_data(0)("FKMode").ToString() Then

                lsChanged.Add("FKMode", cbMode.SelectedValue)
                If PopupForTaxe Then
                    cMessageBox.Show(mEvroren.GetTraduction(ParentForm.Name, m_CustomString, "CustomStringNePasOublierLesTaxeEncaissement", m_user.GetLangueCode), e_Langue.Français)
                End If
                ' UpdateOrAddIfNotExist is used because FKGenre may already be in lsChanged from
                ' the earlier comparison, and Dictionary.Add would throw on a duplicate key.
                lsChanged.UpdateOrAddIfNotExist("FKGenre", cbGEnre.SelectedValue)
            End If
        End If

        ' A disabled insurer combo is never compared, so its value is not saved.
        If cbAssureur.Enabled Then
            If CInt(cbAssureur.SelectedValue) <> mEvroren.EvrorenCInt(m_data(0)("FKCie"), 0) Then
                lsChanged.Add("FKCie", cbAssureur.SelectedValue)
                fieldValues = New Dictionary(Of String, String)
                fieldValues.Add(m_data(0)("FKCie").ToString, cbAssureur.SelectedValue.ToString)
                lsValues.Add("FKCie", fieldValues)
            End If

        End If

        ' "0" stands for "no financier" whenever the combo is disabled, hidden or empty.
        If dlkcbFinancier.Enabled And dlkcbFinancier.Visible And dlkcbFinancier.Items.Count > 0 Then
            StrFKFinancier = dlkcbFinancier.SelectedValue.ToString()
        Else
            StrFKFinancier = "0"
        End If

        ' For any mode other than 1, FKFinancier is saved only when the selected financier's
        ' Integration is "SimplePIN". A "0" is then turned into "-1" before it goes to
        ' PaymentMethod below.
        If CInt(cbMode.SelectedValue) <> 1 Then
            If dlkcbFinancier.Enabled AndAlso dlkcbFinancier.Visible AndAlso dlkcbFinancier.Items.Count > 0 Then
                If CType(dlkcbFinancier.SelectedItem, DataRowView).Row("Integration").ToString() = "SimplePIN" Then
                    lsChanged.Add("FKFinancier", StrFKFinancier)
                    If StrFKFinancier = "0" Then
                        StrFKFinancier = "-1"
                    End If
                End If

            End If
        End If
        ' Mode 1 stores the financier in FKFinancier. Every other mode stores it in PaymentMethod.
        ' Either way lsChanged gets at least one key on every path, so the update below runs.
        If CInt(cbMode.SelectedValue) = 1 Then
            lsChanged.UpdateOrAddIfNotExist("FKFinancier", StrFKFinancier)
        Else
            lsChanged.Add("PaymentMethod", StrFKFinancier)
        End If

        If txtNoFinancement.Enabled Then
            ' NoContractFinancement is saved but not logged, and only while its box is enabled.
            If txtNoFinancement.Text <> m_data(0)("NoContractFinancement").ToString Then
                lsChanged.Add("NoContractFinancement", txtNoFinancement.Text)
            End If
        End If


        ' Both sides go through EvrorenCInt with a default of 0, so an empty selection and a null
        ' column compare as equal.
        If mEvroren.EvrorenCInt(cbProducteur.SelectedValue, 0) <> mEvroren.EvrorenCInt(m_data(0)("FKEmployer"), 0) Then
            lsChanged.Add("FKEmployer", cbProducteur.SelectedValue)
            fieldValues = New Dictionary(Of String, String)
            ' The logged new value is the FKEmployer column of the selected producer row, not the
            ' combo's SelectedValue.
            fieldValues.Add(m_data(0)("FKEmployer").ToString, CType(cbProducteur.SelectedItem, DataRowView)("FKEmployer").ToString)
            lsValues.Add("FKEmployer", fieldValues)
        End If

        FKStatusFC = mEvroren.EvrorenCInt(m_data(0)("FKStatusPolice"), 0)


        count_operation_FC = Integer.Parse(mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Operation WHERE FKPolice = " & m_data(0)("FKStatusPolice").ToString() & " AND FKClient = " & m_data(0)("FKFicheClient").ToString()).ToString())


        If lsChanged.Count > 0 Then
            ' The row is found by policy number and client. The log receives the client key, the
            ' policy number and the old/new pairs gathered in lsValues.
            mEvroren.G_DBConnection.Update("Polices", lsChanged, "PoliceNum = " & m_PoliceNum.ToString() & " AND FKFicheClient = " & m_RowFicheClient("PKFicheClient").ToString(), False)
            mEvroren.Log(m_user.ID, LogNameSpace.cLogType.EditPolice, mEvroren.EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), m_PoliceNum, lsValues)

        End If

    End Sub
#End Region
End Class
