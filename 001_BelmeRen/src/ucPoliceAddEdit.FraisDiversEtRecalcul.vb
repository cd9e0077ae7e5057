' Computes and stores a policy's fees, miscellaneous charges, annual premium, tax and balance for
' the policy add/edit control. The fee and charge child controls are loaded first. The
' recalculation methods then read the premium, non-commission, non-taxable and tax-rate fields,
' write results into labels and fields, and raise MyDataChanged in every mode except Read_Only.
' When listeMultiAnnee holds lines, it decides whether RecalculThisPolice and SaveFraisDivers use
' per-term (multi-year) totals or single-term totals. SaveFraisDivers writes the charge rows, then
' updates the policy, operation and invoice totals. setComishMultiAnnee spreads m_Commission over
' the same term lines.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports BelmeRen.ClassEvroren
Imports BelmeRen.StringsManagement
Imports BelmeRen.EvrorenXusSrv

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' The child control's properties must be set before InitializeMe. LoadFrais then fetches the
    ''' charges for the policy in m_data(0), using the start and end dates currently shown in the
    ''' date pickers.
    ''' </summary>
    Private Sub LoadFraisDivers()
        UcFraisDiversCharger1.PKCabinet = m_data(0)("FKCabinet")
        UcFraisDiversCharger1.PKSuccursale = m_data(0)("FKSuccursales")
        UcFraisDiversCharger1.CurrentLangCode = m_user.CodeLangueCourrante
        UcFraisDiversCharger1.PrimeTerme = m_SoldePrime
        UcFraisDiversCharger1.Mode = m_Mode
        UcFraisDiversCharger1.InitializeMe()

        UcFraisDiversCharger1.LoadFrais(CInt(m_data(0)("FKCabinet")), CInt(m_data(0)("FKFicheClient")), CInt(m_data(0)("PoliceNum")), ucddcDateDebut.DateInMySqlString, ucddcDateFin.DateInMySqlString)
    End Sub


    ''' <summary>
    ''' Each list holds two entries: index 0 comes from the Hon1 columns and index 1 from the Hon2
    ''' columns. A missing fee type becomes 0.
    ''' </summary>
    Private Sub LoadHonpreviousValue()
        Dim HonMontants = New List(Of Decimal)
        Dim HonPourcents = New List(Of Decimal)
        Dim HonTypes = New List(Of Integer)
        Dim HonTaxes = New List(Of Decimal)

        HonPourcents.add(EvrorenCDec(m_data(0)("Hon1Pourcent")))
        HonPourcents.add(EvrorenCDec(m_data(0)("Hon2Pourcent")))
        HonMontants.add(EvrorenCDec(m_data(0)("Hon1Montant")))
        HonMontants.add(EvrorenCDec(m_data(0)("Hon2Montant")))
        HonTypes.add(EvrorenCInt(m_data(0)("Hon1Type"), 0))
        HonTypes.add(EvrorenCInt(m_data(0)("Hon2Type"), 0))
        HonTaxes.add(EvrorenCDec(m_data(0)("Hon1TauxTaxe")))
        HonTaxes.add(EvrorenCDec(m_data(0)("Hon2TauxTaxe")))

        ucHonoraireCharger1.SetValues(HonPourcents, HonMontants, HonTypes, HonTaxes)
        ' The charges are reloaded with the key taken from m_RowFicheClient and m_PoliceNum rather
        ' than from m_data.
        UcFraisDiversCharger1.LoadFrais(EvrorenCInt(m_RowFicheClient("FKCabinet"), 0), EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), m_PoliceNum, ucddcDateDebut.DateInMySqlString, ucddcDateFin.DateInMySqlString)
    End Sub

    ''' <summary>
    ''' Starts from term premium plus the non-commission amount, then may replace that value
    ''' depending on m_Mode, the multi-year lines and the prorata box.
    ''' </summary>
    Private Sub RecalculPrimeAnuel()
        ' A default Date has year 1, so nothing is recalculated until both dates have been set.
        If ucddcDateDebut.Value.Year > 1 And ucddcDateFin.Value.Year > 1 Then
            txtPrimAnuel.Value = txtPrimeTerme.Value + nbMontantNonCommision.Value
            Dim modesMultiAnnee As List(Of e_Mode) = New List(Of e_Mode)
            modesMultiAnnee.Add(e_Mode.Quotation)
            modesMultiAnnee.Add(e_Mode.Proposition)
            modesMultiAnnee.Add(e_Mode.Ajout)
            modesMultiAnnee.Add(e_Mode.Renouvellement)
            modesMultiAnnee.Add(e_Mode.Quote_Prop)
            modesMultiAnnee.Add(e_Mode.Fact_Proposition)
            modesMultiAnnee.Add(e_Mode.Deplace)
            modesMultiAnnee.Add(e_Mode.Duplicata)

            If m_Mode = e_Mode.Avenant Then
                ' Reads the stored policy row to compare dates. Rows(0) assumes the policy number
                ' and client match an existing row.
                Dim row As DataRow = G_DBConnection.GetDataTable("SELECT DateEffective, DateEcheance, Periode FROM Polices WHERE PoliceNum = " & CStr(m_PoliceNum) & " AND FKFicheClient = " & m_RowFicheClient("PKFicheClient").ToString, False).Rows(0)

                ' A start date earlier than the stored effective date sets the annual premium to
                ' 0.
                If ucddcDateDebut.Value.Date < Date.Parse(row("DateEffective").ToString).Date Then
                    txtPrimAnuel.Value = 0
                Else
                    If listeMultiAnnee.Count > 1 Then
                        ' With more than one multi-year line, an amendment takes the last line's
                        ' amount.
                        txtPrimAnuel.Value = listeMultiAnnee.Item(listeMultiAnnee.Count - 1).montant
                    End If
                End If

                ' Prorata overrides the value chosen above. Example: a 500 premium over 182
                ' entered days, with a 365-day year, gives 500 / 182 × 365 ≈ 1002.75, which rounds
                ' to 1003.
                If chkProrata.Checked Then
                    Dim diffJoursSaisies As Integer = EvrorenCInt(DateDiff(DateInterval.Day, ucddcDateDebut.Value.Date, ucddcDateFin.Value.Date), 0)
                    If diffJoursSaisies > 0 Then
                        ' Counts the days in the year that ends on the end date, so the result is
                        ' 365 or 366 depending on leap years.
                        Dim diffJoursAnnuelle As Integer = EvrorenCInt(DateDiff(DateInterval.Day, ucddcDateFin.Value.AddYears(-1).Date, ucddcDateFin.Value.Date), 0)
                        Dim primeTerme As Decimal = txtPrimeTerme.Value + nbMontantNonCommision.Value
                        Dim primeAnnuelle As Decimal = Math.Round((primeTerme / diffJoursSaisies) * diffJoursAnnuelle, 0)
                        txtPrimAnuel.Value = primeAnnuelle
                    End If
                End If
            ElseIf modesMultiAnnee.Contains(m_Mode) Then
                ' Other multi-year modes take the first line's amount, and only when there are at
                ' least two lines.
                If listeMultiAnnee.Count > 1 Then txtPrimAnuel.Value = listeMultiAnnee.Item(0).montant
            End If

            If (m_Mode <> e_Mode.Read_Only) Then
                RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object) From {{"PrimAnuel", txtPrimAnuel.Value}})
            End If
        End If
    End Sub

    Private Sub RecalculTaxe()
        ' Tax applies to premium plus non-commission, minus the non-taxable part. Example: 1000 +
        ' 0 − 200 at 9% gives 800 × 0.09 = 72.00.
        m_Taxe = Math.Round((txtPrimeTerme.Value + nbMontantNonCommision.Value - txtNonTax.Value) * (txtTaxTPA.Value / 100), 2)
        lblResultTaxTPA.Text = "X " & ((txtPrimeTerme.Value + nbMontantNonCommision.Value) - txtNonTax.Value).ToString("# ##0.00$") & " = " & m_Taxe.ToString("0.00$")

        If (m_Mode <> e_Mode.Read_Only) Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object) From {{"Taxe", m_Taxe}})
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds debit and credit from zero on each call. Amounts above zero go to debit and zero or
    ''' negative amounts go to credit, so credit is never positive and the balance is debit +
    ''' credit.
    ''' </summary>
    Private Sub RecalculThisPolice()
        m_Debit = 0
        m_Credit = 0

        '--HONORAIRES  / MULTI ANNEE
        If listeMultiAnnee.Count > 0 Then
            ' Multi-year lines use the summed multi-line fee and charge totals; otherwise the
            ' single-term totals are used.
            If m_HonMultiLigneMontantTotal > 0 Then
                m_Debit += m_HonMultiLigneMontantTotal
            Else
                m_Credit += m_HonMultiLigneMontantTotal
            End If
            'FRAIS DIVERS  / MULTI-ANNEE
            If m_FDMultiLigneMontantTotal > 0 Then
                m_Debit += m_FDMultiLigneMontantTotal
            Else
                m_Credit += m_FDMultiLigneMontantTotal
            End If
            '-- Honoraire et frais dit'divers / MONO-ANNEE
        Else
            If m_HonMontantTotal > 0 Then
                m_Debit += m_HonMontantTotal
            Else
                m_Credit += m_HonMontantTotal
            End If
            'FRAIS DIVERS
            If m_FDMontantTotal > 0 Then
                m_Debit += m_FDMontantTotal
            Else
                m_Credit += m_FDMontantTotal
            End If
        End If

        '-- Prime / termes + les taxe
        Dim totalP As Decimal = txtPrimeTerme.Value + nbMontantNonCommision.Value
        If totalP > 0 Then
            ' The tax is recomputed with the same formula as RecalculTaxe instead of reading
            ' m_Taxe, so it does not depend on RecalculTaxe having run first.
            m_Debit += totalP + Math.Round((totalP - txtNonTax.Value) * (txtTaxTPA.Value / 100), 2)
        Else
            m_Credit += totalP + Math.Round((totalP - txtNonTax.Value) * (txtTaxTPA.Value / 100), 2)
        End If

        lblDebitResult.Text = m_Debit.ToString("0.00 $")
        lblCreditResult.Text = m_Credit.ToString("0.00 $")

        ' Example: fees 50, charges −20, premium 1000 with 9% tax gives debit 50 + 1090 = 1140 and
        ' credit −20, so the balance is 1120 + m_SoldeCumul. Consultation and Duplicata also
        ' subtract m_MemoireMontantDepart.
        If (m_Mode = e_Mode.Consultation Or m_Mode = e_Mode.Duplicata) Then
            m_Solde = m_Debit + m_Credit - m_MemoireMontantDepart + m_SoldeCumul
        Else
            m_Solde = m_Debit + m_Credit + m_SoldeCumul
        End If
        ' -- SOLDE CUMULE
        Dim FraisEtHono As Decimal = 0
        ' In Read_Only and Consultation the cumulative label shows only m_SoldeFC. Other modes add
        ' this policy's debit + credit.
        If Not (m_Mode = e_Mode.Read_Only Or m_Mode = e_Mode.Consultation) Then
            FraisEtHono = m_Debit + m_Credit
        End If
        Dim SoldeCumulNumber As Decimal = m_SoldeFC + FraisEtHono
        lblSoldeCumuleResult.Text = SoldeCumulNumber.ToString("0.00 $")


        If (m_Mode <> e_Mode.Read_Only) Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object) From {{"Solde", m_Solde}})
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless FKOper is above 0. Charge lines with both amount and percent equal to 0
    ''' are skipped. The tax is the sum of amount × rate / 100, so a percent-only line adds no tax.
    ''' </summary>
    Private Sub SaveFraisDivers(ByVal FKCabinet As Integer, ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal FKOper As Integer, ByVal FKFacture As Integer, ByVal DateEff As Date, ByVal DeleteOperZero As Boolean)
        Dim tauxTotalTaxe As Decimal = 0

        Dim Values As New ArrayList
        ' This column order must match the position of every Values list built below.
        Dim columns As ArrayList = New ArrayList From {"FKCabinet", "FKFicheClient", "FKPolice", "FKOper", "FKFacture", "FKTypeFrais", "Montant", "Pourcent", "Taxe", "DateEff"}

        '------------------------------------------
        If FKOper > 0 Then
            If listeMultiAnnee.Count > 0 Then
                ' Finds every operation of this client and policy that shares FKOper's
                ' NumOperation, ordered by PkOperation. Row i is then paired with multi-year line
                ' i, so the rows must exist in term order and be at least as many as the lines.
                Dim NumOperation As String = G_DBConnection.GetDataScalar("Select NumOperation from Operation Where PkOperation = " & FKOper).ToString
                Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable("Select PkOperation from Operation Where FKClient = " & FKFicheClient & " AND FKPolice = " & FKPolice & " AND NumOperation = " & NumOperation & " order by PkOperation", False)
                For i As Integer = 0 To listeMultiAnnee.Count - 1
                    If listeMultiAnnee.Item(i).setEnabled Then
                        Dim taxeTerme As Decimal = 0
                        For j As Integer = 0 To listeMultiAnnee.Item(i).m_FDMontants.Count - 1
                            If Not listeMultiAnnee.Item(i).m_FDMontants.Item(j) = 0 Or Not listeMultiAnnee.Item(i).m_FDPourcents.Item(j) = 0 Then

                                ' Each multi-year charge is dated at its own term's start rather
                                ' than at DateEff.
                                Values = New ArrayList From {FKCabinet, FKFicheClient, FKPolice, dt.Rows(i).Item("PkOperation"), FKFacture, listeMultiAnnee.Item(i).m_FDTypes.Item(j), listeMultiAnnee.Item(i).m_FDMontants.Item(j), listeMultiAnnee.Item(i).m_FDPourcents.Item(j), listeMultiAnnee.Item(i).m_FDTaxes.Item(j), listeMultiAnnee.Item(i).dateDebut.DateInMySqlString}
                                G_DBConnection.Insert("Frais", columns, Values)

                                ' This adds up a tax amount, not a rate: amount × rate / 100, for
                                ' this term.
                                taxeTerme += (listeMultiAnnee.Item(i).m_FDMontants.Item(j) * (listeMultiAnnee.Item(i).m_FDTaxes.Item(j) / 100))
                            End If
                        Next
                        ' The total runs over all terms, for the invoice.
                        tauxTotalTaxe += taxeTerme


                        ' Removes charges not yet tied to an operation. In the multi-year branch
                        ' this runs once for each enabled term.
                        If DeleteOperZero = True Then
                            G_DBConnection.ExecuteNonQueryDistant("DELETE FROM Frais WHERE FKCabinet = " & FKCabinet & " AND FKFicheClient = " & FKFicheClient & " AND FKPolice = " & FKPolice & " AND FKOper = 0;")
                        End If

                        ' -- FRAIS DIVERS doit etre recalculer
                        If FKOper > 0 Then
                            ' Reads, then adds, then writes the policy's charge balance, so each
                            ' term adds to the value the previous term saved. PreFacturation skips
                            ' the write.
                            Dim soldefraisdivers As Decimal = G_DBConnection.GetDataScalar("Select SoldeFraisDivers from Polices WHERE FKFicheClient = " & FKFicheClient & "  AND PoliceNum =" & FKPolice & ";")
                            soldefraisdivers += listeMultiAnnee.Item(i).getFDMontantTotal()
                            If Not m_Mode = e_Mode.PreFacturation Then
                                G_DBConnection.Update("Polices", New List(Of String) From {"SoldeFraisDivers"}, New List(Of String) From {soldefraisdivers.ToString(System.Globalization.CultureInfo.InvariantCulture)}, " FKFicheClient = " & CStr(FKFicheClient) & "  AND PoliceNum =" & FKPolice & ";", False)
                            End If
                            G_DBConnection.Update("Operation", New List(Of String) From {"FDMontant", "FDMontantTaxe"}, New List(Of String) From {listeMultiAnnee.Item(i).getFDMontantTotal().ToString(System.Globalization.CultureInfo.InvariantCulture), taxeTerme.ToString(System.Globalization.CultureInfo.InvariantCulture)}, "PkOperation = " & dt(i)("PkOperation").ToString, False)
                            ' The invoice is overwritten on every enabled term, so the last write
                            ' holds the running tax total over all enabled terms, together with
                            ' the full multi-line charge total.
                            G_DBConnection.Update("Factures", New List(Of String) From {"FDMontant", "FDMontantTaxe"}, New List(Of String) From {m_FDMultiLigneMontantTotal.ToString(System.Globalization.CultureInfo.InvariantCulture), tauxTotalTaxe.ToString(System.Globalization.CultureInfo.InvariantCulture)}, "PKFacture = " & FKFacture, False)
                        End If
                    End If
                Next
            Else
                ' Single-term path: every line goes to the one operation FKOper and is dated
                ' DateEff.
                For i As Integer = 0 To m_FDMontants.Count - 1
                    If Not m_FDMontants.Item(i) = 0 Or Not m_FDPourcents.Item(i) = 0 Then
                        Values = New ArrayList From {FKCabinet, FKFicheClient, FKPolice, FKOper, FKFacture, m_FDTypes.Item(i), m_FDMontants.Item(i), m_FDPourcents.Item(i), m_FDTaxes.Item(i), DateEff}
                        G_DBConnection.Insert("Frais", columns, Values)

                        tauxTotalTaxe += (m_FDMontants.Item(i) * (m_FDTaxes.Item(i) / 100))
                    End If
                Next

                If DeleteOperZero = True Then
                    G_DBConnection.ExecuteNonQueryDistant("DELETE FROM Frais WHERE FKCabinet = " & FKCabinet & " AND FKFicheClient = " & FKFicheClient & " AND FKPolice = " & FKPolice & " AND FKOper = 0;")
                End If

                ' -- FRAIS DIVERS doit etre recalculer
                If FKOper > 0 Then
                    Dim soldefraisdivers As Decimal = G_DBConnection.GetDataScalar("Select SoldeFraisDivers from Polices WHERE FKFicheClient = " & FKFicheClient & "  AND PoliceNum =" & FKPolice & ";")
                    soldefraisdivers += m_FDMontantTotal
                    If Not m_Mode = e_Mode.PreFacturation Then
                        G_DBConnection.Update("Polices", New List(Of String) From {"SoldeFraisDivers"}, New List(Of String) From {soldefraisdivers.ToString(System.Globalization.CultureInfo.InvariantCulture)}, " FKFicheClient = " & CStr(FKFicheClient) & "  AND PoliceNum =" & FKPolice & ";", False)
                    End If
                    ' Unlike the multi-year path, the operation update also filters on police and
                    ' client.
                    G_DBConnection.Update("Operation", New List(Of String) From {"FDMontant", "FDMontantTaxe"}, New List(Of String) From {m_FDMontantTotal.ToString(System.Globalization.CultureInfo.InvariantCulture), tauxTotalTaxe.ToString(System.Globalization.CultureInfo.InvariantCulture)}, "PKOperation = " & FKOper & " AND FKPolice = " & FKPolice & " AND FKClient = " & FKFicheClient, False)
                    G_DBConnection.Update("Factures", New List(Of String) From {"FDMontant", "FDMontantTaxe"}, New List(Of String) From {m_FDMontantTotal.ToString(System.Globalization.CultureInfo.InvariantCulture), tauxTotalTaxe.ToString(System.Globalization.CultureInfo.InvariantCulture)}, "PKFacture = " & FKFacture, False)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' The remaining commission is divided by the remaining days, so each line gets about
    ''' m_Commission × its days / total days. The last line receives whatever is left, so the shares
    ''' always add up exactly to m_Commission.
    ''' </summary>
    Private Sub setComishMultiAnnee()
        Dim comiss As Decimal
        Dim restCommiss As Decimal = m_Commission
        ' Whole days between the overall dates. The time of day is dropped and Math.Abs makes the
        ' order of the dates irrelevant.
        Dim totalDays As Integer = Math.Abs(DateDiff(DateInterval.Day, CDate(ucddcDateFin.Value.ToString("yyyy-MM-dd")), CDate(ucddcDateDebut.Value.ToString("yyyy-MM-dd"))))
        Dim pastdays As Integer
        For i As Integer = 0 To listeMultiAnnee.Count - 1
            If i = listeMultiAnnee.Count - 1 Then
                listeMultiAnnee.Item(i).comish = restCommiss
            Else
                pastdays = Math.Abs(DateDiff(DateInterval.Day, CDate(listeMultiAnnee.Item(i).dateFin.Value.ToString("yyyy-MM-dd")), CDate(listeMultiAnnee.Item(i).dateDebut.Value.ToString("yyyy-MM-dd"))))
                If pastdays > 0 Then
                    ' Example: 300 over 730 days with a 365-day first line gives 300 / 730 × 365 =
                    ' 150. That leaves 150 and 365 days for the last line. A line with zero days
                    ' gets 0.
                    comiss = ((restCommiss / totalDays) * pastdays)
                Else
                    comiss = 0
                End If
                totalDays -= pastdays
                restCommiss -= comiss
                listeMultiAnnee.Item(i).comish = comiss
            End If
        Next
    End Sub

End Class
