' Computes the totals, tax rates and term shown by the policy entry control, and reacts to changes
' in the insurer, line, genre, mode and cancellation-reason combos. When a policy spans more than
' one year, per-year child controls in listeMultiAnnee hold the figures; the calcul methods sum
' only the enabled children into the parent labels and fields, raise MyDataChanged outside
' Read_Only mode, then call RecalculThisPolice. The combo handlers cascade: a mode change resets
' the tax fields and the insurer's value column, then calls the insurer handler directly, which
' recomputes tax through CalculPourcentTax and may rebuild the yearly split through calculTerme.
' The insurer and genre handlers skip CalculateTaux while m_Loading is set.
Imports System.ComponentModel
Imports BelmeRen.MyExtensions
Imports System.Data.SqlClient

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl

#Region "Method"
    ''' <summary>
    ''' Sums the misc-charge totals of the enabled yearly controls and stores the same sum in both
    ''' the multi-line and policy-level fields. With no yearly controls the total is 0 and the label
    ''' reads "0.00$". RecalculThisPolice runs last so that it sees the updated fields.
    ''' </summary>
    Private Sub calculFDLabelTotal()
        Dim Total = 0@
        For Each Multi In listeMultiAnnee ' fd
            If Multi.setEnabled Then
                Total += Multi.getFDTotal()
            End If
        Next
        lblFDTotal.Text = Total.ToString("0.00$")
        m_FDMultiLigneMontantTotal = Total
        m_FDMontantTotal = Total
        If m_Mode <> e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{"FD", Total}})
        End If
        RecalculThisPolice()
    End Sub 'calculFDLabelTotal

    ''' <summary>
    ''' Same pattern as calculFDLabelTotal for fees, but it also accumulates the two fee amounts,
    ''' taxes and rates separately, with index 0 for the first fee and index 1 for the second. Rates
    ''' are added like the amounts, so two enabled years at 5 each store 10 in m_HonPourcents(0).
    ''' </summary>
    Private Sub calculHonLabelTotal()
        Dim mtTotal As Decimal = 0@
        Dim MontantHon1 = 0@
        Dim MontantHon2 = 0@
        Dim TaxeHon1 = 0@
        Dim TaxeHon2 = 0@
        Dim TauxHon1 = 0@
        Dim TauxHon2 = 0@

        For Each Multi In listeMultiAnnee ' hon
            If Multi.setEnabled Then
                mtTotal += Multi.getHonTotal()
                MontantHon1 += Multi.GetMontantHon1
                MontantHon2 += Multi.GetMontantHon2
                TaxeHon1 += Multi.GetTaxeHon1
                TaxeHon2 += Multi.GetTaxeHon2
                TauxHon1 += Multi.GetTauxHon1
                TauxHon2 += Multi.GetTauxHon2
            End If

        Next
        lblHonTotal.Text = mtTotal.ToString("0.00$")
        m_HonMultiLigneMontantTotal = mtTotal
        m_HonMontantTotal = mtTotal
        m_HonMontants(0) = MontantHon1
        m_HonMontants(1) = MontantHon2
        m_HonPourcents(0) = TauxHon1
        m_HonPourcents(1) = TauxHon2
        m_HonTaxes(0) = TaxeHon1
        m_HonTaxes(1) = TaxeHon2
        If m_Mode <> e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{"Hon", mtTotal}})
        End If
        RecalculThisPolice()
    End Sub 'calculHonLabelTotal

    ''' <summary>
    ''' Pushes the summed net premium of the enabled years into txtPrimeTerme. Tax and commission
    ''' are read back from the children's label text, so each label must hold a number that CDec can
    ''' parse under the current culture; an empty label makes CDec throw.
    ''' </summary>
    Private Sub calculMontantMultiAnnee()
        Dim total = 0@
        Dim taxe As Decimal = 0
        Dim PrimeNet As Decimal = 0@
        For Each multi In listeMultiAnnee
            If multi.setEnabled Then
                PrimeNet += multi.GetMontantPrime
                ' Each year is rounded before adding. Two years at 10.004 give 20.00, whereas
                ' rounding the raw sum of 20.008 would give 20.01.
                taxe += Math.Round(CDec(multi.lblResultTaxTPA.Text), 2)
                total += Math.Round(CDec(multi.lblCommissionResult.Text), 2)
            End If
        Next
        txtPrimeTerme.Value = PrimeNet
        m_Taxe = taxe
        lblResultTaxTPA.Text = m_Taxe.ToString
        lblCommissionResult.Text = total.ToString
    End Sub
    ''' <summary>
    ''' Sets the TPA rate in txtTaxTPA and the fee tax rate, and does nothing unless a mode is
    ''' selected. The rules apply in this order: a client flagged "N" gets 0, direct mode gets 0,
    ''' otherwise a taxable insurer takes the genre's rate, a non-zero stored rate from m_data then
    ''' overrides it, and Annulation or Avenant finally force the stored rate.
    ''' </summary>
    Private Sub CalculPourcentTax()

        If Not IsNothing((cbMode.SelectedItem)) Then
            ' ------ TPA ------------

            If m_RowFicheClient("TPA").ToString <> "N" Then ' verifier si le client est exmpte de taxe
                If mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.g_PKDirect Then ' si mode direct => taxe 0
                    txtTaxTPA.Value = 0@
                Else ' si mode != direct 
                    If Not IsNothing(cbGEnre.SelectedItem) Then
                        If cbAssureur.SelectedItem IsNot Nothing Then
                            If CBool(DirectCast(cbAssureur.SelectedItem, DataRowView).Row("EstTaxable")) Then
                                txtTaxTPA.Value = Math.Round(mEvroren.EvrorenCDec(CType(cbGEnre.SelectedItem, DataRowView)("TauxTaxe")), 2)
                            End If
                        End If
                    End If
                    ' The stored rate replaces the genre rate only when it is non-zero, so a
                    ' stored 0 leaves the genre rate in place.
                    If m_data IsNot Nothing Then

                        If mEvroren.EvrorenCDec(m_data(0)("TaxeTaux")) <> 0 Then
                            txtTaxTPA.Value = Math.Round(mEvroren.EvrorenCDec(m_data(0)("TaxeTaux")), 2)
                        End If
                    End If


                End If
            Else
                txtTaxTPA.Value = 0@
            End If        ' ------ TPA ------------

            ' For cancellation and amendment the stored rate wins over everything computed above,
            ' even over the 0 set for an exempt client or for direct mode, and even when the
            ' stored rate is itself 0.
            If m_Mode = e_Mode.Annulation Or m_Mode = e_Mode.Avenant Then
                If m_data IsNot Nothing Then
                    txtTaxTPA.Value = Math.Round(mEvroren.EvrorenCDec(m_data(0)("TaxeTaux")), 2)

                End If
            End If
            ' ------- HonTaxe
            If Not IsNothing(cbGEnre.SelectedItem) Then
                ' The fee tax rate comes from the genre alone; mode and client exemption do not
                ' affect it.
                m_TauxTaxeHon = mEvroren.EvrorenCDec(CType(cbGEnre.SelectedItem, DataRowView)("TauxTaxeHon"))
            Else
                m_TauxTaxeHon = 0@
            End If
            ' ------ HonTaxe ------------

        End If


    End Sub 'CalculPourcentTax


    ''' <summary>
    ''' Toggles the premium, non-commissioned amount and non-taxable amount boxes together, and also
    ''' zeroes them. In Consultation mode the premium and non-commissioned values are kept, but
    ''' txtNonTax is still cleared.
    ''' </summary>
    Private Sub SetTxtPrimeEnabled(ByRef enabled As Boolean)
        txtPrimeTerme.Enabled = enabled
        txtPrimeTerme.ReadOnly = Not enabled
        nbMontantNonCommision.Enabled = enabled
        nbMontantNonCommision.ReadOnly = Not enabled
        If m_Mode <> e_Mode.Consultation Then
            nbMontantNonCommision.Value = New Decimal
            txtPrimeTerme.Value = New Decimal
        End If

        txtNonTax.Enabled = enabled
        txtNonTax.ReadOnly = Not enabled
        txtNonTax.Value = New Decimal
    End Sub

    ''' <summary>
    ''' Does nothing during setup or when updateDateValue is false. m_terme counts calendar months
    ''' between the start and end months and ignores the days. From day 15 of a month to day 20 of
    ''' the same month a year later gives 12 months, Math.Ceiling gives 1 year, and because 15 &lt;
    ''' 20 the extra day range makes it 2 years.
    ''' </summary>
    Private Sub calculTerme()
        If IsSetup Then
        ElseIf updateDateValue Then
            m_terme = ((ucddcDateFin.Value.Year * 12) + ucddcDateFin.Value.Month) - ((ucddcDateDebut.Value.Year * 12) + ucddcDateDebut.Value.Month)
            ' Any existing yearly controls are removed first, so the split is always rebuilt from
            ' scratch.
            ClearPoliceMultiAnnee()
            ' Math.Ceiling returns a Double that is narrowed to Integer here: 13 months give 2
            ' years, 24 give 2 and 25 give 3.
            Dim nbAnnee As Integer = Math.Ceiling(m_terme / 12)
            If m_terme = 12 And ucddcDateDebut.Value.Day < ucddcDateFin.Value.Day Then
                nbAnnee += 1
            End If
            ' A split requires an editable mode, a start date, more than one year, and an insurer
            ' that allows multi-year. Otherwise the single-policy path below is used.
            If m_Mode <> e_Mode.Read_Only AndAlso ucddcDateDebut.Value <> g_DateNull AndAlso nbAnnee > 1 And CanMultiAnnee Then
                ' This reads the selected mode row, so a mode must already be selected. In direct
                ' mode during proposition billing, add or renewal, the mode is locked and the
                ' multi-year premium checkbox is offered.
                Dim IsModeDirect = mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.EvrorenCInt(g_Config.Mode.Direct, 0)
                If IsModeDirect And m_Mode.In(e_Mode.Fact_Proposition, e_Mode.Ajout, e_Mode.Renouvellement) Then
                    cbMode.Enabled = False
                    chkPrimeMultiAnnee.Visible = True
                    chkPrimeMultiAnnee.Enabled = True
                End If
                ' Amendments and cancellations lock the premium boxes and split through
                ' SplitPolicReversed; the other modes split into nbAnnee yearly controls. Fees are
                ' then spread over the years.
                If m_Mode = e_Mode.Avenant Or m_Mode = e_Mode.Annulation Then
                    If txtPrimeTerme.Enabled Then
                        SetTxtPrimeEnabled(False)
                    End If
                    SplitPolicReversed()
                Else
                    SplitPolice(nbAnnee)
                End If
                UpdateHonMultiAnnee()
            Else
                ' Single-year path: premium entry is re-enabled, the direct fee and misc-charge
                ' editors are shown, and the summed labels used for multi-year are hidden.
                If Not txtPrimeTerme.Enabled AndAlso m_Mode <> e_Mode.Read_Only Then
                    SetTxtPrimeEnabled(True)
                End If
                UcFraisDiversCharger1.Visible = True
                lblHonTotal.Visible = False
                ucHonoraireCharger1.Visible = True
                lblFDTotal.Visible = False
                RecalculThisPolice()
            End If
        End If
    End Sub
