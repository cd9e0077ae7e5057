' Writes edits of an existing police row back to the Polices table, on the row matching
' m_PoliceNum and the fiche client's PKFicheClient. Each routine gathers column values from the
' form's controls, the m_RowFicheClient row, the stored values in m_data(0) and precomputed fields
' such as m_Solde, m_Taxe, m_Commission and the m_Hon lists. It then issues one Update call.
' UpdatePolice overwrites the entered terms and rebuilds balances from the stored values,
' UpdatePoliceAvenant adds the entered amounts on top of the stored ones, and AnnulPoliceDupDep
' rewrites only the notes and optionally the status. All three return m_PoliceNum unchanged.
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl

#Region "Police Manipulation"
    ''' <summary>
    ''' Columns go into a Dictionary through Add, so each key may be added only once; a second Add
    ''' of the same key throws ArgumentException. m_RowFicheClient and m_data(0) must already hold
    ''' the client row and the stored police row.
    ''' </summary>
    Private Function UpdatePolice(ByVal Notes As String, ByVal PKAssure As Integer, ByVal StatusPolice As Integer, Optional ByVal Groupe As String = "") As Integer
        Dim UpdateList As New Dictionary(Of String, Object)
        Dim FinancierPK As String
        Dim Solde As Decimal
        Dim SoldeHon As Decimal
        Dim valueList As New Dictionary(Of String, Integer)

        Dim CurrentDate As Date = mEvroren.EvrorenCDate(mEvroren.G_DBConnection.GetDataScalar("Select Now()"))

        UpdateList.Add("FKCabinet", mEvroren.EvrorenCInt(m_RowFicheClient("FKCabinet"), 0))
        UpdateList.Add("FKSuccursales", mEvroren.EvrorenCInt(m_RowFicheClient("FKSucc"), 0))
        ' A StatusPolice of -1 leaves the stored status column untouched.
        If StatusPolice <> -1 Then
            UpdateList.Add("FKStatusPolice", StatusPolice)
        End If
        UpdateList.Add("FKFicheClient", mEvroren.EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0))

        UpdateList.Add("FKClasse", cbLigne.SelectedValue)
        UpdateList.Add("FKGenre", cbGEnre.SelectedValue)
        UpdateList.Add("FKClient", mEvroren.EvrorenCInt(m_RowFicheClient("FKClient"), 0))
        UpdateList.Add("FKAssure", PKAssure)
        UpdateList.Add("FKEmployer", cbProducteur.SelectedValue)
        UpdateList.Add("FKCie", cbAssureur.SelectedValue)

        ' FinancierPK is the selected financier key only when the combo is enabled, visible and
        ' populated; otherwise it is "0".
        If dlkcbFinancier.Enabled = True And dlkcbFinancier.Visible = True And dlkcbFinancier.Items.Count > 0 Then
            FinancierPK = dlkcbFinancier.SelectedValue.ToString
        Else
            FinancierPK = "0"
        End If
        ' Outside mode 1, a financier whose Integration column reads SimplePIN is also written to
        ' FKFinancier, and a "0" key becomes "-1", which then goes into PaymentMethod below. For
        ' example, mode 2 with a SimplePIN financier keyed "0" gives FKFinancier "0" and
        ' PaymentMethod "-1".
        If CInt(cbMode.SelectedValue) <> 1 Then
            If dlkcbFinancier.Enabled = True AndAlso dlkcbFinancier.Visible = True AndAlso dlkcbFinancier.Items.Count > 0 Then
                If CType(dlkcbFinancier.SelectedItem, DataRowView).Row.Item("Integration").ToString = "SimplePIN" Then
                    UpdateList.Add("FKFinancier", FinancierPK)
                    If FinancierPK = "0" Then
                        FinancierPK = "-1"
                    End If
                End If
            End If
        End If

        ' Mode 1 stores the key as FKFinancier and any other mode as PaymentMethod. The SimplePIN
        ' block runs only outside mode 1, so FKFinancier is never added twice.
        If CInt(cbMode.SelectedValue) = 1 Then
            UpdateList.Add("FKFinancier", FinancierPK)
        Else
            UpdateList.Add("PaymentMethod", FinancierPK)
        End If

        UpdateList.Add("NoContractFinancement", txtNoFinancement.Text)
        UpdateList.Add("NoPolice", txtNoPol.Text)
        UpdateList.Add("FKMode", cbMode.SelectedValue)
        UpdateList.Add("Montant", 0)
        UpdateList.Add("Notes", Notes)

        ' In Annulation mode the only date written is DateEcheance, which takes the start-date
        ' picker's value. Terms, premiums and fee columns keep their stored values.
        If m_Mode <> e_Mode.Annulation Then
            UpdateList.Add("DateEffective", ucddcDateDebut.DateInMySqlString)
            UpdateList.Add("DateEcheance", ucddcDateFin.DateInMySqlString)
            UpdateList.Add("PrimeTotal", txtPrimeTerme.Value)
            UpdateList.Add("PrimeAnnuel", txtPrimAnuel.Value)
            UpdateList.Add("PrimeNonCom", nbMontantNonCommision.Value)
            UpdateList.Add("Taxe", m_Taxe)
            UpdateList.Add("TaxeTaux", txtTaxTPA.Value)
            UpdateList.Add("CommissionPourcent", txtCommission.Value)
            UpdateList.Add("NonTaxable", txtNonTax.Value)
            ' When multi-year lines exist, the fee written is the total across all lines.
            If listeMultiAnnee.Count > 0 Then
                UpdateList.Add("Honoraire", m_HonMultiLigneMontantTotal)
            Else
                UpdateList.Add("Honoraire", m_HonMontantTotal)
            End If

            ' m_HonTaxes, m_HonMontants and m_HonPourcents must each hold at least two entries.
            UpdateList.Add("Hon1TauxTaxe", m_HonTaxes.Item(0))
            UpdateList.Add("Hon1Montant", m_HonMontants.Item(0))
            UpdateList.Add("Hon1Pourcent", m_HonPourcents.Item(0))
            UpdateList.Add("Hon2TauxTaxe", m_HonTaxes.Item(1))
            UpdateList.Add("Hon2Montant", m_HonMontants.Item(1))
            UpdateList.Add("Hon2Pourcent", m_HonPourcents.Item(1))
        Else
            UpdateList.Add("DateEcheance", ucddcDateDebut.DateInMySqlString)
        End If

        ' In Deplace mode m_Solde is reset to the stored Solde, so the balance is written back
        ' unchanged by both branches below.
        If m_Mode = e_Mode.Deplace Then
            m_Solde = m_data(0).Item("Solde")
        End If

        ' In direct mode (PKMode equal to g_PKDirect) fees and miscellaneous charges are added to
        ' the stored balances. IIf returns Object, hence the EvrorenCDec wrapping. Example: stored
        ' Solde 400, fee 50, charges 25 gives 475, or 425 when GetIgnorerHonPolice is true.
        If mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView).Item("PKMode"), 0) = mEvroren.g_PKDirect Then
            SoldeHon = mEvroren.EvrorenCDec(m_data(0).Item("SoldeHon")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal))
            Solde = mEvroren.EvrorenCDec(m_data(0).Item("SoldeFraisDivers")) + m_FDMontantTotal

            If m_Mode = e_Mode.Deplace Then
                UpdateList.Add("Solde", m_Solde)
            Else
                UpdateList.Add("Solde", mEvroren.EvrorenCDec(m_data(0).Item("Solde")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)) + m_FDMontantTotal)
            End If
        Else
            ' On cancellation, the entered commission, non-taxable, premium and tax amounts are
            ' added to the stored balances, and Solde takes m_Solde as computed elsewhere.
            If m_Mode = e_Mode.Annulation Then
                UpdateList.Add("CommissionMontant", mEvroren.EvrorenCDec(m_data(0).Item("CommissionMontant")) + m_Commission)
                UpdateList.Add("SoldeNonTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeNonTax")) + txtNonTax.Value)
                UpdateList.Add("SoldePrime", mEvroren.EvrorenCDec(m_data(0).Item("SoldePrime")) + txtPrimeTerme.Value)
                UpdateList.Add("SoldeTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeTax")) + m_Taxe)
                UpdateList.Add("Solde", m_Solde)
                SoldeHon = mEvroren.EvrorenCDec(m_data(0).Item("SoldeHon")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal))
            Else
                UpdateList.Add("SoldeNonTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeNonTax")) + (txtNonTax.Value - mEvroren.EvrorenCDec(m_data(0).Item("NonTaxable"))))
                UpdateList.Add("SoldePrime", mEvroren.EvrorenCDec(m_data(0).Item("SoldePrime")) + (txtPrimeTerme.Value - mEvroren.EvrorenCDec(m_data(0).Item("PrimeTotal"))))
                UpdateList.Add("SoldeTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeTax")) + (m_Taxe - mEvroren.EvrorenCDec(m_data(0).Item("Taxe"))))
                UpdateList.Add("Solde", m_Solde)

                ' The stored Honoraire is removed from the fee balance before the new total is
                ' added. Example: SoldeHon 150, Honoraire 100, new fee 120 gives 170.
                SoldeHon = (mEvroren.EvrorenCDec(m_data(0).Item("SoldeHon")) - mEvroren.EvrorenCDec(m_data(0).Item("Honoraire"))) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, IIf(listeMultiAnnee.Count > 0, m_HonMultiLigneMontantTotal, m_HonMontantTotal)))
            End If
        End If

        UpdateList.Add("SoldeHon", SoldeHon)

        ' For creation and quotation modes DateFinTauxNouvelle comes from the Cabinets setting
        ' NouvelPolPlusDunAnTousPareil. PremiereSeulement gives the start date plus one year; any
        ' other value gives the end date.
        If m_Mode.In(e_Mode.Fact_Proposition, e_Mode.Integration, e_Mode.Ajout, e_Mode.AjoutPW, e_Mode.Proposition, e_Mode.Quote_Prop, e_Mode.Quotation) Then
            ' The ContainsKey guard keeps Add from throwing on a duplicate key.
            If UpdateList.ContainsKey("DateFinTauxNouvelle") = False Then
                Dim polPlusDunAnTousPareil As e_PolicePlusDunAn = mEvroren.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
                If polPlusDunAnTousPareil = e_PolicePlusDunAn.PremiereSeulement Then '1re annee seulement
                    UpdateList.Add("DateFinTauxNouvelle", ucddcDateDebut.Value.AddYears(1).ToMysqlDateString)
                Else
                    UpdateList.Add("DateFinTauxNouvelle", ucddcDateFin.Value.ToMysqlDateString)
                End If
            End If
        End If

        ' One update touches the row matching both the police number and the fiche client, with
        ' both values concatenated into the WHERE text.
        mEvroren.G_DBConnection.Update("Polices", UpdateList, " PoliceNum = " & m_PoliceNum & " AND FKFicheClient =" & m_RowFicheClient.Item("PKFicheClient").ToString, False)
        Return m_PoliceNum
    End Function

    ''' <summary>
    ''' Writes the notes and, unless StatusPolice is -1, the status. Fields and values travel as
    ''' parallel lists, so entry i of one pairs with entry i of the other and both must be appended
    ''' together.
    ''' </summary>
    Private Function AnnulPoliceDupDep(ByVal Notes As String, ByVal PKAssure As Integer, ByVal StatusPolice As Integer, Optional ByVal Groupe As String = "") As Integer
        Dim updateValues As New List(Of String)
        Dim updateFields As New List(Of String)

        updateFields.Add("Notes")
        updateValues.Add(Notes)
        If StatusPolice <> -1 Then
            updateFields.Add("FKStatusPolice")
            updateValues.Add(StatusPolice.ToString)
        End If

        If updateFields.Count > 0 Then
            mEvroren.G_DBConnection.Update("Polices", updateFields, updateValues, " PoliceNum = " & m_PoliceNum & " AND FKFicheClient =" & m_RowFicheClient.Item("PKFicheClient").ToString, False)
        End If
        Return m_PoliceNum
    End Function


    ''' <summary>
    ''' For an endorsement the entered amounts are added to the stored ones instead of replacing
    ''' them. Example: stored PrimeTotal 1000 plus 200 entered gives 1200. CDbl and CDec on a DBNull
    ''' stored value throw InvalidCastException.
    ''' </summary>
    Private Function UpdatePoliceAvenant(ByVal Notes As String, ByVal PKAssure As Integer, ByVal StatusPolice As Integer, Optional ByVal Groupe As String = "") As Integer

        Dim UpdateList As New Dictionary(Of String, Object)
        Dim valueList As New Dictionary(Of String, Integer)

        Dim CurrentDate As DateTime = mEvroren.G_DBConnection.GetCurrentDateTime

        UpdateList.Add("FKCabinet", mEvroren.EvrorenCInt(m_RowFicheClient("FKCabinet"), 0))
        UpdateList.Add("FKSuccursales", mEvroren.EvrorenCInt(m_RowFicheClient("FKSucc"), 0))
        If StatusPolice <> -1 Then
            UpdateList.Add("FKStatusPolice", StatusPolice)
        End If
        UpdateList.Add("FKFicheClient", mEvroren.EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0))

        UpdateList.Add("FKEmployer", cbProducteur.SelectedValue)
        ' The non-commission premium is accumulated here only when its field is visible.
        If nbMontantNonCommision.Visible Then
            UpdateList.Add("PrimeNonCom", CDbl(nbMontantNonCommision.Value) + CDbl(m_data(0).Item("PrimeNonCom")))
        End If
        If mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView).Item("PKMode"), 0) = mEvroren.g_PKDirect Then
            UpdateList.Add("PrimeTotal", CDbl(m_data(0).Item("PrimeTotal")) + CDbl(txtPrimeTerme.Value))
            UpdateList.Add("PrimeAnnuel", CDbl(m_data(0).Item("PrimeAnnuel")) + CDbl(txtPrimAnuel.Value))
            Dim honoraireMontantTotal As Decimal = 0

            If listeMultiAnnee.Count > 0 Then
                honoraireMontantTotal = mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal))
            Else
                honoraireMontantTotal = mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal))
            End If
            UpdateList.Add("Solde", mEvroren.EvrorenCDec(m_data(0).Item("Solde")) + honoraireMontantTotal + m_FDMontantTotal)
        Else
            UpdateList.Add("PrimeTotal", CDbl(m_data(0).Item("PrimeTotal")) + CDbl(txtPrimeTerme.Value))
            UpdateList.Add("PrimeAnnuel", CDbl(m_data(0).Item("PrimeAnnuel")) + CDbl(txtPrimAnuel.Value))
            ' PrimeNonCom may already be present from the visible-field step, so this call updates
            ' the key where a plain Add would throw. Both paths store the same sum.
            UpdateList.UpdateOrAddIfNotExist("PrimeNonCom", CDbl(m_data(0).Item("PrimeNonCom")) + CDbl(nbMontantNonCommision.Value))
            UpdateList.Add("NonTaxable", CDbl(m_data(0).Item("NonTaxable")) + CDbl(txtNonTax.Value))
            UpdateList.Add("Taxe", CDbl(m_data(0).Item("Taxe")) + CDbl(m_Taxe))
            UpdateList.Add("TaxeTaux", txtTaxTPA.Value)

            UpdateList.Add("SoldeNonTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeNonTax")) + txtNonTax.Value)
            ' The premium balance grows by the term premium plus the non-commission amount.
            UpdateList.Add("SoldePrime", mEvroren.EvrorenCDec(m_data(0).Item("SoldePrime")) + txtPrimeTerme.Value + nbMontantNonCommision.Value)
            UpdateList.Add("SoldeTax", mEvroren.EvrorenCDec(m_data(0).Item("SoldeTax")) + m_Taxe)
            ' Here m_Solde is added to the stored Solde rather than replacing it.
            UpdateList.Add("Solde", mEvroren.EvrorenCDec(m_data(0).Item("Solde")) + m_Solde)

        End If
        UpdateList.Add("FKMode", cbMode.SelectedValue)
        UpdateList.Add("Montant", 0)
        UpdateList.Add("Notes", Notes)
        UpdateList.Add("CommissionPourcent", txtCommission.Value)
        UpdateList.Add("CommissionMontant", CDbl(m_data(0).Item("CommissionMontant")) + CDbl(m_Commission))
        ' Honoraire always accumulates m_HonMontantTotal, while SoldeHon below switches to the
        ' multi-line total when multi-year lines exist.
        UpdateList.Add("Honoraire", CDbl(m_data(0).Item("Honoraire")) + CDbl(m_HonMontantTotal))

        If listeMultiAnnee.Count > 0 Then
            UpdateList.Add("SoldeHon", CDec(m_data(0).Item("SoldeHon")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal)))
        Else
            UpdateList.Add("SoldeHon", CDec(m_data(0).Item("SoldeHon")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)))
        End If
        ' Each fee balance grows by that fee's amount plus its tax unless fees are ignored.
        ' Example: stored SoldeHon1 30, amount 20, tax 3 gives 53.
        UpdateList.Add("SoldeHon1", CDec(m_data(0).Item("SoldeHon1")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontants.Item(0) + m_HonTaxes.Item(0))))
        UpdateList.Add("SoldeHon2", CDec(m_data(0).Item("SoldeHon2")) + mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontants.Item(1) + m_HonTaxes.Item(1))))
        UpdateList.Add("Hon1TauxTaxe", m_HonTaxes.Item(0))
        ' Fee amounts accumulate onto the stored ones, while tax rates and percentages are
        ' overwritten.
        UpdateList.Add("Hon1Montant", m_HonMontants.Item(0) + mEvroren.EvrorenCDec(m_data(0).Item("Hon1Montant")))
        UpdateList.Add("Hon1Pourcent", m_HonPourcents.Item(0))
        UpdateList.Add("Hon2TauxTaxe", m_HonTaxes.Item(1))
        UpdateList.Add("Hon2Montant", m_HonMontants.Item(1) + mEvroren.EvrorenCDec(m_data(0).Item("Hon2Montant")))
        UpdateList.Add("Hon2Pourcent", m_HonPourcents.Item(1))

        mEvroren.G_DBConnection.Update("Polices", UpdateList, " PoliceNum = " & m_PoliceNum & " AND FKFicheClient =" & m_RowFicheClient.Item("PKFicheClient").ToString, False)
        Return m_PoliceNum
    End Function
#End Region
End Class
