' Builds the Polices row for the policy add/edit control from its input controls and member
' fields, and books a reversing operation for uncollected producer commission. SavePolice collects
' column names and values into two parallel lists, branching on m_Mode, the payment mode, the
' commission type and whether fees are ignored, then inserts the row and resolves the final number
' through GetPoliceNum. SavePoliceQuoteProp does the same for a smaller set of columns, held as
' invariant-culture strings in a dictionary. AddCommissionNonCollecter acts only when
' VerifSiComProdNonCollecter accepts the current database name.
Imports System.Data.SqlClient
Imports BelmeRen.mTextBox
Imports BelmeRen.mParagraph
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl

#Region "Membres"

#End Region

    ''' <summary>
    ''' FICHE 11047
    ''' Vérifie si la base de données courante doit décréditer les commissions non collectées
    ''' et créer une NO pour garder une trace de ce credit de commission
    ''' </summary>
    Private Function VerifSiComProdNonCollecter() As Boolean
        ' The setting is upper-cased before it is compared, so the match ignores case; any other
        ' database name returns False and makes AddCommissionNonCollecter a no-op.
        If mEvroren.g_Settings("CurrentDBName").ToUpper = "SMB" Or
           mEvroren.g_Settings("CurrentDBName").ToUpper = "VELSARIABU" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Créer une note d'operation pour l'annulation de commission non collecter
    ''' </summary>
    Private Sub AddCommissionNonCollecter(PKOperationOriginal As Integer, dictioOperOri As Dictionary(Of String, Object))
        ' The reversing row is built in a new dictionary, so the caller's dictioOperOri is left
        ' unchanged apart from being read.
        Dim dictOper As New Dictionary(Of String, Object)
        ' Both gates must pass, the database check and a non-zero producer commission; otherwise
        ' nothing is inserted and no balance is touched.
        If VerifSiComProdNonCollecter() Then
            ' dictioOperOri must hold a MontantComiProd that CDec can convert; a missing key
            ' throws before any database write.
            If CDec(dictioOperOri("MontantComiProd")) <> 0 Then
                Dim _commision As Decimal
                'recopier tout le dictionnaire
                For Each item As KeyValuePair(Of String, Object) In dictioOperOri
                    ' Every key of the original operation is carried over, so fields not
                    ' overwritten below keep their original values, FKModule included.
                    dictOper.Add(item.Key, item.Value)
                Next
                'rendre négatif la commision a diminuer
                _commision = CDec(dictioOperOri("MontantComiProd")) * -1

                'Modifier quelques champs avant d'inserer les operations inverses
                dictOper("NumOperation") = PKOperationOriginal
                ' NumOperation links the new row back to the original operation, while Code,
                ' SousCode and FKCodesousCode are replaced as a set with fixed values, so the new
                ' row no longer carries the original's classification.
                dictOper("Code") = "J"
                dictOper("SousCode") = "*"
                dictOper("FKCodesousCode") = 43

                'Ne change pas FKModule

                dictOper("MontantBrut") = _commision
                dictOper("MontantComiComp") = _commision
                dictOper("MontantBrutNonComi") = False
                dictOper("TauxComiComp") = 100D
                dictOper("TauxComiProd") = 100D

                ' User commission, taxes and miscellaneous fees are zeroed, so only the negated
                ' commission carries any amount on the reversing row.
                dictOper("TauxComiUser") = 0D
                dictOper("MontantComiUser") = 0D

                dictOper("NonTaxable") = 0D
                dictOper("MontantTaxe") = 0D
                dictOper("TauxTaxe") = 0D

                dictOper("FDMontant") = 0D

                ' Gives the reversing row a fixed reference text and zero fee fields through the
                ' extension helper.
                DictionaryExtension.UpdateOrAddIfNotExist(dictOper, "Reference", "Commission non collectée")
                DictionaryExtension.UpdateOrAddIfNotExist(dictOper, "HonPayedByCie", 0)
                DictionaryExtension.UpdateOrAddIfNotExist(dictOper, "Honoraire", 0)

                ' The loop runs for index 0 and 1. Because + binds tighter than &, "Hon" & index +
                ' 1 & "Type" yields Hon1Type, then Hon2Type, with type values 1 and 2 and zero
                ' rate, tax and amount.
                For index = 0 To 1
                    DictionaryExtension.UpdateOrAddIfNotExist(dictOper, "Hon" & index + 1 & "Type", index + 1)
                    DictionaryExtension.UpdateOrAddIfNotExist(dictOper, "Hon" & index + 1 & "TauxTaxe", 0D)
                    DictionaryExtension.UpdateOrAddIfNotExist(dictOper, "Hon" & index + 1 & "MontantTaxe", 0D)
                    DictionaryExtension.UpdateOrAddIfNotExist(dictOper, "Hon" & index + 1 & "Montant", 0D)
                Next

                'insert d'une note d'operation
                mEvroren.G_DBConnection.Insert("Operation", dictOper)
                'Annuler ma commission sur mon solde
                mEvroren.G_DBConnection.ExecuteNonQueryDistant(
                    "UPDATE Polices SET Solde = Solde + " & _commision.ToString(System.Globalization.CultureInfo.InvariantCulture) &
                    ",SoldePrime = SoldePrime + " & _commision.ToString(System.Globalization.CultureInfo.InvariantCulture) &
                    " WHERE FKFicheClient = " & dictOper.Item("FKClient").ToString() & " AND PoliceNum = " & dictOper.Item("FkPolice").ToString() & ";")


            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False for the five listed modes (proposition, quote-proposition, pre-billing,
    ''' duplicate, consultation) and True for every other mode.
    ''' </summary>
    Private Function VerifyAddToMontanParJour() As Boolean
        If m_Mode = e_Mode.Proposition Or
                       m_Mode = e_Mode.Quote_Prop Or
                       m_Mode = e_Mode.PreFacturation Or
                       m_Mode = e_Mode.Duplicata Or
                       m_Mode = e_Mode.Consultation Then

            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Keys and values are parallel ArrayLists that the Insert call pairs by position, so each
    ''' column name must be followed by exactly one value in the same order. The SoldeHon block
    ''' further down is the one place where three names are added before their three values. Returns
    ''' the policy number after GetPoliceNum.
    ''' </summary>
    Private Function SavePolice(Notes As String, PKAssure As Integer, StatusPolice As Integer, Optional Groupe As String = "") As Integer
        Dim values As ArrayList = New ArrayList
        Dim Keys As ArrayList = New ArrayList
        Dim strTermeFinacment As String
        Dim NumFicheClient As Integer
        Dim PoliceNum As Integer
        Dim dictionnaire As New Dictionary(Of String, Integer)
        Dim dateDuJour As Date

        dateDuJour = mEvroren.EvrorenCDate(mEvroren.G_DBConnection.GetDataScalar("Select Now()"))
        ' The fee control's amount overrides m_Commission only while that control is visible;
        ' otherwise the value set elsewhere is kept and later written as CommissionMontant.
        If uchcCommission.Visible Then
            m_Commission = uchcCommission.txtHonMontant.Value
        End If
        'prepare la policeTerme
        If Groupe.Length > 0 Then
            ' The Groupe column is written only for a non-empty group, so the default empty string
            ' leaves it out.
            Keys.Add("Groupe")
            values.Add(Groupe)
        End If
        ' A duplicate takes its client identity from m_NewRowFicheClient, the target file, and
        ' writes zero miscellaneous fees. The other modes use m_RowFicheClient and the current fee
        ' total. PKFicheClient goes through plain CInt, so it must be present and numeric.
        If m_Mode = e_Mode.Duplicata Then
            Keys.Add("FKCabinet")
            values.Add(mEvroren.EvrorenCInt(m_NewRowFicheClient("FKCabinet"), 0))
            Keys.Add("FKSuccursales")
            values.Add(mEvroren.EvrorenCInt(m_NewRowFicheClient("FKSucc"), 0))
            Keys.Add("FKClient")
            values.Add(mEvroren.EvrorenCInt(m_NewRowFicheClient("FKClient"), 0))
            NumFicheClient = CInt(m_NewRowFicheClient("PKFicheClient"))
            Keys.Add("FKFicheClient")
            values.Add(NumFicheClient)
            Keys.Add("FKModule")
            values.Add(mEvroren.EvrorenCInt(m_NewRowFicheClient("FKModule"), 0))
            Keys.Add("FraisDivers")
            values.Add(0R)
        Else
            Keys.Add("FKCabinet")
            values.Add(mEvroren.EvrorenCInt(m_RowFicheClient("FKCabinet"), 0))
            Keys.Add("FKSuccursales")
            values.Add(mEvroren.EvrorenCInt(m_RowFicheClient("FKSucc"), 0))
            Keys.Add("FKClient")
            values.Add(mEvroren.EvrorenCInt(m_RowFicheClient("FKClient"), 0))
            NumFicheClient = CInt(m_RowFicheClient("PKFicheClient"))
            Keys.Add("FKFicheClient")
            values.Add(NumFicheClient)
            Keys.Add("FKModule")
            values.Add(mEvroren.EvrorenCInt(m_RowFicheClient("FKModule"), 0))
            Keys.Add("FraisDivers")
            values.Add(Me.m_FDMontantTotal)
        End If

        Keys.Add("FKStatusPolice")
        values.Add(StatusPolice)
        Keys.Add("FKClasse")
        values.Add(Me.cbLigne.SelectedValue)
        Keys.Add("FKGenre")
        values.Add(Me.cbGEnre.SelectedValue)
        Keys.Add("FKAssure")
        values.Add(PKAssure)
        Keys.Add("FKEmployer")
        values.Add(Me.cbProducteur.SelectedValue)
        Keys.Add("FKCie")
        values.Add(Me.cbAssureur.SelectedValue)

        ' The financer selection is used in group mode, or when the combo is enabled, visible and
        ' has items; otherwise the term is "0".
        If (Me.GroupMode Or (Me.dlkcbFinancier.Enabled And Me.dlkcbFinancier.Visible = True And Me.dlkcbFinancier.Items.Count > 0)) Then
            strTermeFinacment = Me.dlkcbFinancier.SelectedValue.ToString
        Else
            strTermeFinacment = "0"
        End If

        ' 3582 ajouter l'id du financier selon le cas
        If CInt(Me.cbMode.SelectedValue) <> 1 AndAlso Me.dlkcbFinancier.Enabled AndAlso Me.dlkcbFinancier.Visible = True AndAlso Me.dlkcbFinancier.Items.Count > 0 Then
            ' With a payment mode other than 1 and a financer whose Integration is "SimplePIN",
            ' the selection is written to FKFinancier, and a "0" becomes "-1" for the
            ' PaymentMethod written below. Example: mode 2, SimplePIN, value "0" gives FKFinancier
            ' "0" and PaymentMethod "-1".
            If DirectCast(Me.dlkcbFinancier.SelectedItem, DataRowView).Row("Integration").ToString = "SimplePIN" Then
                Keys.Add("FKFinancier")
                values.Add(strTermeFinacment)
                If strTermeFinacment = "0" Then
                    strTermeFinacment = "-1"
                End If
            End If
        End If

        ' Mode 1 writes the term to FKFinancier and every other mode writes it to PaymentMethod.
        ' The SimplePIN branch above excludes mode 1, so FKFinancier is never added twice.
        If CInt(Me.cbMode.SelectedValue) = 1 Then
            Keys.Add("FKFinancier")
        Else
            Keys.Add("PaymentMethod")
        End If
        values.Add(strTermeFinacment)

        Keys.Add("NoContractFinancement")
        values.Add(Me.txtNoFinancement.Text)

        Keys.Add("PrimeTotal")
        values.Add(Me.txtPrimeTerme.Value)

        Keys.Add("PrimeAnnuel")
        values.Add(Me.txtPrimAnuel.Value)
        Keys.Add("PrimeNonCom")
        values.Add(Me.nbMontantNonCommision.Value)

        Keys.Add("NoPolice")
        values.Add(Me.txtNoPol.Text)
        Keys.Add("DateEffective")
        values.Add(Me.ucddcDateDebut.DateInMySqlString)
        Keys.Add("DateEcheance")
        values.Add(Me.ucddcDateFin.DateInMySqlString)

        ' For creation-type modes, the cabinet setting decides the end of the new-business rate:
        ' one year after the start date when only the first year counts, otherwise the expiry
        ' date.
        If m_Mode.In({e_Mode.Fact_Proposition, e_Mode.Integration, e_Mode.Ajout, e_Mode.AjoutPW, e_Mode.Proposition, e_Mode.Quote_Prop, e_Mode.Quotation}) Then
            If Not Keys.Contains("DateFinTauxNouvelle") Then
                Keys.Add("DateFinTauxNouvelle")
                Dim modeSQL As e_PolicePlusDunAn = CType(mEvroren.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets"), e_PolicePlusDunAn)
                If modeSQL = e_PolicePlusDunAn.PremiereSeulement Then
                    values.Add(Me.ucddcDateDebut.Value.AddYears(1).ToMysqlDateString)
                Else
                    values.Add(Me.ucddcDateFin.Value.ToMysqlDateString)
                End If
            End If
        End If

        ' Moved policies end the new-business rate at their start date. Deplace is not in the list
        ' above, so the column is added only once.
        If m_Mode = e_Mode.Deplace Then
            Keys.Add("DateFinTauxNouvelle")
            values.Add(Me.ucddcDateDebut.Value.ToMysqlDateString)
        End If

        Keys.Add("Periode")
        values.Add(Me.m_terme)


        Keys.Add("FKMode")
        values.Add(Me.cbMode.SelectedValue)
        Keys.Add("Montant")
        values.Add(0) 'pour l'intégration qui est à 0 puisque l'initial a été passé par la FC
        Keys.Add("DateCreation")
        ' The creation date is the policy's start date, not the current date.
        values.Add(Me.ucddcDateDebut.DateInMySqlString)
        Keys.Add("Notes")
        values.Add(Notes)

        Keys.Add("Taxe")
        values.Add(Me.m_Taxe)
        Keys.Add("TaxeTaux")
        values.Add(Me.txtTaxTPA.Value)

        ' A fixed commission writes the CommissionIsFixe flag and no percentage. A percentage
        ' commission writes CommissionPourcent and no flag. CommissionMontant is written in both
        ' cases.
        If m_TypeCommission = e_TypeCommission.Fixe Then
            Keys.Add("CommissionIsFixe")
            values.Add("1")
        Else
            Keys.Add("CommissionPourcent")
            values.Add(Me.txtCommission.Value)
        End If
        Keys.Add("CommissionMontant")
        values.Add(Me.m_Commission)
        ' CommissionProd exists only when the fee control is visible. It takes element 1 of
        ' m_CommissionMontant, or 0 while that array is unset.
        If Me.uchcCommission.Visible Then
            Keys.Add("CommissionProd")
            If m_CommissionMontant Is Nothing Then
                values.Add(0)
            Else
                values.Add(m_CommissionMontant(1))
            End If
        End If

        Keys.Add("NonTaxable")
        values.Add(Me.txtNonTax.Value)

        ' In direct payment mode the balance is fees plus miscellaneous fees, with no breakdown
        ' columns. Other modes also split the balance: for example, Solde 1150, tax 90, fees 50
        ' and miscellaneous 10 give SoldePrime 1000, or 1050 when GetIgnorerHonPolice drops the
        ' fees. Duplicates write no balance columns at all.
        If mEvroren.EvrorenCInt(DirectCast(Me.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.g_PKDirect Then
            If m_Mode <> e_Mode.Duplicata Then
                Keys.Add("Solde")
                values.Add(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)) + Me.m_FDMontantTotal)
            End If
        Else
            If m_Mode <> e_Mode.Duplicata Then
                Keys.Add("Solde")
                values.Add(Me.m_Solde)
                Keys.Add("SoldeNonTax")
                values.Add(Me.txtNonTax.Value)
                Keys.Add("SoldeTax")
                values.Add(Me.m_Taxe)
                Keys.Add("SoldePrime")
                values.Add(Me.m_Solde - Me.m_Taxe - mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)) - Me.m_FDMontantTotal)
            End If
        End If

        Keys.Add("Honoraire")
        values.Add(Me.m_HonMontantTotal)

        ' These three names must be matched by exactly three values in this order in every branch
        ' below, or the remaining pairs shift.
        Keys.Add("SoldeHon")
        Keys.Add("SoldeHon1")
        Keys.Add("SoldeHon2")

        ' la police existe déjà on doit mettre les honoraire a 0
        If m_Mode = e_Mode.Duplicata Then
            ' A duplicate of an existing policy starts with zero fee balances.
            values.Add(0)
            values.Add(0)
            values.Add(0)
        Else
            ' verification si c'est possible de cacher quand même les champs d'honoraire
            If Me.listeMultiAnnee.Count > 0 Then
                ' With multi-year lines present, the total fee balance uses the multi-line total,
                ' while each per-fee balance is its amount plus its m_HonTaxes entry, e.g. 100 and
                ' 15 give 115. All three are 0 when fees are ignored.
                values.Add(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, Me.m_HonMultiLigneMontantTotal)))
                values.Add(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, Me.m_HonMontants(0) + Me.m_HonTaxes(0))))
                values.Add(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, Me.m_HonMontants(1) + Me.m_HonTaxes(1))))
            Else
                values.Add(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, Me.m_HonMontantTotal)))
                values.Add(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, Me.m_HonMontants(0) + Me.m_HonTaxes(0))))
                values.Add(mEvroren.EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, Me.m_HonMontants(1) + Me.m_HonTaxes(1))))
            End If
        End If

        ' There are always exactly two fee slots, typed "1" and "2", so the three m_Hon arrays
        ' need at least two elements.
        Keys.Add("Hon1Type")
        values.Add("1")
        Keys.Add("Hon1TauxTaxe")
        values.Add(Me.m_HonTaxes(0))
        Keys.Add("Hon1Montant")
        values.Add(Me.m_HonMontants(0))
        Keys.Add("Hon1Pourcent")
        values.Add(Me.m_HonPourcents(0))

        Keys.Add("Hon2Type")
        values.Add("2")
        Keys.Add("Hon2TauxTaxe")
        values.Add(Me.m_HonTaxes(1))
        Keys.Add("Hon2Montant")
        values.Add(Me.m_HonMontants(1))
        Keys.Add("Hon2Pourcent")
        values.Add(Me.m_HonPourcents(1))

        ' The insert result is passed with the client file number to GetPoliceNum, and the number
        ' it returns is the one used below and returned.
        PoliceNum = mEvroren.G_DBConnection.Insert("Polices", Keys, values)
        PoliceNum = GetPoliceNum(PoliceNum, NumFicheClient.ToString)

        If m_Mode = e_Mode.AjoutPW Then
            ' The link can only be written after the insert because it needs the final number:
            ' client file 812 and policy 3 give "C812P3".
            mEvroren.G_DBConnection.ExecuteNonQueryDistant(String.Format("UPDATE Polices SET PWLien = '{0}' WHERE FKFicheClient = {1} AND PoliceNum = {2};", "C" & NumFicheClient & "P" & PoliceNum, NumFicheClient, PoliceNum))
        End If

        Return PoliceNum
    End Function

    ''' <summary>
    ''' Values are kept as strings in a dictionary, so each column can be added only once, since a
    ''' repeated Add throws. Numbers are formatted with InvariantCulture so the decimal separator is
    ''' always a dot. Balances, non-commissionable premium, producer commission and fee types are
    ''' not written here.
    ''' </summary>
    Private Function SavePoliceQuoteProp(Notes As String, PKAssure As Integer, StatusPolice As Integer, Optional Groupe As String = "") As Integer
        Dim values As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim strTermeFinacment As String
        Dim PoliceNum As Integer
        Dim dictionnaire As New Dictionary(Of String, Integer)
        Dim dateDuJour As Date
        Dim Terme As Long

        dateDuJour = mEvroren.EvrorenCDate(mEvroren.G_DBConnection.GetDataScalar("Select Now()"))
        'prepare la policeTerme
        If Groupe.Length > 0 Then
            values.Add("Groupe", Groupe)
        End If
        If m_Mode = e_Mode.Duplicata Then
            ' Unlike SavePolice, the raw field values are converted with ToString and get no
            ' numeric default.
            values.Add("FKCabinet", m_NewRowFicheClient("FKCabinet").ToString)
            values.Add("FKSuccursales", m_NewRowFicheClient("FKSucc").ToString)
            values.Add("FKFicheClient", m_NewRowFicheClient("PKFicheClient").ToString)
            values.Add("FKClient", m_NewRowFicheClient("FKClient").ToString)
            values.Add("FKModule", m_NewRowFicheClient("FKModule").ToString)
        Else
            values.Add("FKCabinet", m_RowFicheClient("FKCabinet").ToString)
            values.Add("FKSuccursales", m_RowFicheClient("FKSucc").ToString)
            values.Add("FKFicheClient", m_RowFicheClient("PKFicheClient").ToString)
            values.Add("FKClient", m_RowFicheClient("FKClient").ToString)
            values.Add("FKModule", m_RowFicheClient("FKModule").ToString)
        End If

        ' When m_terme is 0, the period is the number of calendar-month boundaries DateDiff counts
        ' between the two dates; for example, the 31st of one month to the 1st of the next gives
        ' 1. Zero or negative spans store "0".
        If m_terme <> 0 Then
            values.Add("Periode", m_terme.ToString) '' Dans l'edit de cette partie m_terme est declarer est pas etre remplacer par selected value de dlkcbterme
        Else
            Terme = DateDiff(DateInterval.Month, Me.ucddcDateDebut.Value, Me.ucddcDateFin.Value)
            If Terme > 0 Then
                values.Add("Periode", Terme.ToString)
            Else
                values.Add("Periode", "0")
            End If
        End If

        values.Add("FKStatusPolice", StatusPolice.ToString)
        values.Add("FKClasse", Me.cbLigne.SelectedValue.ToString)
        values.Add("FKGenre", Me.cbGEnre.SelectedValue.ToString)
        values.Add("FKAssure", PKAssure.ToString)
        values.Add("FKEmployer", Me.cbProducteur.SelectedValue.ToString)
        values.Add("FKCie", Me.cbAssureur.SelectedValue.ToString)

        ' Unlike SavePolice, group mode alone does not make the financer selection count.
        If Me.dlkcbFinancier.Enabled And Me.dlkcbFinancier.Visible = True And Me.dlkcbFinancier.Items.Count > 0 Then
            strTermeFinacment = Me.dlkcbFinancier.SelectedValue.ToString
        Else
            strTermeFinacment = "0"
        End If

        If CInt(Me.cbMode.SelectedValue) <> 1 AndAlso Me.dlkcbFinancier.Enabled AndAlso Me.dlkcbFinancier.Visible = True AndAlso Me.dlkcbFinancier.Items.Count > 0 Then
            If DirectCast(Me.dlkcbFinancier.SelectedItem, DataRowView).Row("Integration").ToString = "SimplePIN" Then
                ' FKFinancier is added here only when the payment mode is not 1, and below only
                ' when it is 1, so the dictionary never receives the key twice.
                values.Add("FKFinancier", strTermeFinacment.ToString)
                If strTermeFinacment = "0" Then
                    strTermeFinacment = "-1"
                End If
            End If
        End If

        If CInt(Me.cbMode.SelectedValue) = 1 Then
            values.Add("FKFinancier", strTermeFinacment.ToString)
        Else
            values.Add("PaymentMethod", strTermeFinacment.ToString)
        End If

        values.Add("NoContractFinancement", Me.txtNoFinancement.Text)
        values.Add("PrimeTotal", Me.txtPrimeTerme.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        values.Add("PrimeAnnuel", Me.txtPrimAnuel.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))

        values.Add("NoPolice", Me.txtNoPol.Text)
        values.Add("DateEffective", Me.ucddcDateDebut.DateInMySqlString)
        values.Add("DateEcheance", Me.ucddcDateFin.DateInMySqlString)
        Dim modeSQL As e_PolicePlusDunAn

        ' Deplace and Duplicata are included here. Moved policies use the start date, and every
        ' other listed mode follows the cabinet setting as in SavePolice.
        If Me.m_Mode.In({e_Mode.Fact_Proposition, e_Mode.Integration, e_Mode.Ajout, e_Mode.AjoutPW, e_Mode.Proposition, e_Mode.Quote_Prop, e_Mode.Quotation, e_Mode.Deplace, e_Mode.Duplicata}) Then
            If Not values.ContainsKey("DateFinTauxNouvelle") Then
                If m_Mode = e_Mode.Deplace Then
                    values.Add("DateFinTauxNouvelle", Me.ucddcDateDebut.Value.ToMysqlDateString)
                Else
                    modeSQL = CType(mEvroren.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets"), e_PolicePlusDunAn)
                    If modeSQL = e_PolicePlusDunAn.PremiereSeulement Then
                        values.Add("DateFinTauxNouvelle", Me.ucddcDateDebut.Value.AddYears(1).ToMysqlDateString)
                    Else
                        values.Add("DateFinTauxNouvelle", Me.ucddcDateFin.Value.ToMysqlDateString)
                    End If
                End If
            End If
        End If

        values.Add("FKMode", Me.cbMode.SelectedValue.ToString)
        values.Add("Montant", "0")
        values.Add("DateCreation", Me.ucddcDateDebut.DateInMySqlString)
        values.Add("Notes", Notes)

        values.Add("Taxe", Me.m_Taxe.ToString(System.Globalization.CultureInfo.InvariantCulture))
        values.Add("TaxeTaux", Me.txtTaxTPA.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))

        If m_TypeCommission = e_TypeCommission.Fixe Then
            values.Add("CommissionIsFixe", "1")
        Else
            values.Add("CommissionPourcent", Me.txtCommission.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If
        values.Add("CommissionMontant", Me.m_Commission.ToString(System.Globalization.CultureInfo.InvariantCulture))

        values.Add("NonTaxable", Me.txtNonTax.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))

        values.Add("Honoraire", Me.m_HonMontantTotal.ToString(System.Globalization.CultureInfo.InvariantCulture))

        values.Add("Hon1TauxTaxe", Me.m_HonTaxes(0).ToString(System.Globalization.CultureInfo.InvariantCulture))
        values.Add("Hon1Montant", Me.m_HonMontants(0).ToString(System.Globalization.CultureInfo.InvariantCulture))
        values.Add("Hon1Pourcent", Me.m_HonPourcents(0).ToString(System.Globalization.CultureInfo.InvariantCulture))

        values.Add("Hon2TauxTaxe", Me.m_HonTaxes(1).ToString(System.Globalization.CultureInfo.InvariantCulture))
        values.Add("Hon2Montant", Me.m_HonMontants(1).ToString(System.Globalization.CultureInfo.InvariantCulture))
        values.Add("Hon2Pourcent", Me.m_HonPourcents(1).ToString(System.Globalization.CultureInfo.InvariantCulture))

        ' The insert result is converted with a default of 0 before GetPoliceNum resolves the
        ' final number from it and the client file.
        PoliceNum = mEvroren.EvrorenCInt(mEvroren.G_DBConnection.Insert("Polices", values), 0)
        ' verifier si police Terme
        PoliceNum = GetPoliceNum(PoliceNum, values("FKFicheClient").ToString)

        Return PoliceNum

    End Function

End Class