#End Region

#Region "Event"

    ''' <summary>
    ''' Bound to both cbAssureur and cbLigne, and also called directly with Nothing arguments from
    ''' the mode handler. Apart from CalculateTaux, all of its work needs a selected insurer.
    ''' </summary>
    Private Sub cbAssureur_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbAssureur.SelectedIndexChanged, cbLigne.SelectedIndexChanged
        If Not m_Loading Then
            CalculateTaux()
        End If

        Dim l_assu As DataRowView = CType(cbAssureur.SelectedItem, DataRowView)
        If Not IsNothing(cbAssureur.SelectedItem) Then

            ' AssuFacturableColumn is set by the mode handler to the direct or agency billable
            ' column, so the error mark follows the current mode.
            cbAssureur.SetInError(Not CBool(DirectCast(cbAssureur.SelectedItem, DataRowView)(AssuFacturableColumn)))
            Dim assu As DataRowView = l_assu
            ' A non-taxable insurer clears and locks TPA. A taxable one unlocks it only in agency
            ' mode for the listed entry modes, or when the licence allows custom tax; in every
            ' other case the enabled state is left as it was.
            If CInt(assu("EstTaxable")) = 0 Then ' l'assureur selectionne n'est pas taxable
                txtTaxTPA.Value = New Decimal
                txtTaxTPA.Enabled = False
            Else
                If Not (mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.EvrorenCInt(g_Config.Mode.Direct, 0)) And (m_Mode = e_Mode.Proposition Or m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.Duplicata Or m_Mode = e_Mode.Integration Or g_Licence.TaxePersonaliser) Then ' si le mode est agence
                    txtTaxTPA.Enabled = True
                End If
            End If
            ' HisCIME insurers use the uchcCommission editor, seeded with m_Commission, in place
            ' of the plain commission boxes and result label.
            If CBool(assu("HisCIME")) Then
                uchcCommission.Visible = True
                uchcCommission.Enabled = True
                txtCommission.Visible = False
                txtCommission.Enabled = False
                txtCommissionProd.Enabled = False
                lblCommissionResult.Visible = False
                lblCommissionResult.Enabled = False
                uchcCommission.SetHonCabinet = m_Commission
            Else
                uchcCommission.Visible = False
                uchcCommission.Enabled = False
                txtCommission.Visible = True
                txtCommission.Enabled = True
                txtCommissionProd.Enabled = True
                lblCommissionResult.Visible = True
                lblCommissionResult.Enabled = True

            End If
            ' Acts only when the insurer's PrimeSansCommission flag disagrees with the box's
            ' current visibility. The premium box is resized to make or reclaim room, the yearly
            ' controls are told to show or hide the matching field, and PrimeSplitChange is
            ' raised. Hiding the box also resets its value to 0.
            If CBool(assu("PrimeSansCommission")) AndAlso Not nbMontantNonCommision.Visible Then
                nbMontantNonCommision.Visible = True
                txtPrimeTerme.Width = nbMontantNonCommision.Location.X - 2 - txtPrimeTerme.Location.X
                If listeMultiAnnee.Count > 0 Then
                    For Each Multi In listeMultiAnnee
                        Multi.hideNonComish = False
                    Next
                End If

                RaiseEvent PrimeSplitChange()
            ElseIf nbMontantNonCommision.Visible AndAlso Not CBool(assu("PrimeSansCommission")) Then
                nbMontantNonCommision.Visible = False
                txtPrimeTerme.Width = nbMontantNonCommision.Location.X + nbMontantNonCommision.Width - txtPrimAnuel.Location.X
                If listeMultiAnnee.Count > 0 Then
                    For Each Multi In listeMultiAnnee
                        Multi.hideNonComish = True
                    Next
                End If

                nbMontantNonCommision.Value = 0
                RaiseEvent PrimeSplitChange()
            End If
            ' The previous permission is kept so that calculTerme rebuilds the split only when the
            ' insurer's NoMultiAnnee flag actually changes it.
            Dim l_can_multi_annee = CanMultiAnnee
            CanMultiAnnee = Not CBool(CType(cbAssureur.SelectedItem, DataRowView)("NoMultiAnnee"))
            ' ------ TPA ------------
            CalculPourcentTax()
            If CanMultiAnnee <> l_can_multi_annee Then
                calculTerme()
            End If
            Dim liste_mode_can_emetteur As New List(Of e_Mode)
            liste_mode_can_emetteur.Add(e_Mode.Quotation)
            liste_mode_can_emetteur.Add(e_Mode.Proposition)
            liste_mode_can_emetteur.Add(e_Mode.Ajout)
            liste_mode_can_emetteur.Add(e_Mode.Renouvellement)
            liste_mode_can_emetteur.Add(e_Mode.Quote_Prop)
            liste_mode_can_emetteur.Add(e_Mode.Fact_Proposition)

            ' For an issuing insurer, its own emitter is checked first, then the other active
            ' emitters of branch m_fkSucc in query order, stopping at the first with a matching
            ' counter group. When txtNoPol is disabled no check runs, so PKEmetteur ends on the
            ' last row returned.
            If CBool(l_assu("IsEmetteur")) Then
                Dim emetteur_found As Boolean = False
                PKEmetteur = l_assu("PKEmetteur")
                If txtNoPol.Enabled Then
                    emetteur_found = VerifierEmeteur()
                End If
                If Not emetteur_found Then
                    For Each sub_dr As DataRow In G_DBConnection.GetDataTable("SELECT PKEmetteur FROM `Emetteur` WHERE PKEmetteur <>" & CInt(l_assu("PKEmetteur")) & " AND FKSuccursale = " & m_fkSucc & " AND Actif;", False).Rows
                        If Not emetteur_found Then
                            PKEmetteur = CInt(sub_dr("PKEmetteur"))
                            If txtNoPol.Enabled Then
                                emetteur_found = VerifierEmeteur()
                            End If
                        End If
                    Next
                End If
            Else
                ' A non-issuing insurer hides automatic number generation and unlocks manual
                ' policy-number entry if that generation had locked it.
                If btGenAutomatique.Enabled AndAlso Not txtNoPol.Enabled Then
                    txtNoPol.Enabled = True
                End If
                btGenAutomatique.Visible = False
                btGenAutomatique.Enabled = False
                GenAutomatique = False
            End If

            ' Default fees depend on the insurer, so they are reloaded after every other
            ' insurer-driven change.
            ucHonoraireCharger1.ReloadDefaultHon()
        End If
    End Sub
    ''' <summary>
    ''' Looks up the counter group of PKEmetteur that lists the selected genre in LstFKGenre or has
    ''' no list. A descending sort puts NULL last in MySQL, so a genre-specific group is preferred.
    ''' Any matching row returns True, even an exhausted one. With CompteurMax 100, Compteur 95 to
    ''' 99 turns the button orange and 75 to 94 turns it yellow. At 100 or more the button is left
    ''' as it was. With no group the button turns red and is disabled.
    ''' </summary>
    Private Function VerifierEmeteur() As Boolean
        Dim Data = G_DBConnection.GetDataTable(String.Format("SELECT Compteur, CompteurMax FROM EmetteurGroupe WHERE FKEmetteur = {0} AND (FIND_IN_SET({1},LstFKGenre) OR LstFKGenre IS NULL)
ORDER BY LstFKGenre DESC", PKEmetteur.ToString, cbGEnre.SelectedValue), False)
        If Data.Rows.Count > 0 Then
            VerifierEmeteur = True
            Dim Compteur As Integer = Data.Rows(0)("Compteur")
            Dim CompteurMax As Integer = Data.Rows(0)("CompteurMax")
            If Compteur < CompteurMax Then
                If Compteur > (CompteurMax - 6) Then
                    btGenAutomatique.BackColor = Color.Orange
                    btGenAutomatique.MyDefaultColors = Color.Orange
                ElseIf Compteur > (CompteurMax - 26) Then
                    btGenAutomatique.BackColor = Color.Yellow
                    btGenAutomatique.MyDefaultColors = Color.Yellow
                Else
                    btGenAutomatique.BackColor = DefaultBackColor
                    btGenAutomatique.MyDefaultColors = DefaultBackColor
                End If
                btGenAutomatique.Visible = True
                btGenAutomatique.Enabled = True
            End If
        Else
            VerifierEmeteur = False
            btGenAutomatique.BackColor = Color.Red
            btGenAutomatique.Enabled = False
        End If
    End Function
    ''' <summary>
    ''' Reports the combo's SelectedText under the combo's name.
    ''' </summary>
    Private Sub cbAssureur_SelectedValueChanged(sender As Object, e As EventArgs)
        If m_Mode <> e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{CType(sender, EvrorenCombobox).Name, CType(sender, EvrorenCombobox).SelectedText}})
        End If
    End Sub

    ''' <summary>
    ''' A genre change recomputes both the commission rates and the tax rates, except while loading.
    ''' </summary>
    Private Sub cbGEnre_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGEnre.SelectedIndexChanged
        If Not m_Loading Then
            CalculateTaux()
            CalculPourcentTax()
        End If
    End Sub

    Private Sub cbGEnre_SelectedValueChanged(sender As Object, e As EventArgs)
        If m_Mode <> e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{CType(sender, EvrorenCombobox).Name, CType(sender, EvrorenCombobox).SelectedText}})
        End If
    End Sub

    ''' <summary>
    ''' The genre list becomes the table at the same index as the selected line in m_GenresList, so
    ''' a line must be selected. The display column is chosen by the current user's language code
    ''' suffix.
    ''' </summary>
    Private Sub cbLigne_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbLigne.SelectedIndexChanged
        cbGEnre.DisplayMember = "DescLong" & m_user.CodeLangueCourrante
        cbGEnre.DataSource = m_GenresList.Tables(cbLigne.SelectedIndex)
        cbGEnre.ValueMember = "PKGenre"
    End Sub
    ''' <summary>
    ''' Reports the DisplayMember, which is the column name and not the selected value.
    ''' </summary>
    Private Sub cbLigne_SelectedValueChanged(sender As Object, e As EventArgs)
        If m_Mode <> e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{CType(sender, EvrorenCombobox).Name, CType(sender, EvrorenCombobox).DisplayMember}})
        End If
    End Sub
    ''' <summary>
    ''' Picks the billable column for the mode, then sets fees, tax boxes and the financer filter
    ''' for direct or agency. Every yearly control then receives the current TPA rate, and the
    ''' insurer handler runs last. Duplicata clears the insurer outside loading.
    ''' </summary>
    Private Sub cbMode_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbMode.SelectedIndexChanged
        Dim isTaxable = False
        Dim status = g_Config.PoliceStatus.NewPolice
        Dim valueTaxable As Integer = -1

        Dim valueTaxePercent = 0
        Dim AssuIndex As Integer = 0
        If cbMode.SelectedValue.ToString() = g_Config.Mode.Direct Then
            AssuFacturableColumn = "FacturationPossible_Direct"
        Else
            AssuFacturableColumn = "FacturationPossible_Agence"
        End If
        If cbAssureur.SelectedIndex > -1 Then
            valueTaxable = mEvroren.EvrorenCInt(CType(cbAssureur.SelectedItem, DataRowView)(cbMode.SelectedValue.ToString), 0)
        End If

        If cbMode.SelectedIndex > -1 Then
            If mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.EvrorenCInt(g_Config.Mode.Direct, 0) Then ' si on est en mode direct
                ucHonoraireCharger1.SetHisDirect = True
                If listeMultiAnnee.Count > 0 Then
                    For Each Multi In listeMultiAnnee
                        Multi.UcHonoraireCharger1.SetHisDirect = True
                    Next
                End If
                txtNonTax.Value = New Decimal
                txtTaxTPA.Value = New Decimal
                ucHonoraireCharger1.ReloadDefaultHon()
                txtNonTax.Enabled = False
                txtTaxTPA.Enabled = False
                If Not IsNothing(m_ListeFinancier) Then
                    SetListFinancement()
                End If
                RaiseEvent ModeChanged(CType(cbMode.SelectedItem, DataRowView)("PKMode"))
            Else ' mode agence
                ucHonoraireCharger1.SetHisDirect = False
                If listeMultiAnnee.Count > 0 Then
                    For Each Multi In listeMultiAnnee
                        Multi.UcHonoraireCharger1.SetHisDirect = False
                    Next
                End If
                txtNonTax.Enabled = True
                txtTaxTPA.Enabled = True
                If (cbAssureur.SelectedItem IsNot Nothing) AndAlso CInt(CType(cbAssureur.SelectedItem, DataRowView)("EstTaxable")) = 0 Then '' MANTIS: #1824:S Ajuste HON2
                    txtTaxTPA.Value = New Decimal
                    txtTaxTPA.Enabled = isTaxable Or g_Licence.TaxePersonaliser                        '' MANTIS: #1824:F
                End If

                If Not m_data Is Nothing Then
                    ' The status comes from the loaded policy, and defaults to NewPolice when none
                    ' is loaded.
                    status = Integer.Parse(m_data(0)("FKStatusPolice").ToString)
                End If

                If Not (m_Mode = e_Mode.Ajout) And Not (m_Mode = e_Mode.Renouvellement) _
                    And Not (m_Mode = e_Mode.Proposition) And Not (m_Mode = e_Mode.Duplicata) And Not (m_Mode = e_Mode.Integration) Then
                    ' Outside the entry modes listed, TPA editing in agency mode is allowed only
                    ' when the licence permits custom tax.
                    txtTaxTPA.Enabled = isTaxable Or g_Licence.TaxePersonaliser
                End If
                'Mantis #998
                If m_Mode = e_Mode.Consultation AndAlso (status = g_Config.PoliceStatus.NewQuote Or status = g_Config.PoliceStatus.NewProp) Then
                    ' A consulted policy that is still a new quote or a new proposition keeps TPA
                    ' editable.
                    txtTaxTPA.Enabled = True
                End If

                CalculPourcentTax()
                If Not IsNothing(m_ListeFinancier) Then
                    SetListFinancement()
                End If
                ucHonoraireCharger1.ReloadDefaultHon()
                RaiseEvent ModeChanged(CType(cbMode.SelectedItem, DataRowView)("PKMode"))
            End If
        End If
        ' Runs after the mode logic so that each year receives the rate just set.
        For Each Multi In listeMultiAnnee
            Multi.PourcentTaxe = txtTaxTPA.Value
        Next
        ' The insurer combo's value column is named by the mode value, so the same insurer row
        ' yields a different value per mode.
        cbAssureur.ValueMember = cbMode.SelectedValue.ToString
        If m_Mode = e_Mode.Duplicata AndAlso Not m_Loading Then
            cbAssureur.SelectedIndex = -1
        End If
        ' Called explicitly because switching ValueMember need not change the selected index, yet
        ' the insurer-dependent state must follow the new mode.
        cbAssureur_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Filters the financers to payment or SimplePIN integration in direct mode, and to 'Cie' in
    ''' agency mode; any other mode keeps the current filter. When nothing is selected, the first
    ''' visible row is selected.
    ''' </summary>
    Private Sub SetListFinancement()
        If Not IsNothing(m_ListeFinancier) Then
            If mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.EvrorenCInt(g_Config.Mode.Direct, 0) Then
                m_ListeFinancier.DefaultView.RowFilter = "TypeFinancier = 'Paiement' or Integration='SimplePIN'"
            ElseIf mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = mEvroren.EvrorenCInt(g_Config.Mode.Agence, 0) Then
                m_ListeFinancier.DefaultView.RowFilter = "TypeFinancier = 'Cie'"
            End If
            If dlkcbFinancier.SelectedIndex = -1 Then
                dlkcbFinancier.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared value-change handler for all four combos; it reports the name of the combo and the
    ''' value of the selected row in its display column. It is skipped when nothing is selected or
    ''' in Read_Only mode.
    ''' </summary>
    Private Sub cbMode_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbAssureur.SelectedValueChanged, cbGEnre.SelectedValueChanged, cbLigne.SelectedValueChanged, cbMode.SelectedValueChanged
        If CType(sender, EvrorenCombobox).SelectedItem IsNot Nothing AndAlso m_Mode <> e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object)() From {{CType(sender, EvrorenCombobox).Name, CType(CType(sender, EvrorenCombobox).SelectedItem, DataRowView)(CType(sender, EvrorenCombobox).DisplayMember)}})
        End If
    End Sub

    Private Sub cbRaisonAnnulation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbRaisonAnnulation.SelectedIndexChanged
        Dim row As DataRowView = CType(cbRaisonAnnulation.SelectedItem, DataRowView)
        ' An Editable row sets DropDown, which lets the user type the reason text; the others
        ' keep DropDownList, which blocks typed text.
        If CBool(row("Editable")) Then
            cbRaisonAnnulation.DropDownStyle = ComboBoxStyle.DropDown
        Else
            cbRaisonAnnulation.DropDownStyle = ComboBoxStyle.DropDownList
        End If

    End Sub

    ''' <summary>
    ''' Removes each yearly control and shrinks this control by their combined width, then raises
    ''' PoliceSizeChanged so the host can resize. Layout is suspended during the removals. With an
    ''' empty list the width is unchanged, but the event is still raised.
    ''' </summary>
    Private Sub ClearPoliceMultiAnnee()
        Dim WidthWindow = 0
        SuspendLayout()
        For Each Multi In listeMultiAnnee
            Me.Controls.Remove(Multi)
            WidthWindow += Multi.Width
        Next
        listeMultiAnnee.Clear()
        Width -= WidthWindow
        RaiseEvent PoliceSizeChanged()
        ResumeLayout()
    End Sub

    ''' <summary>
    ''' The misc-charge editor closes as soon as focus leaves it.
    ''' </summary>
    Private Sub UcFraisDiversCharger1_Leave(sender As Object, e As EventArgs) Handles UcFraisDiversCharger1.Leave
        UcFraisDiversCharger1.HideForm()
    End Sub

#End Region

End Class
