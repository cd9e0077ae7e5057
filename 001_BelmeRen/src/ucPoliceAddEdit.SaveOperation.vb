' Saves a policy change as rows in the Operation table, taking amounts, rates and codes from this
' control's inputs. SaveOperation first fills one dictionary with the columns every row shares
' (client, policy, insurer, tax, financier) and works out the producer's commission rate and the
' creation date of the matching CommissionsHistory entry. With at most one multi-year entry it
' inserts a single row; otherwise it copies the shared dictionary for each enabled year and
' inserts one row per year, remapping the codes after the first. A row may be followed by a
' non-commissionable companion row, a per-day amount record and AddCommissionNonCollecter, all
' tied together through NumOperation.
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl

    '******************************************************************************************
    '**
    '**	Name			:	SaveOperation
    '**	Description		:	Permet d'inserer une operation dans la table operation
    '**	Returns			:	Integer
    '**	Parameters		:	FKPolice,Codes,TauxType,NumOperation,NoFacture,SetMontantZero,NoIARD
    '**	Creation date	:	08/19/2010
    '
    '******************************************************************************************
    Public Function SaveOperation(ByVal FKPolice As Integer, ByVal Codes As List(Of String), _
    ByVal TauxType As Integer, ByVal NumOperation As Integer, ByVal NoFacture As String, Optional ByVal SetMontantZero As Boolean = False, Optional ByVal NoIARD As String = "") As Integer
        Dim TauxCommProd As Decimal
        Dim ValuesInsert As New Dictionary(Of String, Object)
        Dim ValuesInsertNonCom As New Dictionary(Of String, Object)
        Dim FKFinancier As String
        Dim iNewOperationPK As Integer = 0
        Dim RowFicheClient As DataRow
        ' The timestamp comes from the database server, not the local clock, so DateOp and every
        ' later-of-start-and-now comparison in this method use the server's time.
        Dim nowDate As Date = EvrorenCDate(G_DBConnection.GetDataScalar("Select Now()"))
        Dim ValuesInsertAnnee As New Dictionary(Of String, Object)
        Dim TauxCommCabUser As Decimal
        Dim TauxCommCabAN As Decimal
        Dim CommissionAN As Decimal
        Dim MontantCommAN As Decimal
        Dim TauxCommCabAN2 As Decimal
        Dim CommissionAN2 As Decimal
        Dim NonTaxAN As Decimal
        Dim ValueMontantTax As Decimal
        Dim MinPoliceNumpkNegative As Integer
        Dim FirstTime As Boolean
        Dim NouvelPolPlusDunAn As e_PolicePlusDunAn

        ' In Annulation mode the stored client row is always used, even when a new client row
        ' exists; in the other modes the new row, when set, takes precedence.
        If m_Mode <> e_Mode.Annulation Then
            If m_NewRowFicheClient Is Nothing Then
                RowFicheClient = m_RowFicheClient
            Else
                RowFicheClient = m_NewRowFicheClient
            End If
        Else
            RowFicheClient = m_RowFicheClient
        End If
        'Reset DateComHistCreer
        'A cause que lors de l'ajout de police on doit taux des producteur en fonctioon de ces dates
        Dim ValueDateComHistCreer As String = "1900-01-01 00:00:00"

        ' The shared dictionary is built first. Both the non-commissionable row and each year's
        ' row are later copied from it, so a column added here reaches every row.
        ValuesInsert.Add("FKCabinet", EvrorenCInt(RowFicheClient("FKCabinet"), 0))

        ' An invoice number of "0" is stored as an empty string, not as the digit.
        If NoFacture = "0" Then
            ValuesInsert.Add("NoFacture", String.Empty)
        Else
            ValuesInsert.Add("NoFacture", NoFacture)
        End If

        ValuesInsert.Add("FKSuccursale", EvrorenCInt(RowFicheClient("FKSucc"), 0))
        ValuesInsert.Add("FKClient", EvrorenCInt(RowFicheClient("PKFicheClient"), 0))
        ValuesInsert.Add("FkPolice", FKPolice)
        ValuesInsert.Add("FKModule", EvrorenCInt(RowFicheClient("FKModule"), 0))

        ' The NoIARD argument is optional. When it is empty, the number typed in txtNoPol is
        ' stored instead.
        If NoIARD <> String.Empty Then
            ValuesInsert.Add("NoIARD", NoIARD)
        Else
            ValuesInsert.Add("NoIARD", txtNoPol.Text)
        End If
        ' A Duplicata reads the mode code of the existing policy from the database, in the user's
        ' current language. The other modes take the code from the row selected in cbMode.
        If m_Mode = e_Mode.Duplicata Then
            ValuesInsert.Add("TypePol", G_DBConnection.GetDataScalar("SELECT Code" + m_user.CodeLangueCourrante + " FROM Polices AS P LEFT JOIN LstMode AS LM ON P.FKMode = LM.PKMode WHERE P.PoliceNum = " & FKPolice & _
                                          " AND P.FKFicheClient = " & m_RowFicheClient.Item("PKFicheClient").ToString))
        Else
            ValuesInsert.Add("TypePol", CType(cbMode.SelectedItem, DataRowView)("code" & m_user.CodeLangueCourrante))

        End If

        ValuesInsert.Add("DateOp", nowDate)
        ValuesInsert.Add("Periode", m_terme)
        ValuesInsert.Add("FKGenre", cbGEnre.SelectedValue)
        ValuesInsert.Add("FKClasse", cbLigne.SelectedValue)

        ValuesInsert.Add("PkProducteur", cbProducteur.SelectedValue)

        ValuesInsert.Add("PKUser", m_user.ID)
        ValuesInsert.Add("FKCie", cbAssureur.SelectedValue)

        ' The tax value is read from CieDetails for the selected insurer, with the "Cabinet"
        ' argument passed to GetDataScalar.
        ValuesInsert.Add("Tax", G_DBConnection.GetDataScalar(String.Format("SELECT Tax FROM CieDetails WHERE PKCieDetail = {0}", cbAssureur.SelectedValue), "Cabinet"))

        ' Financier
        If dlkcbFinancier.Enabled And dlkcbFinancier.Visible And dlkcbFinancier.Items.Count > 0 And dlkcbFinancier.SelectedValue IsNot Nothing Then
            FKFinancier = dlkcbFinancier.SelectedValue.ToString
        Else
            FKFinancier = "0"
        End If
        ' FKFinancier is written as "0" unless the financier list is enabled, visible, has items
        ' and has a selection.
        ValuesInsert.Add("FKFinancier", FKFinancier)


        '''''' Producteur Assistant


        If Not IsNothing(cbProducteur.SelectedItem) Then

            ' For an annulment or an endorsement, the rate starts from the last stored rate for
            ' this client and policy. Other modes compute it fresh from the rate type, start date,
            ' producer, genre and insurer.
            If m_Mode = e_Mode.Annulation Or m_Mode = e_Mode.Avenant Then
                TauxCommProd = cFunctions.GetLastAsDecimal("TauxComiProd", EvrorenCInt(RowFicheClient("PKFicheClient"), 0), FKPolice, ucddcDateDebut.Value, False)
            Else
                TauxCommProd = cFunctions.GetTauxProd(RowFicheClient, TauxType, ucddcDateDebut.Value, cbProducteur.SelectedValue.ToString, cbGEnre.SelectedValue.ToString, cbAssureur.SelectedValue.ToString)
            End If

            If m_Mode = e_Mode.Annulation Or m_Mode = e_Mode.Avenant Then
                Dim nLastTauxProd As Decimal = -1
                ' For an annulment or an endorsement, this looks up the producer rate of the
                ' newest N, R or DEP operation on this policy dated on or before the start date.
                ' The default of -1 marks "no such row".
                nLastTauxProd = EvrorenCDec(G_DBConnection.GetDataScalarNumeric("SELECT TauxComiProd 
FROM Operation  
WHERE  
	FKClient = " & RowFicheClient("PKFicheClient").ToString & " AND  
	FKPolice=" & FKPolice & " AND  
	`Code` IN ('N','R','DEP') AND  
	DATE(DateEff)<='" & ucddcDateDebut.Value.ToMysqlDateString & "' 
ORDER BY DateEff DESC 
LIMIT 1;", -1))

                ' Any value of 0 or more replaces the earlier rate, so a stored rate of 0 wins.
                ' Example: if the query returns 12.5, then 12.5 is used; if no row exists, -1
                ' comes back and the value from GetLastAsDecimal stays.
                If nLastTauxProd >= 0 Then
                    TauxCommProd = nLastTauxProd
                End If

            End If

            ' When the current database name matches this one value and the branch key is 4, an
            ' annulment or endorsement recomputes the rate with GetTauxProd, overriding both
            ' lookups above. A rate type of 0 is raised to 1 first, and that change carries on
            ' into every later CommissionsHistory query in this method.
            If g_Settings("CurrentDBName").ToUpper = "PELDETEC" Then
                If EvrorenCInt(RowFicheClient("FKSucc"), 0) = 4 Then
                    If m_Mode = e_Mode.Annulation Or m_Mode = e_Mode.Avenant Then
                        If TauxType = 0 Then
                            TauxType = 1
                        End If

                        TauxCommProd = cFunctions.GetTauxProd(RowFicheClient, TauxType, ucddcDateDebut.Value, cbProducteur.SelectedValue.ToString, cbGEnre.SelectedValue.ToString, cbAssureur.SelectedValue.ToString)
                    End If
                End If
            End If

            ' This takes the creation date of the newest producer entry in CommissionsHistory that
            ' is in force on the start date (created on or before it, expiring after it). The
            ' default "1900-01-01 00:00:00" is kept when no entry matches.
            ValueDateComHistCreer = G_DBConnection.GetDataScalar("SELECT Cree FROM `CommissionsHistory` WHERE FKCabinet = " & EvrorenCInt(RowFicheClient("FKCabinet"), 0).ToString & " AND FKSuccursale = " & EvrorenCInt(RowFicheClient("FKSucc"), 0).ToString & " AND FKModule = " & EvrorenCInt(RowFicheClient("FKModule"), 0).ToString & " AND FKEmployer = " & cbProducteur.SelectedValue.ToString & " AND FKType =" & TauxType & " AND TypeUser = 'Producteur' AND `Cree` >= '1900-01-01' AND `Cree` <= '" & ucddcDateDebut.DateInMySqlString & "' AND `Expire` > '" & ucddcDateDebut.DateInMySqlString & "' ORDER BY `UpdateDate` DESC LIMIT 1", "1900-01-01 00:00:00").ToString
        Else
            ' With no producer selected, the rate is 0 and the creation date keeps its default.
            TauxCommProd = 0
            ValueDateComHistCreer = "1900-01-01 00:00:00"
        End If

        ' A visible producer-commission box overrides every rate found above, even when no
        ' producer is selected.
        If txtCommissionProd.Visible Then
            TauxCommProd = txtCommissionProd.Value
        End If

        'Si Multi année n'est pas utiliser
        If listeMultiAnnee.Count <= 1 Then
            ' Only one row is written on this path. Codes must hold at least two items: item 0 is
            ' the code and item 1 the sub-code.
            ValuesInsert.Add("Code", Codes.Item(0))
            ValuesInsert.Add("SousCode", Codes.Item(1))
            ValuesInsert.Add("FKCodesousCode", CodeSousCode.GetCodeSousCodePK(Codes.Item(0), Codes.Item(1)))
            ValuesInsert.Add("DateEff", ucddcDateDebut.DateInMySqlString)
            ' DatePeriode is the later of the start date and now. Example: a start date next month
            ' is kept, while a start date last week is replaced by the server's current time.
            IF ucddcDateDebut.Value > nowDate Then
                ValuesInsert.Add("DatePeriode", ucddcDateDebut.DateInMySqlString)
            Else
                ValuesInsert.Add("DatePeriode", nowDate)
            End If

            If nbMontantNonCommision.Visible Then
                ' The non-commissionable row is a snapshot of the shared columns taken now.
                ' Columns added to ValuesInsert after this point (amounts, rates, tax,
                ' NumOperation) do not reach it, so it only gets the ones added to it directly.
                ValuesInsertNonCom = New Dictionary(Of String, Object)(ValuesInsert)
                ValuesInsertNonCom.Add("MontantBrut", nbMontantNonCommision.Value)
                ValuesInsertNonCom.Add("MontantBrutNonComi", True)
                ValuesInsertNonCom.Add("TauxComiComp", 0D)
            End If

            ' When amounts are zeroed, every amount and the tax become 0 and the
            ' non-commissionable row is discarded, so only one row is inserted. Duplicata and
            ' Deplace keep the company rate from txtCommission; the other modes store 0.
            If SetMontantZero Then
                ValuesInsert.Add("MontantBrut", 0)
                ValuesInsert.Add("TauxComiUser", 0)
                ValuesInsert.Add("MontantComiUser", 0)
                ' Ne pas mettre le taux a 0 : le taux du moment de l'avenant sert aux futurs calculs de commission
                ValuesInsert.Add("TauxComiProd", TauxCommProd)
                ValuesInsert.Add("MontantComiProd", 0)
                If m_Mode = e_Mode.Duplicata Or m_Mode = e_Mode.Deplace Then
                    ValuesInsert.Add("TauxComiComp", txtCommission.Value)
                Else
                    ValuesInsert.Add("TauxComiComp", 0)
                End If
                ValuesInsert.Add("MontantComiComp", 0)
                ValuesInsert.Add("NonTaxable", 0)
                ValuesInsert.Add("MontantTaxe", 0)
                ValuesInsert.Add("TauxTaxe", 0)
                If ValuesInsertNonCom.Count > 0 Then
                    ValuesInsertNonCom.Clear()
                End If
            Else
                ' Direct mode (the mode whose key equals g_PKDirect) stores no tax and never keeps
                ' a non-commissionable row. It also adds DateComHistCreer itself, which is why the
                ' later step checks for the key before adding it.
                If EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKDirect Then
                    ValuesInsert.Add("MontantBrut", txtPrimeTerme.Value)

                    TauxCommCabUser = EvrorenCDec(G_DBConnection.GetDataScalar("SELECT Taux FROM `CommissionsHistory` WHERE FKCabinet = " & EvrorenCInt(RowFicheClient("FKCabinet"), 0).ToString & " AND FKSuccursale = " & EvrorenCInt(RowFicheClient("FKSucc"), 0).ToString & " AND FKModule = " & EvrorenCInt(RowFicheClient("FKModule"), 0).ToString & " AND FKEmployer = " & m_user.ID & " AND FKType =" & TauxType & " AND TypeUser = 'User' AND `UpdateDate` <= '" & ucddcDateDebut.DateInMySqlString & "' ORDER BY `UpdateDate` DESC LIMIT 1", 0))

                    ValuesInsert.Add("DateComHistCreer", ValueDateComHistCreer)
                    ' When the commission checkbox is visible, both rates are stored as 0 and the
                    ' producer amount comes from the second entry of m_CommissionMontant, or 0
                    ' when that is not set.
                    If uchcCommission.Visible Then
                        TauxCommCabAN = 0
                        TauxCommProd = 0
                        CommissionAN = m_Commission
                        If m_CommissionMontant Is Nothing Then
                            MontantCommAN = 0
                        Else
                            MontantCommAN = m_CommissionMontant(1)
                        End If
                    Else
                        TauxCommCabAN = txtCommission.Value
                        TauxCommProd = TauxCommProd
                        CommissionAN = m_Commission
                        ' The producer amount is the producer's share of the commission, rounded
                        ' to 2 places with the default to-even rounding. Example: a commission of
                        ' 250 at 40% gives 100.00.
                        MontantCommAN = Math.Round(m_Commission * (TauxCommProd / 100), 2)
                    End If

                    ValuesInsert.Add("TauxComiComp", TauxCommCabAN)
                    ValuesInsert.Add("MontantComiComp", CommissionAN)
                    ValuesInsert.Add("TauxComiProd", TauxCommProd)
                    ValuesInsert.Add("MontantComiProd", MontantCommAN)
                    ValuesInsert.Add("NonTaxable", 0)
                    ValuesInsert.Add("MontantTaxe", 0)
                    ' Clearing the companion dictionary here means the insert step below skips the
                    ' non-commissionable row for direct mode.
                    If ValuesInsertNonCom.Count > 0 Then
                        ValuesInsertNonCom.Clear()
                    End If
                    ValuesInsert.Add("TauxTaxe", 0)
                    ' GetHonnoraire receives the dictionary with no year control, so the fees are
                    ' taken from this control. HonPayedByCie is added only when
                    ' GetIgnorerHonPolice is true.
                    GetHonnoraire(ValuesInsert, Nothing)
                    If GetIgnorerHonPolice() Then
                        ValuesInsert.Add("HonPayedByCie", "1")
                    End If
                Else
                    ' Outside direct mode, the fee columns are added before the premium and the
                    ' commission columns.
                    GetHonnoraire(ValuesInsert, Nothing)
                    If GetIgnorerHonPolice() Then
                        ValuesInsert.Add("HonPayedByCie", "1")
                    End If
                    ValuesInsert.Add("MontantBrut", txtPrimeTerme.Value)
                    TauxCommCabUser = EvrorenCDec(G_DBConnection.GetDataScalar("SELECT Taux FROM `CommissionsHistory` WHERE FKCabinet = " & EvrorenCInt(RowFicheClient("FKCabinet"), 0).ToString & " AND FKSuccursale = " & EvrorenCInt(RowFicheClient("FKSucc"), 0).ToString & " AND FKModule = " & EvrorenCInt(RowFicheClient("FKModule"), 0).ToString & " AND FKEmployer = " & m_user.ID & " AND FKType =" & TauxType & " AND TypeUser = 'User' AND `UpdateDate` <= '" & ucddcDateDebut.DateInMySqlString & "' ORDER BY `UpdateDate` DESC LIMIT 1", 0))
                    If uchcCommission.Visible Then
                        TauxCommCabAN = 0
                        TauxCommCabAN2 = 0
                        CommissionAN = m_Commission
                        If m_CommissionMontant Is Nothing Then
                            CommissionAN2 = 0
                        Else
                            CommissionAN2 = m_CommissionMontant(1)
                        End If
                    Else
                        TauxCommCabAN = txtCommission.Value
                        TauxCommCabAN2 = TauxCommProd
                        CommissionAN = m_Commission
                        CommissionAN2 = Math.Round(m_Commission * (TauxCommProd / 100), 2)
                    End If

                    ValuesInsert.Add("TauxComiComp", TauxCommCabAN)
                    ValuesInsert.Add("MontantComiComp", CommissionAN)
                    ValuesInsert.Add("TauxComiProd", TauxCommCabAN2)
                    ValuesInsert.Add("MontantComiProd", CommissionAN2)
                    ValuesInsert.Add("NonTaxable", txtNonTax.Value)
                    ' The tax on the main row is (premium minus the non-taxable part) times the
                    ' rate, rounded to 2 places with midpoints away from zero. Whatever is left of
                    ' the total tax goes to the non-commissionable row. Example: premium 1000,
                    ' non-taxable 200, rate 9 gives 72.00; a total tax of 81 leaves 9.00.
                    NonTaxAN = m_Taxe - (Math.Round((txtPrimeTerme.Value - txtNonTax.Value) * txtTaxTPA.Value / 100, 2, MidpointRounding.AwayFromZero))
                    ValuesInsert.Add("MontantTaxe", Math.Round((txtPrimeTerme.Value - txtNonTax.Value) * txtTaxTPA.Value / 100, 2, MidpointRounding.AwayFromZero))
                    ValuesInsert.Add("TauxTaxe", txtTaxTPA.Value)
                    If ValuesInsertNonCom.Count > 0 Then
                        ValuesInsertNonCom.Add("MontantTaxe", NonTaxAN)
                        ValuesInsertNonCom.Add("TauxTaxe", txtTaxTPA.Value)
                    End If
                End If
            End If

            ' A NumOperation of 0 is not stored at insert time. The row then gets its own key as
            ' NumOperation after the insert.
            If NumOperation <> 0 Then
                ValuesInsert.Add("NumOperation", NumOperation)
            End If
            ' Dictionary.Add throws on a duplicate key, so the creation date is added only when
            ' direct mode has not added it already.
            If ValuesInsert.ContainsKey("DateComHistCreer") = False Then
                ValuesInsert.Add("DateComHistCreer", ValueDateComHistCreer)
            End If

            'Mise a jour de l'operation sinon insertion 
            iNewOperationPK = EvrorenCInt(G_DBConnection.Insert("Operation", ValuesInsert), 0)
            ' Under VELVOVOLite the new row is moved to a negative key one below the current minimum,
            ' or to -1 if no key is negative yet. Example: minimum -5 gives -6, minimum 12 gives
            ' -1. This runs before the non-commissionable row, the revenue per day and the
            ' NumOperation update, so they and AddCommissionNonCollecter all use the new key.
            If g_Settings.ContainsKey("VELVOVOLite") AndAlso CInt(g_Settings.Item("VELVOVOLite")) <> 0 Then
                MinPoliceNumpkNegative = CInt(G_DBConnection.GetDataScalar("SELECT MIN(PkOperation) FROM Operation"))
                If MinPoliceNumpkNegative < 0 Then
                    MinPoliceNumpkNegative = MinPoliceNumpkNegative - 1
                Else
                    MinPoliceNumpkNegative = -1
                End If
                G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET PkOperation = " & MinPoliceNumpkNegative & " WHERE PkOperation = " & iNewOperationPK)
                iNewOperationPK = MinPoliceNumpkNegative
            End If

            ' The companion row points back to the main row: it takes the caller's NumOperation,
            ' or the new key when none was given.
            If ValuesInsertNonCom.Count > 0 Then
                If NumOperation <> 0 Then
                    ValuesInsertNonCom.Add("NumOperation", NumOperation)
                Else
                    ValuesInsertNonCom.Add("NumOperation", iNewOperationPK)
                End If
                G_DBConnection.Insert("Operation", ValuesInsertNonCom)
            End If

            ' When VerifyAddToMontanParJour allows it, the per-day amounts are recorded over the
            ' policy's start and end dates. They use the commission, the fee and
            ' miscellaneous-charge amounts and the new key, with the later of the start date and
            ' now as the reference date.
            If VerifyAddToMontanParJour() Then
                Dim uneDate As Date
                If ucddcDateDebut.Value > nowDate Then
                    uneDate = ucddcDateDebut.Value
                Else
                    uneDate = nowDate
                End If
                cFunctions.InsertOperFactureMontantParJour(ucddcDateDebut.Value, ucddcDateFin.Value, uneDate, m_Commission, ucHonoraireCharger1.txtHonMontant.Value, UcFraisDiversCharger1.txtHonMontant.Value, iNewOperationPK,
                                                       EvrorenCInt(RowFicheClient("PKFicheClient"), 0), FKPolice, CInt(cbProducteur.SelectedValue))
            End If

            ' With no NumOperation given, the main row points to itself. Example: a new key of
            ' 5021 sets NumOperation to 5021 on row 5021.
            If NumOperation = 0 Then
                G_DBConnection.Update("Operation", {"NumOperation"}.ToList, {iNewOperationPK.ToString}.ToList, "PkOperation =" & iNewOperationPK.ToString, False)
            End If

            ' AddCommissionNonCollecter receives the row's key together with the columns that were
            ' inserted.
            AddCommissionNonCollecter(iNewOperationPK, ValuesInsert)

            ' pour multi année
        Else

            ' FirstTime marks the first year control visited, whether it is enabled or not, so the
            ' code remapping starts with the second control.
            FirstTime = True
            ' A cabinet setting decides whether only the first year counts as new business.
            NouvelPolPlusDunAn = G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")

            For Each unMultiAnnee As ucPoliceMultiAnnee In listeMultiAnnee

                ' After the first year, an N code becomes Renew when only the first year counts as
                ' new, and NewPoliceCount otherwise. R becomes RenewCount, P becomes m_NewPropCon,
                ' and any other code is left unchanged. Codes is reassigned, so the third and
                ' later years are remapped from the code the second year received.
                If FirstTime = False Then
                    Select Case Codes.Item(0)
                        Case "N"
                            If NouvelPolPlusDunAn = e_PolicePlusDunAn.PremiereSeulement Then ' pour multi anne 
                                Codes = g_Config.Codes.Renew
                            Else
                                Codes = g_Config.Codes.NewPoliceCount
                            End If
                        Case "R"
                            Codes = g_Config.Codes.RenewCount
                        Case "P"
                            Codes = g_Config.Codes.m_NewPropCon

                    End Select
                End If


                ' Under the first-year-only setting, rate type 1 becomes 2 from the second year
                ' on. TauxCommProd is not recomputed, so the new type only reaches the user-rate
                ' lookups below.
                If TauxType = 1 AndAlso FirstTime = False And NouvelPolPlusDunAn = e_PolicePlusDunAn.PremiereSeulement Then
                    TauxType = 2
                End If

                ' Disabled years produce no row and no records. The dictionary is copied from the
                ' shared columns, then given this year's code and dates.
                If unMultiAnnee.setEnabled Then
                    ValuesInsertAnnee = New Dictionary(Of String, Object)(ValuesInsert)
                    ValuesInsertAnnee.Add("Code", Codes.Item(0))
                    ValuesInsertAnnee.Add("SousCode", Codes.Item(1))
                    ValuesInsertAnnee.Add("FKCodesousCode", CodeSousCode.GetCodeSousCodePK(Codes.Item(0), Codes.Item(1)))
                    ValuesInsertAnnee.Add("DateEff", unMultiAnnee.dateDebut.DateInMySqlString)
                    If unMultiAnnee.dateDebut.Value > nowDate Then
                        ValuesInsertAnnee.Add("DatePeriode", unMultiAnnee.dateDebut.DateInMySqlString)
                    Else
                        ValuesInsertAnnee.Add("DatePeriode", nowDate)
                    End If

                    ' Each year's non-commissionable row is copied from that year's dictionary, so
                    ' it carries this year's code and dates, with the year's non-commissionable
                    ' amount as its premium.
                    If nbMontantNonCommision.Visible Then
                        ValuesInsertNonCom = New Dictionary(Of String, Object)(ValuesInsertAnnee)
                        ValuesInsertNonCom.Add("MontantBrut", unMultiAnnee.montantNonComish)
                        ValuesInsertNonCom.Add("MontantBrutNonComi", True)
                        ValuesInsertNonCom.Add("TauxComiComp", 0D)
                    End If

                    If SetMontantZero Then
                        ValuesInsertAnnee.Add("MontantBrut", 0)
                        ValuesInsertAnnee.Add("TauxComiUser", 0)
                        ValuesInsertAnnee.Add("MontantComiUser", 0)
                        ValuesInsertAnnee.Add("TauxComiProd", TauxCommProd)
                        ValuesInsertAnnee.Add("MontantComiProd", 0)
                        If m_Mode = e_Mode.Duplicata Or m_Mode = e_Mode.Deplace Then
                            ValuesInsertAnnee.Add("TauxComiComp", txtCommission.Value)
                        Else
                            ValuesInsertAnnee.Add("TauxComiComp", 0)
                        End If

                        ValuesInsertAnnee.Add("MontantComiComp", 0)
                        ValuesInsertAnnee.Add("NonTaxable", 0)
                        ValuesInsertAnnee.Add("MontantTaxe", 0)
                        ValuesInsertAnnee.Add("TauxTaxe", 0)

                        If ValuesInsertNonCom.Count > 0 Then
                            ValuesInsertNonCom.Clear()
                        End If
                    Else
                        ' In direct mode, each year's amounts come from its own entry. The
                        ' producer and user amounts are their rates applied to the year's
                        ' commission, without rounding. Example: 40% of 250 gives 100. The user
                        ' rate is looked up against the policy's start date, not the year's.
                        If EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKDirect Then
                            ValuesInsertAnnee.Add("MontantBrut", unMultiAnnee.montant)
                            TauxCommCabUser = EvrorenCDec(G_DBConnection.GetDataScalar("SELECT Taux FROM `CommissionsHistory` WHERE FKCabinet = " & EvrorenCInt(RowFicheClient("FKCabinet"), 0).ToString & " AND FKSuccursale = " & EvrorenCInt(RowFicheClient("FKSucc"), 0).ToString & " AND FKModule = " & EvrorenCInt(RowFicheClient("FKModule"), 0).ToString & " AND FKEmployer = " & m_user.ID & " AND FKType =" & TauxType & " AND TypeUser = 'User' AND `UpdateDate` <= '" & ucddcDateDebut.DateInMySqlString & "' ORDER BY `UpdateDate` DESC LIMIT 1", 0))
                            ValuesInsertAnnee.Add("TauxComiProd", TauxCommProd)
                            ValuesInsertAnnee.Add("MontantComiProd", TauxCommProd / 100 * (unMultiAnnee.comish))
                            ValuesInsertAnnee.Add("TauxComiUser", TauxCommCabUser)
                            ValuesInsertAnnee.Add("MontantComiUser", TauxCommCabUser / 100 * (unMultiAnnee.comish))
                            ValuesInsertAnnee.Add("TauxComiComp", txtCommission.Value) ' Correction 20131022
                            ValuesInsertAnnee.Add("MontantComiComp", unMultiAnnee.comish)
                            ValuesInsertAnnee.Add("NonTaxable", 0)
                            ValuesInsertAnnee.Add("MontantTaxe", 0)
                            ValuesInsertAnnee.Add("TauxTaxe", 0)
                            If ValuesInsertNonCom.Count > 0 Then
                                ValuesInsertNonCom.Clear()
                            End If

                            ' The year control is passed to GetHonnoraire, and HonPayedByCie
                            ' follows that year's IgnorerHonPolice, not GetIgnorerHonPolice.
                            GetHonnoraire(ValuesInsertAnnee, unMultiAnnee)

                            If unMultiAnnee.UcHonoraireCharger1.IgnorerHonPolice Then
                                ValuesInsertAnnee.Add("HonPayedByCie", "1")
                            End If

                        Else
                            GetHonnoraire(ValuesInsertAnnee, unMultiAnnee)

                            If unMultiAnnee.UcHonoraireCharger1.IgnorerHonPolice Then
                                ValuesInsertAnnee.Add("HonPayedByCie", "1")
                            End If

                            ValuesInsertAnnee.Add("MontantBrut", unMultiAnnee.montant)
                            TauxCommCabUser = EvrorenCDec(G_DBConnection.GetDataScalar("SELECT Taux FROM `CommissionsHistory` WHERE FKCabinet = " & EvrorenCInt(RowFicheClient("FKCabinet"), 0).ToString & " AND FKSuccursale = " & EvrorenCInt(RowFicheClient("FKSucc"), 0).ToString & " AND FKModule = " & EvrorenCInt(RowFicheClient("FKModule"), 0).ToString & " AND FKEmployer = " & m_user.ID & " AND FKType =" & TauxType & " AND TypeUser = 'User' AND `UpdateDate` <= '" & ucddcDateDebut.DateInMySqlString & "' ORDER BY `UpdateDate` DESC LIMIT 1", 0))
                            ValuesInsertAnnee.Add("TauxComiProd", TauxCommProd)
                            ValuesInsertAnnee.Add("MontantComiProd", TauxCommProd / 100 * (unMultiAnnee.comish))
                            ValuesInsertAnnee.Add("TauxComiUser", TauxCommCabUser)
                            ValuesInsertAnnee.Add("MontantComiUser", TauxCommCabUser / 100 * (unMultiAnnee.comish))
                            ValuesInsertAnnee.Add("TauxComiComp", txtCommission.Value) ' Correction 20131113
                            ValuesInsertAnnee.Add("MontantComiComp", unMultiAnnee.comish)
                            ValuesInsertAnnee.Add("NonTaxable", unMultiAnnee.nonTaxe)
                            ' As in the single-row case, the main row gets the tax on the year's
                            ' taxable part, rounded away from zero, and the companion row gets the
                            ' rest of the year's tax.
                            ValueMontantTax = unMultiAnnee.taxe - (Math.Round((unMultiAnnee.montant - unMultiAnnee.nonTaxe) * txtTaxTPA.Value / 100, 2, MidpointRounding.AwayFromZero))
                            ValuesInsertAnnee.Add("MontantTaxe", Math.Round((unMultiAnnee.montant - unMultiAnnee.nonTaxe) * txtTaxTPA.Value / 100, 2, MidpointRounding.AwayFromZero))
                            ValuesInsertAnnee.Add("TauxTaxe", txtTaxTPA.Value)
                            If ValuesInsertNonCom.Count > 0 Then
                                ValuesInsertNonCom.Add("MontantTaxe", ValueMontantTax)
                                ValuesInsertNonCom.Add("TauxTaxe", txtTaxTPA.Value)
                            End If
                        End If
                    End If
                    ' NumOperation is always stored here, even when it is 0. After the first
                    ' inserted year it holds that year's key, so every later year is grouped under
                    ' it.
                    ValuesInsertAnnee.Add("NumOperation", NumOperation)
                    If ValuesInsertAnnee.ContainsKey("DateComHistCreer") = False Then
                        ValuesInsertAnnee.Add("DateComHistCreer", ValueDateComHistCreer)
                    End If

                    ' iNewOperationPK is 0 until the first enabled year is inserted, so only that
                    ' year's key is kept for the return value and for the companion link.
                    If iNewOperationPK = Nothing Then
                        iNewOperationPK = EvrorenCInt(G_DBConnection.Insert("Operation", ValuesInsertAnnee), 0)

                        If ValuesInsertNonCom.Count > 0 Then
                            If NumOperation <> 0 Then
                                ValuesInsertNonCom.Add("NumOperation", NumOperation)
                            Else
                                ValuesInsertNonCom.Add("NumOperation", iNewOperationPK)
                            End If

                            G_DBConnection.Insert("Operation", ValuesInsertNonCom)

                        End If

                        If VerifyAddToMontanParJour() Then
                            Dim uneDate As Date
                            If unMultiAnnee.dateDebut.Value > nowDate Then
                                uneDate = unMultiAnnee.dateDebut.Value
                            Else
                                uneDate = nowDate
                            End If
                            cFunctions.InsertOperFactureMontantParJour(unMultiAnnee.dateDebut.Value, unMultiAnnee.dateFin.Value, uneDate, unMultiAnnee.comish, unMultiAnnee.UcHonoraireCharger1.txtHonMontant.Value,
                                                               unMultiAnnee.UcFraisDiversCharger1.txtHonMontant.Value, iNewOperationPK, EvrorenCInt(RowFicheClient("PKFicheClient"), 0), FKPolice, CInt(cbProducteur.SelectedValue))
                        End If

                    Else

                        ' Later years keep their own key only in PkOpe, which is used just for
                        ' their per-day record.
                        Dim PkOpe As Integer = G_DBConnection.Insert("Operation", ValuesInsertAnnee)

                        If ValuesInsertNonCom.Count > 0 Then
                            ' By this point NumOperation already holds the first year's key, so
                            ' later companion rows link to that group.
                            If NumOperation <> 0 Then
                                ValuesInsertNonCom.Add("NumOperation", NumOperation)
                            Else
                                ValuesInsertNonCom.Add("NumOperation", iNewOperationPK)
                            End If
                            G_DBConnection.Insert("Operation", ValuesInsertNonCom)
                        End If

                        If VerifyAddToMontanParJour() Then
                            Dim uneDate As Date
                            If unMultiAnnee.dateDebut.Value > nowDate Then
                                uneDate = unMultiAnnee.dateDebut.Value
                            Else
                                uneDate = nowDate
                            End If
                            cFunctions.InsertOperFactureMontantParJour(unMultiAnnee.dateDebut.Value, unMultiAnnee.dateFin.Value, uneDate,
                                                               unMultiAnnee.comish, unMultiAnnee.UcHonoraireCharger1.txtHonMontant.Value, unMultiAnnee.UcFraisDiversCharger1.txtHonMontant.Value, PkOpe,
                              EvrorenCInt(RowFicheClient("PKFicheClient"), 0), FKPolice, CInt(cbProducteur.SelectedValue))
                        End If
                    End If

                    ' After the first inserted year, that row is made to point to itself and
                    ' NumOperation takes its key. This is what groups the later years under it.
                    If NumOperation = 0 Then
                        G_DBConnection.Update("Operation", {"NumOperation"}.ToList, {iNewOperationPK.ToString}.ToList, "PkOperation =" & iNewOperationPK.ToString, False)
                        NumOperation = iNewOperationPK
                    End If


                    ' AddCommissionNonCollecter receives the group's NumOperation rather than this
                    ' year's own key. Example: first key 700 and second key 701 both pass 700 when
                    ' the caller gave 0.
                    AddCommissionNonCollecter(NumOperation, ValuesInsertAnnee)


                End If
                ' The flag is cleared after the first control even when that year was disabled, so
                ' the remapping applies from the second control onward.
                If FirstTime = True Then
                    FirstTime = False
                End If

            Next
        End If


        ' Returns the single row's key or the first enabled year's key, negative under VELVOVOLite, or
        ' 0 when no year was enabled.
        Return iNewOperationPK

    End Function

End Class
