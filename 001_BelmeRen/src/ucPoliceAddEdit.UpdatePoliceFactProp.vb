' Saves the policy edit control's state into an existing row of the Polices table, with one
' routine each for invoiced proposals, quote proposals and renewals. Each save routine gathers
' values from combo boxes, text boxes and date pickers. It adds cached totals such as m_Taxe,
' m_Solde and the per-line fee arrays into a column-name dictionary, merges them with the balances
' stored in the first row of m_data, and issues one Update filtered on m_PoliceNum and the client
' file key. All three routines use GetIgnorerHonPolice to decide whether fee amounts count toward
' balances. The close button handler turns a renewal into a cancellation by zeroing amounts and
' restoring the stored dates.
Imports Evroren.Subroutine.Mysql
Imports Objets100Util

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable
#Region "Sauvegarde"

    'MOD CUSTOM TOUS
    Private Function UpdatePoliceFactProp(ByVal Notes As String, ByVal PKAssure As Integer, ByVal StatusPolice As Integer, Optional ByVal Groupe As String = "") As Integer
        ' Builds every column to change for an invoiced proposal and writes them in one Update,
        ' then returns m_PoliceNum unchanged. Dictionary.Add throws on a repeated key, so along
        ' any path each column name may be added only once.
        Dim newFields As New Dictionary(Of String, Object)()  'table

        Dim FraisDiverFields As New Dictionary(Of String, Integer)() 'table
        Dim currentdate As DateTime = mEvroren.EvrorenCDate(mEvroren.G_DBConnection.GetDataScalar("Select Now()"))


        newFields.Add("FKCabinet", mEvroren.EvrorenCInt(m_RowFicheClient("FKCabinet"), 0))
        newFields.Add("FKSuccursales", mEvroren.EvrorenCInt(m_RowFicheClient("FKSucc"), 0))
        ' A status of -1 means the stored status is kept, because the column is left out of the
        ' update.
        If (StatusPolice <> -1) Then
            newFields.Add("FKStatusPolice", StatusPolice)
        End If
        newFields.Add("FKFicheClient", mEvroren.EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0))
        newFields.Add("FKClasse", cbLigne.SelectedValue)
        newFields.Add("FKGenre", cbGEnre.SelectedValue)
        newFields.Add("FKClient", mEvroren.EvrorenCInt(m_RowFicheClient("FKClient"), 0))
        newFields.Add("FKAssure", PKAssure)
        newFields.Add("FKEmployer", cbProducteur.SelectedValue)
        newFields.Add("FKCie", cbAssureur.SelectedValue)
        Dim PKFinacier As String

        ' The financier id is read only when the list is enabled, visible and non-empty; otherwise
        ' "0" is used.
        If dlkcbFinancier.Enabled = True And dlkcbFinancier.Visible = True And dlkcbFinancier.Items.Count > 0 Then
            PKFinacier = dlkcbFinancier.SelectedValue.ToString
        Else
            PKFinacier = "0"
        End If

        ' For a mode other than 1 with a financier whose Integration is SimplePIN, the id goes
        ' into FKFinancier here. A "0" id then becomes "-1" for the PaymentMethod written below.
        ' Example: mode 2, SimplePIN, selected value "0" gives FKFinancier "0" and PaymentMethod
        ' "-1".
        If CInt(cbMode.SelectedValue) <> 1 AndAlso _
            dlkcbFinancier.Enabled = True AndAlso _
            dlkcbFinancier.Visible = True AndAlso _
            dlkcbFinancier.Items.Count > 0 AndAlso _
            DirectCast(dlkcbFinancier.SelectedItem, System.Data.DataRowView).Row.Item("Integration").ToString() = "SimplePIN" Then
            newFields.Add("FKFinancier", PKFinacier)

            If PKFinacier = "0" Then
                PKFinacier = "-1"
            End If

        End If
        ' This test is the opposite of the mode test above, so FKFinancier is added at most once.
        ' Mode 1 stores the financier id. Every other mode stores it as PaymentMethod, which is
        ' "0" when the list was not usable.
        If CInt(cbMode.SelectedValue) = 1 Then
            newFields.Add("FKFinancier", PKFinacier)

        Else
            newFields.Add("PaymentMethod", PKFinacier)

        End If
        newFields.Add("NoContractFinancement", txtNoFinancement.Text)
        newFields.Add("PrimeTotal", txtPrimeTerme.Value)
        newFields.Add("PrimeAnnuel", txtPrimAnuel.Value)
        UpdateFacadePolice()
        newFields.Add("NoPolice", txtNoPol.Text)
        newFields.Add("DateEffective", ucddcDateDebut.DateInMySqlString)
        newFields.Add("DateEcheance", ucddcDateFin.DateInMySqlString)

        newFields.Add("Periode", m_terme)
        newFields.Add("FKMode", cbMode.SelectedValue)

        newFields.Add("Montant", 0)
        newFields.Add("DateCreation", ucddcDateDebut.DateInMySqlString)
        newFields.Add("Notes", Notes)    'table
        newFields.Add("Taxe", m_Taxe)
        newFields.Add("TaxeTaux", txtTaxTPA.Value)
        newFields.Add("CommissionPourcent", txtCommission.Value)
        newFields.Add("CommissionMontant", m_Commission)
        newFields.Add("NonTaxable", txtNonTax.Value)
        ' In Direct mode with no loaded row, the balances start from zero and Solde holds only
        ' fees plus miscellaneous fees. Fees of 100 and miscellaneous fees of 25 give a Solde of
        ' 125, or 25 when fees are ignored. With a loaded row, the stored balances are kept and
        ' the same amounts are added to the stored Solde.
        If mEvroren.EvrorenCInt(DirectCast(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.g_PKDirect Then
            If m_data Is Nothing Then
                newFields.Add("SoldeNonTax", 0)
                newFields.Add("SoldePrime", 0)
                newFields.Add("SoldeTax", 0)
                newFields.Add("Solde", mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)) + m_FDMontantTotal)
            Else
                '08-02-2011 ajout de la preservation de ces champ lors du traitement 
                newFields.Add("SoldeNonTax", CDbl(m_data(0).Item("SoldeNonTax")))
                newFields.Add("SoldePrime", CDbl(m_data(0).Item("SoldePrime")))
                newFields.Add("SoldeTax", CDbl(m_data(0).Item("SoldeTax")))
                newFields.Add("Solde", CDbl(m_data(0).Item("Solde")) + Convert.ToDouble(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal))) + Convert.ToDouble(m_FDMontantTotal))
            End If
        
        Else
            ' Non-Direct modes add this term's non-taxable amount, premium and tax to the stored
            ' balances, so m_data must hold a row here. Solde takes the precomputed m_Solde
            ' instead of a sum.
            newFields.Add("SoldeNonTax", CDbl(m_data(0).Item("SoldeNonTax")) + Convert.ToDouble(txtNonTax.Value))
            newFields.Add("SoldePrime", CDbl(m_data(0).Item("SoldePrime")) + Convert.ToDouble(txtPrimeTerme.Value))
            newFields.Add("SoldeTax", CDbl(m_data(0).Item("SoldeTax")) + Convert.ToDouble(m_Taxe))
            newFields.Add("Solde", m_Solde)
        End If
        ' The fee balance is the stored SoldeHon (zero when no row is loaded) plus this policy's
        ' fee total, unless fees are ignored. For example, a stored 40 plus fees of 60 gives 100.
        Dim s As Decimal = If(m_data Is Nothing, 0D, mEvroren.EvrorenCDec(m_data(0)("SoldeHon"))) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal))
        ' PrimeNonCom is written only when its input is shown, so a hidden field leaves the stored
        ' value untouched.
        If nbMontantNonCommision.Visible Then
            newFields.Add("PrimeNonCom", nbMontantNonCommision.Value)
        End If
        newFields.Add("Honoraire", m_HonMontantTotal)
        ' With multi-year lines, SoldeHon is replaced by the multi-line fee total instead of being
        ' added to the stored balance as s is.
        If listeMultiAnnee.Count > 0 Then
            newFields.Add("SoldeHon", mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal)))
        Else
            newFields.Add("SoldeHon", s)
        End If
        newFields.Add("FraisDivers", m_FDMontantTotal)

        ' Each fee line's balance adds that line's amount and the m_HonTaxes entry at the same
        ' index to the stored value; index 0 is the first line and index 1 the second.
        newFields.Add("SoldeHon1", If(m_data Is Nothing, 0D, CDec(m_data(0)("SoldeHon1"))) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontants(0) + m_HonTaxes(0))))  'table
        newFields.Add("SoldeHon2", If(m_data Is Nothing, 0D, CDec(m_data(0)("SoldeHon2"))) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontants(1) + m_HonTaxes(1))))     'table
        newFields.Add("Hon1TauxTaxe", m_HonTaxes(0))
        newFields.Add("Hon1Montant", m_HonMontants(0))
        newFields.Add("Hon1Pourcent", m_HonPourcents(0))
        newFields.Add("Hon2TauxTaxe", m_HonTaxes(1))
        newFields.Add("Hon2Montant", m_HonMontants(1))
        newFields.Add("Hon2Pourcent", m_HonPourcents(1))

        ' In creation and proposal modes, the end of the new-business rate period comes from the
        ' cabinet's NouvelPolPlusDunAnTousPareil setting. PremiereSeulement ends it one year after
        ' the start date; any other value ends it at the policy end date. The key test never
        ' matches here, because the dictionary does not hold that key before this point.
        If Me.m_Mode.In(e_Mode.Fact_Proposition, e_Mode.Integration, e_Mode.Ajout, e_Mode.AjoutPW, e_Mode.Proposition, e_Mode.Quote_Prop, e_Mode.Quotation) AndAlso Not newFields.ContainsKey("DateFinTauxNouvelle") Then
            Dim nb As e_PolicePlusDunAn = mEvroren.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
            If nb = e_PolicePlusDunAn.PremiereSeulement Then
                newFields.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.AddYears(1).ToMysqlDateString())
            Else
                newFields.Add("DateFinTauxNouvelle", ucddcDateFin.Value.ToMysqlDateString())
            End If
        End If
        ' Only the row whose PoliceNum and FKFicheClient match this control's policy and client
        ' file is targeted; the filter text is built by concatenating both values.
        mEvroren.G_DBConnection.Update("Polices", newFields, " PoliceNum = " & m_PoliceNum & " AND FKFicheClient =" & m_RowFicheClient("PKFicheClient").ToString, False)

        ' Returns the policy number held by the control, not a result of the update, so callers
        ' cannot tell from it whether a row changed.
        Return m_PoliceNum
    End Function


    ''' <summary>
    ''' REtourne si la ligne d'honoraire est ignore dans la polcie
    ''' </summary>
    Private Function GetIgnorerHonPolice() As Boolean
        ' Decides whether fees are left out of the balances. Without multi-year lines, the main
        ' fee control decides. With them, the flags are ORed, so one line that ignores its fees
        ' makes the fees ignored for the whole policy. Example: three lines where only the second
        ' ignores gives True.
        Dim vRet As Boolean = False
        If listeMultiAnnee.Count = 0 Then
            vRet = ucHonoraireCharger1.IgnorerHonPolice
        Else
            For Each mulitligne As ucPoliceMultiAnnee In listeMultiAnnee
                vRet = vRet Or mulitligne.UcHonoraireCharger1.IgnorerHonPolice
            Next
        End If
        Return vRet
    End Function

    'MODC CUSTOM TOUS
    Private Function UpdatePoliceQuoteProp(ByVal Notes As String, ByVal PKAssure As Integer, ByVal StatusPolice As Integer, Optional ByVal Groupe As String = "") As Integer
        ' Gathers the same columns as the invoiced-proposal save, but for a quote proposal no fee
        ' or miscellaneous-fee amount reaches the balances. SoldeHon is forced to 0, and the
        ' per-line fee columns, FraisDivers and PrimeNonCom are not written.
        Dim newFields As New Dictionary(Of String, Object)()  'table

        Dim FraisDiverFields As New Dictionary(Of String, Integer)() 'table
        Dim currentdate As DateTime = mEvroren.EvrorenCDate(mEvroren.G_DBConnection.GetDataScalar("Select Now()"))


        newFields.Add("FKCabinet", mEvroren.EvrorenCInt(m_RowFicheClient("FKCabinet"), 0))
        newFields.Add("FKSuccursales", mEvroren.EvrorenCInt(m_RowFicheClient("FKSucc"), 0))
        If (StatusPolice <> -1) Then
            newFields.Add("FKStatusPolice", StatusPolice)
        End If
        newFields.Add("FKFicheClient", mEvroren.EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0))
        newFields.Add("FKClasse", cbLigne.SelectedValue)
        newFields.Add("FKGenre", cbGEnre.SelectedValue)
        newFields.Add("FKClient", mEvroren.EvrorenCInt(m_RowFicheClient("FKClient"), 0))
        newFields.Add("FKAssure", PKAssure)
        newFields.Add("FKEmployer", cbProducteur.SelectedValue)
        newFields.Add("FKCie", cbAssureur.SelectedValue)
        Dim PKFinacier As String

        If dlkcbFinancier.Enabled = True And dlkcbFinancier.Visible = True And dlkcbFinancier.Items.Count > 0 Then
            PKFinacier = dlkcbFinancier.SelectedValue.ToString
        Else
            PKFinacier = "0"
        End If

        ' The same SimplePIN rule applies: for a mode other than 1, the id goes to FKFinancier,
        ' and a "0" id becomes "-1" for PaymentMethod.
        If CInt(cbMode.SelectedValue) <> 1 AndAlso dlkcbFinancier.Enabled = True AndAlso dlkcbFinancier.Visible = True AndAlso dlkcbFinancier.Items.Count > 0 AndAlso DirectCast(dlkcbFinancier.SelectedItem, System.Data.DataRowView).Row.Item("Integration").ToString() = "SimplePIN" Then
            newFields.Add("FKFinancier", PKFinacier)

            If PKFinacier = "0" Then
                PKFinacier = "-1"
            End If

        End If
        If CInt(cbMode.SelectedValue) = 1 Then
            newFields.Add("FKFinancier", PKFinacier)
        Else
            newFields.Add("PaymentMethod", PKFinacier)
        End If
        newFields.Add("NoContractFinancement", txtNoFinancement.Text)
        newFields.Add("PrimeTotal", txtPrimeTerme.Value)
        newFields.Add("PrimeAnnuel", txtPrimAnuel.Value)
        UpdateFacadePolice()
        newFields.Add("NoPolice", txtNoPol.Text)
        newFields.Add("DateEffective", ucddcDateDebut.DateInMySqlString)
        newFields.Add("DateEcheance", ucddcDateFin.DateInMySqlString)

        newFields.Add("Periode", m_terme)
        newFields.Add("FKMode", cbMode.SelectedValue)

        newFields.Add("Montant", 0)
        newFields.Add("DateCreation", ucddcDateDebut.DateInMySqlString)
        newFields.Add("Notes", Notes)    'table
        newFields.Add("Taxe", m_Taxe)
        newFields.Add("TaxeTaux", txtTaxTPA.Value)
        newFields.Add("CommissionPourcent", txtCommission.Value)
        newFields.Add("CommissionMontant", m_Commission)
        newFields.Add("NonTaxable", txtNonTax.Value)
        ' The balance columns are written only in agency mode, copied unchanged from the stored
        ' row. In other modes they are left out of the update, so the stored balances stay as they
        ' are.
        If mEvroren.EvrorenCInt(DirectCast(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.g_PKAgence Then
            newFields.Add("SoldeNonTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeNonTax")))
            newFields.Add("SoldePrime", mEvroren.EvrorenCDec(m_data(0).Item("SoldePrime")))
            newFields.Add("SoldeTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeTax")))
            newFields.Add("Solde", mEvroren.EvrorenCDec(m_data(0).Item("Solde")))
        End If

        newFields.Add("Honoraire", m_HonMontantTotal)
        newFields.Add("SoldeHon", 0)

        ' The rate-period end follows the same cabinet setting as in the invoiced-proposal save.
        If Me.m_Mode.In(e_Mode.Fact_Proposition, e_Mode.Integration, e_Mode.Ajout, e_Mode.AjoutPW, e_Mode.Proposition, e_Mode.Quote_Prop, e_Mode.Quotation) AndAlso Not newFields.ContainsKey("DateFinTauxNouvelle") Then
            Dim nb As e_PolicePlusDunAn = mEvroren.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
            If nb = e_PolicePlusDunAn.PremiereSeulement Then
                newFields.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.AddYears(1).ToMysqlDateString())
            Else
                newFields.Add("DateFinTauxNouvelle", ucddcDateFin.Value.ToMysqlDateString())
            End If
        End If
        mEvroren.G_DBConnection.Update("Polices", newFields, " PoliceNum = " & m_PoliceNum & " AND FKFicheClient =" & m_RowFicheClient("PKFicheClient").ToString, False)

        Return m_PoliceNum
    End Function
    'MODC CUSTOM TOUS
    Private Function UpdateRenewPolice(ByVal Notes As String, ByVal PKAssure As Integer, ByVal StatusPolice As Integer) As Integer
        ' Saves a renewal onto the existing row by adding this term's amounts to its stored
        ' balances. m_data must hold a row, because its first row is read on every path. Unlike
        ' the proposal saves, this does not rewrite the cabinet, branch, client file, client,
        ' class or genre columns.
        Dim newFields As New Dictionary(Of String, Object)()  'table

        Dim FraisDiverFields As New Dictionary(Of String, Integer)() 'table
        Dim currentdate As DateTime = mEvroren.G_DBConnection.GetCurrentDateTime()

        ' The status is always written here, with no -1 check.
        newFields.Add("FKStatusPolice", StatusPolice)
        newFields.Add("FKEmployer", cbProducteur.SelectedValue)
        newFields.Add("PrimeTotal", txtPrimeTerme.Value)
        If nbMontantNonCommision.Visible Then
            newFields.Add("PrimeNonCom", nbMontantNonCommision.Value)
        End If
        newFields.Add("PrimeAnnuel", txtPrimAnuel.Value)
        newFields.Add("NoPolice", txtNoPol.Text)
        newFields.Add("DateEffective", ucddcDateDebut.DateInMySqlString)
        newFields.Add("DateEcheance", ucddcDateFin.DateInMySqlString)
        newFields.Add("Periode", m_terme)
        newFields.Add("Montant", 0)
        newFields.Add("Notes", Notes)    'table
        newFields.Add("Taxe", m_Taxe)
        newFields.Add("TaxeTaux", txtTaxTPA.Value)
        newFields.Add("CommissionPourcent", txtCommission.Value)
        newFields.Add("CommissionMontant", m_Commission)
        newFields.Add("NonTaxable", txtNonTax.Value)
        '8-2-2011 au lieu de rien modifier si le mode est AGENCE
        If mEvroren.EvrorenCInt(DirectCast(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.g_PKAgence Then
            ' Agency mode adds the term's non-taxable amount, premium and tax to the stored
            ' balances and takes Solde from m_Solde.
            newFields.Add("SoldeNonTax", mEvroren.EvrorenCDec(m_data(0)("SoldeNonTax")) + txtNonTax.Value)
            newFields.Add("SoldePrime", mEvroren.EvrorenCDec(m_data(0)("SoldePrime")) + txtPrimeTerme.Value)
            newFields.Add("SoldeTax", mEvroren.EvrorenCDec(m_data(0)("SoldeTax")) + m_Taxe)
            newFields.Add("Solde", m_Solde)
        Else
            ' Other modes only raise Solde: by the amounts of both fee lines without their taxes
            ' (unless fees are ignored), plus miscellaneous fees. A stored 200 with fee amounts of
            ' 30 and 20 and miscellaneous fees of 10 gives 260.
            newFields.Add("Solde", CDbl(m_data(0).Item("Solde")) + Convert.ToDouble(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontants(0) + m_HonMontants(1)))) + Convert.ToDouble(m_FDMontantTotal))
        End If

        newFields.Add("Honoraire", m_HonMontantTotal)
        ' Unlike the invoiced-proposal save, the multi-year fee total is added to the stored
        ' SoldeHon here.
        If listeMultiAnnee.Count > 0 Then
            newFields.Add("SoldeHon", mEvroren.EvrorenCDec(m_data(0)("SoldeHon")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal)))
        Else
            newFields.Add("SoldeHon", mEvroren.EvrorenCDec(m_data(0)("SoldeHon")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)))
        End If

        newFields.Add("FraisDivers", m_FDMontantTotal)

        newFields.Add("SoldeHon1", CDec(m_data(0)("SoldeHon1")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontants(0) + m_HonTaxes(0))))  'table
        newFields.Add("SoldeHon2", CDec(m_data(0)("SoldeHon2")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontants(1) + m_HonTaxes(1))))     'table

        newFields.Add("Hon1TauxTaxe", m_HonTaxes(0))
        newFields.Add("Hon1Montant", m_HonMontants(0))
        newFields.Add("Hon1Pourcent", m_HonPourcents(0))
        newFields.Add("Hon2TauxTaxe", m_HonTaxes(1))
        newFields.Add("Hon2Montant", m_HonMontants(1))
        newFields.Add("Hon2Pourcent", m_HonPourcents(1))

        newFields.Add("FKMode", cbMode.SelectedValue)

        '8-02-2011 necessite les lignes ci-desous pour la mise a jour des Modes et compagnie du devis en cours.
        newFields.Add("FKCie", cbAssureur.SelectedValue)
        Dim PKFinacier As String

        ' Whatever the mode, the financier id (or "0") always goes to FKFinancier here, and no
        ' PaymentMethod is written.
        If dlkcbFinancier.Enabled = True And dlkcbFinancier.Visible = True And dlkcbFinancier.Items.Count > 0 Then
            PKFinacier = dlkcbFinancier.SelectedValue.ToString
        Else
            PKFinacier = "0"
        End If

        newFields.Add("FKFinancier", PKFinacier)
        ' The financing contract number is trimmed in this save only.
        newFields.Add("NoContractFinancement", txtNoFinancement.Text.Trim)

        ' This mode list also includes e_Mode.Deplace and e_Mode.Duplicata. A stored rate-period
        ' end is kept as it is. Failing that, Deplace uses the start date and the other modes fall
        ' back to the cabinet setting.
        If Me.m_Mode.In(e_Mode.Fact_Proposition, e_Mode.Integration, e_Mode.Ajout, e_Mode.AjoutPW, e_Mode.Proposition, e_Mode.Quote_Prop, e_Mode.Quotation, e_Mode.Deplace, e_Mode.Duplicata) AndAlso Not newFields.ContainsKey("DateFinTauxNouvelle") Then
            If Not IsNothing(m_data) AndAlso m_data.Rows.Count > 0 AndAlso Not IsDBNull(m_data(0)("DateFinTauxNouvelle")) Then
                newFields.Add("DateFinTauxNouvelle", m_data(0)("DateFinTauxNouvelle"))
            ElseIf m_Mode = e_Mode.Deplace Then
                newFields.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.ToMysqlDateString)
            Else
                Dim nb As e_PolicePlusDunAn = mEvroren.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
                If nb = e_PolicePlusDunAn.PremiereSeulement Then
                    newFields.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.AddYears(1).ToMysqlDateString())
                Else
                    newFields.Add("DateFinTauxNouvelle", ucddcDateFin.Value.ToMysqlDateString())
                End If
            End If
        End If

        mEvroren.G_DBConnection.Update("Polices", newFields, " PoliceNum = " & m_PoliceNum & " AND FKFicheClient =" & m_RowFicheClient("PKFicheClient").ToString, False)
        Return m_PoliceNum
    End Function


#End Region

    ''' <summary>
    ''' Raises DeleteMe before anything else. In renewal mode, the control then becomes a
    ''' cancellation: the premium and non-taxable amount are zeroed, and the fee and
    ''' miscellaneous-fee controls get a zero term premium. The dates are then restored from the
    ''' stored row, which must be loaded.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        RaiseEvent DeleteMe(Me)
        If Me.m_Mode = e_Mode.Renouvellement Then
            txtPrimeTerme.Value = 0
            txtNonTax.Value = 0
            ucHonoraireCharger1.ChangePrimeTerme(0)
            Me.UcFraisDiversCharger1.ChangePrimeTerme(0)

            ' The mode is switched before the dates are reset, so the control ends in cancellation
            ' mode showing the stored effective and expiry dates.
            Me.m_Mode = e_Mode.Annulation

            '5-01-2011 petit problemes que je trouve .. j'annule une police et ensuite je la renouvelle; 
            '(problemes avec MODE TERME et EFFECTIVE et ECHEANCE)

            ucddcDateDebut.Value = mEvroren.EvrorenCDate(m_data(0)("DateEffective"))
            ucddcDateFin.Value = mEvroren.EvrorenCDate(m_data(0)("DateEcheance"))

        End If

    End Sub


    ''' <summary>
    ''' Shows the zero-based index of the chosen cancellation reason, or -1 when none is chosen.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)

        MessageBox.Show(cbRaisonAnnulation.SelectedIndex.ToString)

    End Sub
End Class
