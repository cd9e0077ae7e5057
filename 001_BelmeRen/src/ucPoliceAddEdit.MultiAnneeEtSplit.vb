' Builds and fills the multi-year part of the policy editor: it binds the financier list, splits a
' policy longer than a year into one ucPoliceMultiAnnee child per year, and spreads premium,
' non-taxable amount, commission and tax across those children. Two layouts exist: SplitPolice
' cuts fixed 12-month periods from the start date, while SplitPolicReversed makes periods end on
' the end date's month and day, so only the first period can be short. Both keep the children in
' listeMultiAnnee, which the Set...MultiAnnee methods later rewrite in place. Allocation follows
' the same rule throughout: each period except the last gets a rounded share, and the last gets
' whatever remains, so the parts always add up to the entered total. The commission and date
' handlers keep m_Commission, the children's percentage and the end date in step with user input.
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
#Region "Variables"

    'Identique à l'enum e_Mode(du formulaire)

#End Region

    Private Sub setFinancier(PKPolice As Integer, FicheClient As Integer)
        ' "-2" marks that no existing policy row was loaded; it is compared against at the end to
        ' decide whether a selection must be restored.
        Dim vPkframcier As String = "-2"
        Dim vNoContractFra As String = ""

        If m_data IsNot Nothing Then
            'On doit vérifier avant d'enlever le control le mode de financement que l'utilisateur à choisi.
            If cbMode.SelectedValue.ToString() = "1" Then
                vPkframcier = m_data(0)("FKFinancier").ToString()
            Else
                vPkframcier = m_data(0)("PaymentMethod").ToString()
            End If

            vNoContractFra = m_data(0)("NoContractFinancement").ToString()

        End If

        'Récupérer les financier.
        Dim vPkFiltre As Integer = 0
        ' If the key is not numeric, vPkFiltre stays 0, which matches the "0" placeholder row
        ' added below.
        Integer.TryParse(vPkframcier, vPkFiltre)
        ' The OR keeps the policy's current financier in the list even when it has since been made
        ' inactive, so an old policy still shows its value.
        m_ListeFinancier = g_DBConnection.GetDataTable("Select PKFinancier, NomLongFR, NomLongEN, TypeFinancier, Actif, Integration FROM Financiers WHERE Actif OR PKFinancier = " & vPkFiltre.ToString(), False)

        ' Placeholder "none" row with key 0, typed as a company ("Cie").
        Dim r As DataRow = m_ListeFinancier.NewRow()
        r("PKFinancier") = "0"
        r("NomLongFR") = GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAucun", m_user.GetLangueCode)
        r("NomLongEN") = GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAucun", m_user.GetLangueCode)
        r("TypeFinancier") = "Cie"
        r("Actif") = True
        m_ListeFinancier.Rows.InsertAt(r, 0)

        ' Second placeholder with key -1, typed as a payment. It is inserted at index 0 after the
        ' first one, so the final order is -1, 0, then the rows from the database.
        Dim r2 As DataRow = m_ListeFinancier.NewRow()
        r2("PKFinancier") = "-1"
        r2("NomLongFR") = GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAucun", m_user.GetLangueCode)
        r2("NomLongEN") = GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAucun", m_user.GetLangueCode)
        r2("TypeFinancier") = "Paiement"
        r2("Actif") = True
        m_ListeFinancier.Rows.InsertAt(r2, 0)

        With dlkcbFinancier
            .ValueMember = "PKFinancier"
            ' The display column is picked by language code, for example NomLongFR or NomLongEN,
            ' which is why both placeholder rows fill both columns.
            .DisplayMember = "NomLong" & m_user.CodeLangueCourrante
            .DataSource = m_ListeFinancier.DefaultView
        End With

        ' Runs after the data source is bound and before the saved key is reapplied.
        SetListFinancement()

        ' A new policy keeps the default selection; only a loaded row restores its financier and
        ' contract number.
        If vPkframcier <> "-2" Then
            dlkcbFinancier.SelectedValue = vPkFiltre
        End If

        txtNoFinancement.Text = vNoContractFra

    End Sub

    ''' <summary>
    ''' Spreads txtPrimeTerme (and the non-commissionable amount when it is shown) over the existing
    ''' yearly controls without creating new ones.
    ''' </summary>
    Private Sub SetMontantMultiAnnee()

        Dim Montant, MontantComish As Decimal
        Dim Terme = listeMultiAnnee.Count - 1
        Dim MontantPrime = txtPrimeTerme.Value
        Dim MontantPrimeNonCommish As Decimal = EvrorenCDec(IIf(nbMontantNonCommision.Visible, nbMontantNonCommision.Value, 0))
        Dim Nbmois As Integer

        ' Month count from calendar months only, ignoring days: 2021-03-15 to 2024-03-10 gives 36.
        Nbmois = ((ucddcDateFin.Value.Year * 12) + ucddcDateFin.Value.Month) - ((ucddcDateDebut.Value.Year * 12) + ucddcDateDebut.Value.Month)

        ' When the stored term matches the dates, every period is treated as a full 12 months.
        ' Example: premium 1000, m_terme 36, three periods gives 333.33, 333.33, then 1000 -
        ' 666.66 = 333.34 for the last.
        If m_terme = Nbmois Then
            For i As Integer = 0 To Terme
                ' The last period takes the running remainder, which absorbs rounding so the sum
                ' equals the premium.
                If i = Terme Then
                    Montant = MontantPrime
                    MontantComish = MontantPrimeNonCommish
                Else
                    Montant = Math.Round(((txtPrimeTerme.Value / m_terme) * 12), 2)
                    MontantPrime = MontantPrime - Montant
                    MontantComish = Math.Round(((nbMontantNonCommision.Value / m_terme) * 12), 2)
                    MontantPrimeNonCommish = MontantPrimeNonCommish - MontantComish
                End If
                listeMultiAnnee(i).setEnabled = True
                listeMultiAnnee(i).montant = Montant
                If nbMontantNonCommision.Visible Then
                    listeMultiAnnee(i).hideNonComish = False
                    listeMultiAnnee(i).montantNonComish = MontantComish
                Else
                    listeMultiAnnee(i).hideNonComish = True
                    listeMultiAnnee(i).montantNonComish = 0
                End If
            Next
        Else

            ' Otherwise the split is prorated against Nbmois, and only montant is written; the
            ' non-commission fields are left as they were.
            For i As Integer = 0 To Terme
                Dim PolNbMois As Integer

                If i = Terme Then
                    Montant = MontantPrime
                ElseIf CDate(ucddcDateDebut.Value.ToString("yyyy-MM-dd")) >= CDate(listeMultiAnnee(i).dateFin.Value.ToString("yyyy-MM-dd")) Then
                    Montant = 0
                    listeMultiAnnee(i).setEnabled = False
                ElseIf CDate(listeMultiAnnee(i).dateDebut.Value.ToString("yyyy-MM-dd")) < CDate(ucddcDateDebut.Value.ToString("yyyy-MM-dd")) Then
                    ' Example: policy starting 2022-09-01 and a period ending 2023-03-01 gives
                    ' PolNbMois = 6, so the share is premium / Nbmois * 6.
                    PolNbMois = ((listeMultiAnnee(i).dateFin.Value.Year * 12) + listeMultiAnnee(i).dateFin.Value.Month) - ((ucddcDateDebut.Value.Year * 12) + ucddcDateDebut.Value.Month)
                    Montant = Math.Round(((txtPrimeTerme.Value / Nbmois) * PolNbMois), 2)
                    MontantPrime = MontantPrime - Montant
                    listeMultiAnnee(i).setEnabled = True
                Else
                    Montant = Math.Round(((txtPrimeTerme.Value / Nbmois) * 12), 2)
                    MontantPrime = MontantPrime - Montant
                    listeMultiAnnee(i).setEnabled = True
                End If

                listeMultiAnnee(i).montant = Montant

            Next
        End If
    End Sub

    ''' <summary>
    ''' Same allocation as SetMontantMultiAnnee, applied to txtNonTax and written to each child's
    ''' nonTaxe.
    ''' </summary>
    Private Sub setMontantNonTaxMultiAnnee()
        Dim Montant As Decimal
        Dim Terme = listeMultiAnnee.Count - 1
        Dim MontantPrime = txtNonTax.Value
        Dim Nbmois As Integer

        Nbmois = ((ucddcDateFin.Value.Year * 12) + ucddcDateFin.Value.Month) - ((ucddcDateDebut.Value.Year * 12) + ucddcDateDebut.Value.Month)

        ' Full 12-month shares when the term matches the date span, with the remainder going to
        ' the last period.
        If m_terme = Nbmois Then
            For i As Integer = 0 To Terme
                If i = Terme Then
                    Montant = MontantPrime
                Else
                    Montant = Math.Round(((txtNonTax.Value / m_terme) * 12), 2)
                    MontantPrime = MontantPrime - Montant
                End If
                listeMultiAnnee(i).nonTaxe = Montant
            Next
        Else

            For i As Integer = 0 To Terme
                Dim PolNbMois As Integer

                ' Same three cases as the premium split: last takes the remainder, periods ended
                ' before the start get 0, partial periods are prorated by months.
                If i = Terme Then
                    Montant = MontantPrime
                ElseIf CDate(ucddcDateDebut.Value.ToString("yyyy-MM-dd")) >= CDate(listeMultiAnnee(i).dateFin.Value.ToString("yyyy-MM-dd")) Then
                    Montant = 0
                ElseIf CDate(listeMultiAnnee(i).dateDebut.Value.ToString("yyyy-MM-dd")) < CDate(ucddcDateDebut.Value.ToString("yyyy-MM-dd")) Then
                    PolNbMois = ((listeMultiAnnee(i).dateFin.Value.Year * 12) + listeMultiAnnee(i).dateFin.Value.Month) - ((ucddcDateDebut.Value.Year * 12) + ucddcDateDebut.Value.Month)
                    Montant = Math.Round(((txtNonTax.Value / Nbmois) * PolNbMois), 2)
                    MontantPrime = MontantPrime - Montant
                Else
                    Montant = Math.Round(((txtNonTax.Value / Nbmois) * 12), 2)
                    MontantPrime = MontantPrime - Montant
                End If
                listeMultiAnnee(i).nonTaxe = Montant
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same allocation applied to the tax total m_Taxe and written to each child's taxe. Unlike the
    ''' premium split, it does not enable or disable any period.
    ''' </summary>
    Private Sub setTaxeMultiAnnee()
        Dim Montant As Decimal
        Dim Terme = listeMultiAnnee.Count - 1
        Dim Total = m_Taxe
        Dim Nbmois As Integer

        Nbmois = ((ucddcDateFin.Value.Year * 12) + ucddcDateFin.Value.Month) - ((ucddcDateDebut.Value.Year * 12) + ucddcDateDebut.Value.Month)

        ' Example: m_Taxe 90, m_terme 24, two periods gives 45.00 and then 90 - 45 = 45.00.
        If m_terme = Nbmois Then
            For i As Integer = 0 To Terme
                If i = Terme Then
                    Montant = Total
                Else
                    Montant = Math.Round(((m_Taxe / m_terme) * 12), 2)
                    Total = Total - Montant
                End If
                listeMultiAnnee(i).taxe = Montant
            Next
        Else

            For i As Integer = 0 To Terme
                Dim PolNbMois As Integer

                If i = Terme Then
                    Montant = Total
                ElseIf CDate(ucddcDateDebut.Value.ToString("yyyy-MM-dd")) >= CDate(listeMultiAnnee(i).dateFin.Value.ToString("yyyy-MM-dd")) Then
                    Montant = 0
                ElseIf CDate(listeMultiAnnee(i).dateDebut.Value.ToString("yyyy-MM-dd")) < CDate(ucddcDateDebut.Value.ToString("yyyy-MM-dd")) Then
                    PolNbMois = ((listeMultiAnnee(i).dateFin.Value.Year * 12) + listeMultiAnnee(i).dateFin.Value.Month) - ((ucddcDateDebut.Value.Year * 12) + ucddcDateDebut.Value.Month)
                    Montant = Math.Round(((m_Taxe / Nbmois) * PolNbMois), 2)
                    Total = Total - Montant
                Else
                    Montant = Math.Round(((m_Taxe / Nbmois) * 12), 2)
                    Total = Total - Montant
                End If
                listeMultiAnnee(i).taxe = Montant
            Next
        End If
    End Sub

    ''' <summary>
    ''' A client row with TPA = "N" forces the TPA tax to zero and locks the field; any other value
    ''' leaves the field as it is.
    ''' </summary>
    Private Sub SetTPA()
        If m_RowFicheClient("TPA").ToString() = "N" Then
            txtTaxTPA.Value = 0
            txtTaxTPA.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Splits an amount across the yearly controls by days instead of months and overwrites each
    ''' child's montant.
    ''' </summary>
    Private Sub SplitMoney(Montant As Decimal)
        'Split police.

        Dim RestMontant As Decimal
        Dim NbJours As Integer
        ' DateDiff with DateInterval.Day ignores the week arguments; one day is subtracted from
        ' the span, and each period is measured the same way below.
        NbJours = CInt(DateDiff(DateInterval.Day, ucddcDateDebut.Value, ucddcDateFin.Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) - 1

        RestMontant = Montant
        For i As Integer = 0 To (listeMultiAnnee.Count - 1)
            Dim MontantAnnee As Decimal
            Dim pol As ucPoliceMultiAnnee

            pol = listeMultiAnnee.Item(i)

            If i = listeMultiAnnee.Count - 1 Then
                MontantAnnee = RestMontant
            Else
                Dim PolNbJours As Integer
                PolNbJours = CInt(DateDiff(DateInterval.Day, pol.dateDebut.Value, pol.dateFin.Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) - 1
                ' Example: 1000 over a total of 729 days with a 364-day period gives round(1000 /
                ' 729 * 364, 2) = 499.31, and the last period gets the remainder.
                MontantAnnee = Math.Round((Montant / NbJours) * PolNbJours, 2)
            End If

            pol.montant = MontantAnnee
            RestMontant = RestMontant - MontantAnnee
        Next

    End Sub

    ''' <summary>
    ''' Splits the policy into periods that end on the end date's month and day, working from the
    ''' start date forward.
    ''' </summary>
    Private Sub SplitPolicReversed()
        'Cette fonction sert à diviser les polices en plusieurs à rebours.
        Dim annee As Integer = 1
        Dim DateDebut, DateFin As Date
        Dim LabelX As Integer = Me.Width

        Dim Nbmois As Integer
        Dim TabIndex As Integer
        Dim ucpol As ucPoliceMultiAnnee

        ' One month is added when both dates fall in the same month and the start day is earlier,
        ' so a span that runs a few days past an exact year count still goes above 12.
        Nbmois = DateExtension.MonthDifference(ucddcDateFin.Value, ucddcDateDebut.Value)
        If ucddcDateFin.Value.Month = ucddcDateDebut.Value.Month Then
            If ucddcDateDebut.Value.Day < ucddcDateFin.Value.Day Then
                Nbmois += 1
            End If
        End If

        ' Converting to the date string and back to Date drops the time part, so the loop test
        ' DateDebut <> DateFin compares calendar days only.
        DateDebut = DateExtension.ToMysqlDateString(ucddcDateDebut.Value)
        DateFin = DateExtension.ToMysqlDateString(ucddcDateFin.Value)

        ' The split only happens for more than 12 months, when multi-year is allowed, and when a
        ' real start date is set.
        If Nbmois > 12 And CanMultiAnnee And DateDebut > g_DateNull Then
            Me.SuspendLayout()

            ' The total premium is locked once yearly children exist; the amounts are then driven
            ' by the children.
            txtPrimeTerme.ReadOnly = True

            TabIndex = dlkcbFinancier.TabIndex + 1

            ' The loop stops only when a boundary lands exactly on DateFin, which works because
            ' every boundary uses DateFin's month and day.
            Do While DateDebut <> DateFin
                Dim DateIntermediaire As Date

                ' The next boundary is DateFin's month/day in the start year if that is still
                ' ahead, otherwise in the following year. Example: 2021-03-15 to 2023-06-30 gives
                ' 2021-03-15→2021-06-30, then →2022-06-30, then →2023-06-30.
                DateIntermediaire = CDate(IIf(DateDebut < CDate(DateDebut.Year.ToString & "-" & DateFin.Month & "-" & DateFin.Day), DateDebut.Year.ToString & "-" & DateFin.Month & "-" & DateFin.Day, (DateDebut.Year + 1).ToString & "-" & DateFin.Month & "-" & DateFin.Day))

                ' The owning form is passed to the child, either the direct parent when it is a
                ' Form or the parent form otherwise.
                If TypeOf Me.Parent Is Form Then
                    Dim frm As Form = DirectCast(Me.Parent, Form)
                    ucpol = New ucPoliceMultiAnnee(frm, m_user, annee, GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringTitrePlusDunAns", m_user.GetLangueCode), DateDebut, DateIntermediaire, m_RowFicheClient("FKCabinet"), m_RowFicheClient("FKSucc"), m_Mode, m_RowFicheClient("HonProf").ToString() = "Y")
                Else
                    Dim frm As Form = Me.ParentForm
                    ucpol = New ucPoliceMultiAnnee(frm, m_user, annee, GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringTitrePlusDunAns", m_user.GetLangueCode), DateDebut, DateIntermediaire, m_RowFicheClient("FKCabinet"), m_RowFicheClient("FKSucc"), m_Mode, m_RowFicheClient("HonProf").ToString() = "Y")
                End If

                ' The start advances before the next pass, so each child's end is the next child's
                ' start.
                DateDebut = DateIntermediaire
                ucpol.ComishPour = txtCommission.Value
                ucpol.PourcentTaxe = txtTaxTPA.Value

                ' In direct mode, every child's fee control is flagged as direct.
                If EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = EvrorenCInt(g_Config.Mode.Direct, 0) Then
                    ucpol.UcHonoraireCharger1.SetHisDirect = True
                End If
                ' Children are placed left to right after the existing content, starting at the
                ' current width, with tab order continuing after the financier combo.
                ucpol.Location = New Point(LabelX, 0)
                ucpol.TabIndex = TabIndex
                ucpol.TabStop = True

                TabIndex = TabIndex + 1

                AddHandler ucpol.FDValueChanged, AddressOf Me.calculFDLabelTotal

                AddHandler ucpol.HonValueChanged, AddressOf Me.calculHonLabelTotal

                ' Only this layout wires MontantChanged, so editing a child's amount triggers
                ' calculMontantMultiAnnee.
                AddHandler ucpol.MontantChanged, AddressOf Me.calculMontantMultiAnnee

                Me.Controls.Add(ucpol)
                LabelX = LabelX + ucpol.Width

                listeMultiAnnee.Add(ucpol)
                ucpol.BringToFront()
                annee += 1
            Loop

            ' The single-period fee controls are hidden and total labels are shown instead,
            ' because each child now holds its own fees.
            UcFraisDiversCharger1.Visible = False
            lblHonTotal.Visible = True

            ucHonoraireCharger1.Visible = False
            lblFDTotal.Visible = True
            ' The control grows to fit all children; PoliceSizeChanged below lets the container
            ' adjust to the new width.
            Me.Width = LabelX

            Me.ResumeLayout()
            calculMontantMultiAnnee()
            ' Totals for fees and charges are recomputed except in consultation mode, where the
            ' amounts are left as loaded.
            If m_Mode <> e_Mode.Consultation Then
                calculFDLabelTotal()
                calculHonLabelTotal()
            End If

            RaiseEvent PoliceSizeChanged()
        End If
    End Sub

    ''' <summary>
    ''' Creates duree children in 12-month steps from the start date and gives each its share of
    ''' premium, non-commission, non-taxable, commission and tax.
    ''' </summary>
    Private Sub SplitPolice(duree As Integer)
        'Enlever les controles génériques d'ajout.
        Dim TabIndex As Integer

        Dim LabelX As Integer = Me.Width

        Dim DateDebut, DateFin As Date

        Dim NbMois As Integer

        Dim MontPrime, MontNonTax, MontComm, MontTax, MontPrimeNonComish As Decimal
        Dim NBAnnee As Integer

        Dim ucpol As ucPoliceMultiAnnee
        ' Passed to each child and reduced by 12 per period, so each child receives the months
        ' still remaining.
        NbMois = DateExtension.MonthDifference(ucddcDateFin.Value, ucddcDateDebut.Value)

        DateDebut = ucddcDateDebut.Value
        DateFin = ucddcDateFin.Value
        ' Running remainders; each non-last period subtracts its share, and the last period
        ' receives what is left.
        MontPrime = txtPrimeTerme.Value
        MontPrimeNonComish = EvrorenCDec(IIf(nbMontantNonCommision.Visible, nbMontantNonCommision.Value, 0D))
        MontNonTax = txtNonTax.Value
        MontComm = m_Commission
        MontTax = m_Taxe

        Me.SuspendLayout()

        UcFraisDiversCharger1.Visible = False
        lblHonTotal.Visible = True

        ucHonoraireCharger1.Visible = False
        lblFDTotal.Visible = True

        TabIndex = dlkcbFinancier.TabIndex + 1

        For NBAnnee = 1 To duree

            If TypeOf Me.Parent Is Form Then
                Dim frm As Form = DirectCast(Me.Parent, Form)
                ucpol = New ucPoliceMultiAnnee(frm, m_user, NBAnnee, GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringTitrePlusDunAns", m_user.GetLangueCode), DateDebut, NbMois, m_RowFicheClient("FKCabinet"), m_RowFicheClient("FKSucc"), m_Mode, m_RowFicheClient("HonProf").ToString() = "Y", txtTaxTPA.Value, txtCommission.Value)

            Else
                Dim frm As Form = Me.ParentForm
                ucpol = New ucPoliceMultiAnnee(frm, m_user, NBAnnee, GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringTitrePlusDunAns", m_user.GetLangueCode), DateDebut, NbMois, m_RowFicheClient("FKCabinet"), m_RowFicheClient("FKSucc"), m_Mode, m_RowFicheClient("HonProf").ToString() = "Y", txtTaxTPA.Value, txtCommission.Value)

            End If

            ' Only the last child gets the real end date; the earlier ones end where their own
            ' month count puts them.
            If NBAnnee = duree Then
                ucpol.SetEndDate = DateFin
            End If

            Dim div As Decimal
            Dim divNonTax As Decimal
            Dim divComish As Decimal
            Dim divTax As Decimal
            Dim divPrimeNonComish As Decimal

            If NBAnnee = duree Then
                div = MontPrime
                divNonTax = MontNonTax
                divComish = MontComm
                divTax = MontTax
                divPrimeNonComish = MontPrimeNonComish
            Else
                ' Shares come from m_terme, not from the dates. Example: commission 300, m_terme
                ' 36, duree 3 gives 100.00, 100.00, 100.00.
                div = Math.Round(((txtPrimeTerme.Value / m_terme) * 12), 2)
                MontPrime = MontPrime - div

                divPrimeNonComish = Math.Round(((nbMontantNonCommision.Value / m_terme) * 12), 2)
                MontPrimeNonComish = MontPrimeNonComish - divPrimeNonComish

                divNonTax = Math.Round(((txtNonTax.Value / m_terme) * 12), 2)
                MontNonTax = MontNonTax - divNonTax
                divComish = Math.Round(((m_Commission / m_terme) * 12), 2)
                MontComm = MontComm - divComish
                divTax = Math.Round(((m_Taxe / m_terme) * 12), 2)
                MontTax = MontTax - divTax
            End If
            ucpol.Location = New Point(LabelX, 0)
            ucpol.comish = divComish
            ucpol.montant = div

            ' The non-commission amount is copied only while its field is visible; otherwise the
            ' child hides it and holds 0.
            If nbMontantNonCommision.Visible Then
                ucpol.hideNonComish = False
                ucpol.montantNonComish = divPrimeNonComish
            Else
                ucpol.hideNonComish = True
                ucpol.montantNonComish = 0
            End If

            ucpol.nonTaxe = divNonTax
            ucpol.taxe = divTax

            If EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = EvrorenCInt(g_Config.Mode.Direct, 0) Then
                ucpol.UcHonoraireCharger1.SetHisDirect = True
            End If

            ucpol.TabIndex = TabIndex
            ucpol.TabStop = True
            TabIndex = TabIndex + 1

            AddHandler ucpol.FDValueChanged, AddressOf Me.calculFDLabelTotal

            AddHandler ucpol.HonValueChanged, AddressOf Me.calculHonLabelTotal

            Me.Controls.Add(ucpol)
            LabelX = LabelX + ucpol.Width

            listeMultiAnnee.Add(ucpol)
            ucpol.BringToFront()
            ' The next child starts exactly 12 months later.
            DateDebut = DateDebut.AddMonths(12)
            NbMois = NbMois - 12

        Next

        Me.Width = LabelX

        ' Unlike SplitPolicReversed, totals are recomputed before ResumeLayout, and MontantChanged
        ' is not wired here.
        If m_Mode <> e_Mode.Consultation Then
            calculFDLabelTotal()
            calculHonLabelTotal()
        End If

        Me.ResumeLayout()
        RaiseEvent PoliceSizeChanged()

    End Sub

    Private Sub txtPrimeTerme_SizeChanged(sender As System.Object, e As System.EventArgs) Handles txtPrimeTerme.SizeChanged
    End Sub

#Region "Recalcule"


    ''' <summary>
    ''' Handles value changes on both the premium and the commission. In percent mode, m_Commission
    ''' = round(rate / 100 * premium) to the field's precision, away from zero: 15 on 1000 gives
    ''' 150.00 and the label "X 1000 = 150.00$".
    ''' </summary>
    Private Sub txtCommission_TextChanged(sender As EvrorenNumbox, Value As Decimal) Handles txtPrimeTerme.ValueChange, txtCommission.ValueChange

        If m_TypeCommission = e_TypeCommission.Pourcent Then
            m_Commission = Math.Round((txtCommission.Value / 100) * txtPrimeTerme.Value, txtCommission.DecimalPrecision, MidpointRounding.AwayFromZero)
            Me.lblCommissionResult.Text = "X " & txtPrimeTerme.Value.ToString & " = " & m_Commission.ToString("0.00$")
        Else
            m_Commission = txtCommission.Value
            Me.lblCommissionResult.Text = m_Commission.ToString("0.00$")
        End If

        ' Children only receive the new rate when the commission field itself changed; a premium
        ' change does not touch them.
        If sender.Name = "txtCommission" Then
            For Each ucpol As ucPoliceMultiAnnee In listeMultiAnnee
                ucpol.ComishPour = sender.Value
            Next
        End If

        ' Every mode except read-only reports the new commission to listeners.
        If m_Mode <> e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object) From {{"Commission", m_Commission}})
        End If

    End Sub

    ''' <summary>
    ''' On leaving the field in cancellation mode, the value is forced negative: 250 and -250 both
    ''' become -250.
    ''' </summary>
    Private Sub txtNonTax_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtNonTax.LostFocus
        If m_Mode = e_Mode.Annulation Then
            txtNonTax.Value = Math.Abs(txtNonTax.Value) * -1
        End If
    End Sub

    ''' <summary>
    ''' Same sign rule for the term premium in cancellation mode.
    ''' </summary>
    Private Sub txtPrimeTerme_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPrimeTerme.LostFocus
        If m_Mode = e_Mode.Annulation Then
            txtPrimeTerme.Value = Math.Abs(txtPrimeTerme.Value) * -1
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Changes made by code (m_InternalDateChange), a null start date, and consultation mode skip
    ''' the end-date handling but still reach the recalculation at the end.
    ''' </summary>
    Private Sub ucddcDateDebut_ValueChange(Sender As System.Object, e As System.EventArgs)
        If Not m_InternalDateChange And Not ucddcDateDebut.Value = g_DateNull And Not m_Mode = e_Mode.Consultation Then

            ' Before any split, and while the end date is editable, the end date defaults to one
            ' year after the start.
            If listeMultiAnnee.Count <= 0 And ucddcDateFin.Enabled Then
                ucddcDateFin.Value = ucddcDateDebut.Value.AddYears(1)
            End If

            If Not IsNothing(m_user) Then
                ' An end date before a real start date (year above 1) is shown in the error colour
                ' and marked not validated; otherwise the normal state is restored.
                If ucddcDateFin.Value < ucddcDateDebut.Value And ucddcDateDebut.Value.Year > 1 Then
                    ucddcDateFin.MskBackColor = g_DisplayColors.ErrorColor
                    ucddcDateFin.MyStatus = e_ControlStatus.ValidatedNotOK
                Else
                    ucddcDateFin.MskBackColor = g_DisplayColors.DefaultColor
                    ucddcDateFin.MyStatus = e_ControlStatus.Normal
                End If
            End If
        End If

        ' The annual premium is recalculated on every call, including those that skipped the
        ' checks above.
        RecalculPrimeAnuel()

    End Sub

End Class
