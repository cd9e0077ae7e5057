' LoadData fills this policy add/edit control from one Polices row, chosen by policy number and
' the client file's PKFicheClient, and adjusts what it loads to the current m_Mode. Depending on
' the mode it keeps or skips the policy number, the premiums and the start date, and for a renewal
' it works out a new term from the old one. It copies balances, tax and commission values into
' fields, sets the combo boxes, and calls the producer and commission change handlers directly so
' their logic runs on the loaded values. It then passes the term premium to both fee child
' controls and fills commission and fee displays case by case per mode. CalculPourcentTax runs
' last, whether or not a row was loaded.
Partial Public Class ucPoliceAddEdit
    Inherits UserControl
    Implements ICloneable

#Region " Load Data"

    Private Sub LoadData()
        ' A row is read only for a positive policy number or in AjoutPW mode; otherwise only
        ' CalculPourcentTax at the end runs.
        If m_PoliceNum > 0 Or m_Mode = e_Mode.AjoutPW Then
            ' Every later read uses row 0, so this query must return at least one row.
            m_data = G_DBConnection.GetDataTable("SELECT * FROM Polices WHERE PoliceNum = " & m_PoliceNum.ToString & " AND FKFicheClient = " & m_RowFicheClient("PKFicheClient").ToString, False)

            m_PKAssure = EvrorenCInt(m_data(0)("FKAssure"), 0)

            ' In AjoutPW the row supplies the other values, but txtPolNum is not overwritten with
            ' its PoliceNum.
            If m_Mode <> e_Mode.AjoutPW Then
                txtPolNum.Text = m_data(0)("PoliceNum").ToString
            End If

            txtNoPol.Text = m_data(0)("NoPolice").ToString

            ' Annulation leaves the three premium fields with whatever they already held.
            If m_Mode <> e_Mode.Annulation Then
                txtPrimeTerme.Value = EvrorenCDec(m_data(0)("PrimeTotal"))
                txtNonTax.Value = EvrorenCDec(m_data(0)("NonTaxable"))
                nbMontantNonCommision.Value = EvrorenCDec(m_data(0)("PrimeNonCom"))
            End If

            ' Avenant and Annulation clear the start date; Renouvellement keeps the stored date
            ' here and replaces it just below.
            If m_Mode = e_Mode.Avenant Or m_Mode = e_Mode.Annulation Then
                ucddcDateDebut.Value = g_DateNull
            Else
                ucddcDateDebut.Value = EvrorenCDate(m_data(0)("DateEffective"))
            End If

            ucddcDateFin.Value = EvrorenCDate(m_data(0)("DateEcheance"))

            If m_Mode = e_Mode.Renouvellement Then ' Calcul la prochaine échéance selon la période du renouvellement
                ' A renewal term starts on the old expiry date.
                ucddcDateDebut.Value = EvrorenCDate(m_data(0)("DateEcheance"))

                Dim datedeb, dateFin As DateTime

                ' If the day of month differs, the old term length in days is reused with
                ' leap-year corrections; if it matches, the term is counted in months.
                If CDate(m_data(0)("DateEffective")).Day <> CDate(m_data(0)("DateEcheance")).Day Then ' si la date effective n'est pas la même journée que la date d'échéance on met la différence de jours
                    Dim numjour As Integer
                    ' The old term's length in days is reused for the new term.
                    numjour = DateDiff(DateInterval.Day, CDate(m_data(0)("DateEffective")), CDate(m_data(0)("DateEcheance")))

                    datedeb = CDate(m_data(0)("DateEffective"))
                    dateFin = CDate(m_data(0)("DateEcheance"))
                    Dim TestyearDebut As Boolean = CalculateHasLeapYear(datedeb, dateFin)

                    ' Both variables are reset to the old expiry, so the second leap-year check
                    ' covers the old expiry up to the old expiry plus numjour.
                    dateFin = CDate(m_data(0)("DateEcheance"))
                    datedeb = CDate(m_data(0)("DateEcheance"))
                    Dim dateAddition As DateTime

                    dateAddition = datedeb.AddDays(numjour) 'On ajoute le nombre de jour à la date de l'échéance
                    Dim TestyearFin As Boolean = CalculateHasLeapYear(dateFin, dateAddition)

                    ' A flag on the old span removes one day, and a flag on the new span adds one;
                    ' when both are set they cancel. Example: 366 days with only the old span
                    ' flagged gives 365.
                    If TestyearDebut = True Then
                        numjour = numjour - 1
                    End If

                    If TestyearFin = True Then
                        numjour = numjour + 1
                    End If

                    ' ucddcDateDebut already holds the old expiry, so the new end is the old
                    ' expiry plus the adjusted day count.
                    ucddcDateFin.Value = ucddcDateDebut.Value.AddDays(numjour)

                Else ' si Non on met au 12 ou au n mois
                    Dim num As Integer

                    ' A numeric Periode gives the term in months, so Periode 6 adds 6 months to
                    ' the old expiry; any other value falls back to 12 months.
                    If IsNumeric(m_data(0)("Periode")) = True Then
                        num = m_data(0)("Periode")
                        ucddcDateFin.Value = EvrorenCDate(m_data(0)("DateEcheance")).AddMonths(num)
                    Else
                        ucddcDateFin.Value = EvrorenCDate(m_data(0)("DateEcheance")).AddMonths(12)
                    End If

                End If

            End If

            ' These record the dates after the mode adjustments, so for a renewal they hold the
            ' computed dates rather than the stored ones.
            m_dateDebutOri = ucddcDateDebut.Value
            m_dateFinOri = ucddcDateFin.Value

            txtPrimAnuel.Value = EvrorenCDec(m_data(0)("PrimeAnnuel"))
            lblSoldeResult.Text = EvrorenCDec(m_data(0)("Solde")).ToString("0.00 $")

            ' In Deplace and AjoutPW, m_SoldeCumul keeps the value it held before this call.
            If m_Mode <> e_Mode.Deplace And m_Mode <> e_Mode.AjoutPW Then
                m_SoldeCumul = EvrorenCDec(m_data(0)("Solde"))
            End If

            m_SoldeHon = EvrorenCDec(m_data(0)("SoldeHon"))
            m_SoldeNonTax = EvrorenCDec(m_data(0)("SoldeNonTax"))
            m_SoldePrime = EvrorenCDec(m_data(0)("SoldePrime"))
            m_SoldeTax = EvrorenCDec(m_data(0)("SoldeTax"))

            Comment = m_data(0)("Notes").ToString

            cbMode.SelectedValue = EvrorenCInt(m_data(0)("FKMode"), 0)
            cbLigne.SelectedValue = EvrorenCInt(m_data(0)("FKClasse"), 0)
            cbAssureur.SelectedValue = EvrorenCInt(m_data(0)("FKCie"), 0)
            cbGEnre.SelectedValue = EvrorenCInt(m_data(0)("FKGenre"), 0)
            cbProducteur.SelectedValue = EvrorenCInt(m_data(0)("FKEmployer"), 0)

            ' The handler is called with Nothing for sender and arguments so the
            ' producer-dependent logic runs for the loaded producer.
            cbProducteur_SelectedValueChanged(Nothing, Nothing)

            m_Commission = EvrorenCDec(m_data(0)("CommissionMontant"))

            ' Only a fixed commission sets m_TypeCommission here; otherwise it keeps its previous
            ' value.
            If m_data(0)("CommissionIsFixe") Then
                m_TypeCommission = e_TypeCommission.Fixe
            End If

            m_Taxe = EvrorenCDec(m_data(0)("Taxe"))

            If m_Mode <> e_Mode.AjoutPW Then
                m_Solde = EvrorenCDec(m_data(0)("Solde"))
            End If

            ' In Consultation the annual premium is not recalculated, so the stored PrimeAnnuel
            ' stays on screen.
            If m_Mode <> e_Mode.Consultation Then
                RecalculPrimeAnuel()
            End If

            ' The commission handler runs on the current txtCommission value, before the mode
            ' cases below may replace that value.
            txtCommission_TextChanged(txtCommission, txtCommission.Value)

            ' Both fee controls receive the term premium; in Annulation that is the value the
            ' premium field held before, since it was not reloaded.
            ucHonoraireCharger1.ChangePrimeTerme(txtPrimeTerme.Value)

            UcFraisDiversCharger1.ChangePrimeTerme(txtPrimeTerme.Value)

            ' The stored tax rate is shown rounded to 2 decimals.
            txtTaxTPA.Value = Math.Round(EvrorenCDec(m_data(0)("TaxeTaux")), 2)

            Select Case m_Mode
                Case Is = e_Mode.Consultation

                    ucHonoraireCharger1.txtHonMontant.Value = EvrorenCDec(m_data(0)("Honoraire"))

                    Dim Commission As Decimal
                    Dim CommissionProd As Decimal
                    Dim CommHonCab As Decimal
                    Commission = EvrorenCDec(m_data(0)("CommissionMontant"))
                    CommissionProd = EvrorenCDec(m_data(0)("CommissionProd"))
                    ' The cabinet share is the total commission minus the producer share; for
                    ' example, 150 minus 40 gives 110.
                    CommHonCab = Commission - CommissionProd
                    uchcCommission.SetHonCabinet = CommHonCab
                    uchcCommission.SetHonProd = CommissionProd

                    m_HonMontantTotal = EvrorenCDec(m_data(0)("Honoraire"))

                    ' A fixed commission shows the amount rounded to cents; otherwise it shows the
                    ' percentage rounded to the field's DecimalPrecision.
                    If m_data(0)("CommissionIsFixe") Then
                        txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionMontant")), 2)
                    Else
                        txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionPourcent")), txtCommission.DecimalPrecision)
                    End If

                    txtCommission.BackColor = Control.DefaultBackColor

                    lblCommissionResult.Text = EvrorenCDec(m_data(0)("CommissionMontant")).ToString("0.00 $")

                    ' Consultation loads miscellaneous fees through LoadFraisDivers, while
                    ' Read_Only loads them directly.
                    LoadFraisDivers()

                Case Is = e_Mode.Read_Only

                    ucHonoraireCharger1.txtHonMontant.Value = EvrorenCDec(m_data(0)("Honoraire"))

                    ' Fees are looked up by cabinet, client file and policy number, within the
                    ' current start and end dates passed as MySQL-format strings.
                    UcFraisDiversCharger1.LoadFrais(CInt(m_data(0)("FKCabinet")), CInt(m_data(0)("FKFicheClient")), CInt(m_data(0)("PoliceNum")), ucddcDateDebut.DateInMySqlString, ucddcDateFin.DateInMySqlString)

                    If m_data(0)("CommissionIsFixe") Then
                        txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionMontant")), 2)
                    Else
                        txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionPourcent")), txtCommission.DecimalPrecision)
                    End If

                    txtCommission.BackColor = Control.DefaultBackColor

                    lblCommissionResult.Text = EvrorenCDec(m_data(0)("CommissionMontant")).ToString("0.00 $")

                    lblResultTaxTPA.Text = EvrorenCDec(m_data(0)("Taxe")).ToString("0.00 $")

                Case Is = e_Mode.Fact_Proposition
                    ' An automatic fee fills one total amount; otherwise the cabinet and producer
                    ' parts are set separately from Hon1Montant and Hon2montant.
                    If m_HonAutomatique = True Then
                        ucHonoraireCharger1.txtHonMontant.Value = EvrorenCDec(m_data(0)("Honoraire"))
                    Else
                        ucHonoraireCharger1.SetHonCabinet = EvrorenCDec(m_data(0)("Hon1Montant"))
                        ucHonoraireCharger1.SetHonProd = EvrorenCDec(m_data(0)("Hon2montant"))
                    End If

                    ' When the split commission control is visible, the commission is shown as
                    ' cabinet and producer parts; otherwise it is shown as a single value in
                    ' txtCommission.
                    If uchcCommission.Visible Then
                        Dim MontantCom As Decimal
                        MontantCom = EvrorenCDec(m_data(0)("CommissionMontant"))
                        Dim ComProd As Decimal
                        ComProd = EvrorenCDec(m_data(0)("CommissionProd"))

                        uchcCommission.SetHonCabinet = MontantCom - ComProd
                        uchcCommission.SetHonProd = ComProd
                        m_HonMontantTotal = EvrorenCDec(m_data(0)("Honoraire"))
                    Else
                        If m_data(0)("CommissionIsFixe") Then
                            txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionMontant")), 2)
                        Else
                            txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionPourcent")), txtCommission.DecimalPrecision)
                        End If

                        txtCommission.BackColor = Control.DefaultBackColor
                    End If

                ' A cancellation shows no commission split.
                Case Is = e_Mode.Annulation
                    uchcCommission.SetHonCabinet = 0
                    uchcCommission.SetHonProd = 0

                Case Else
                    If uchcCommission.Visible Then
                        Dim MontantCom As Decimal
                        MontantCom = EvrorenCDec(m_data(0)("CommissionMontant"))
                        Dim ComProd As Decimal
                        ComProd = EvrorenCDec(m_data(0)("CommissionProd"))

                        uchcCommission.SetHonCabinet = MontantCom - ComProd
                        uchcCommission.SetHonProd = ComProd
                        m_HonMontantTotal = EvrorenCDec(m_data(0)("Honoraire"))
                    Else
                        If m_data(0)("CommissionIsFixe") Then
                            txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionMontant")), 2)
                        Else
                            txtCommission.Value = Math.Round(EvrorenCDec(m_data(0)("CommissionPourcent")), txtCommission.DecimalPrecision)
                        End If

                        txtCommission.BackColor = Control.DefaultBackColor
                    End If

            End Select
        End If

        ' This also runs when no row was loaded, so the tax percentage is always refreshed.
        CalculPourcentTax()
    End Sub

#End Region


End Class
