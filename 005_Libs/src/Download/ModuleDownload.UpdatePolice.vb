' Applies one downloaded policy transaction to the single policy row held in dtPolice, which is
' row 0 throughout. The purpose code of the 2TRG record selects the new status and how the dates
' move, taking values from the latest 5BPI record. Each row of tbOper is then added into the row's
' running balances. Unless the transaction is a backdated change, the premium, commission and
' honorarium settings are refreshed from the 5BPI record and the last operation row.
' Sender-specific commission rules run next, and the table is then written back through
' G_DBConnection.
Imports System.ServiceModel

Imports System.Xml.Serialization
Imports System.Reflection


Imports ExcelLibrary.SpreadSheet
Imports System.Linq
Imports BelmeRen
Imports System.Runtime.Serialization.Formatters.Binary
Imports MySql.Data.MySqlClient

Namespace Download
Partial Public Module ModuleDownload

    ''' <summary>
    ''' The ByRef tables are changed in place, including tbOper, whose null Honoraire cells are set
    ''' to zero. The function only ever returns True, so any failure reaches the caller as an
    ''' exception.
    ''' </summary>
    Private Function UpdatePolice(ByRef dtPolice As cEvrorenDataTable, ByRef InfoCie As DataRow _
       , ByVal rProducteur As DataRow, ByRef tbFraisDivers As cEvrorenDataTable _
       , ByRef tbOper As cEvrorenDataTable, ByRef trans As cDownload _
       , ByRef dtClient As cEvrorenDataTable _
       , ByVal AutomatDL As Boolean, ByRef userDL As cEmployee) As Boolean

        MsgBoxDownload(AutomatDL, "Faire la routine UpdatePolice", MsgBoxStyle.OkOnly, Nothing)

        ' Set only by the new-policy, renewal and renewal-with-change branches. It later decides
        ' whether the Taxe and Honoraire columns are overwritten with this download's totals.
        Dim MajFicheClient As Boolean = False

        ' Set only in the change branch, when the transaction takes effect before the policy's
        ' current effective date. When True, the whole premium, honorarium and period block
        ' further down is skipped.
        Dim bAvenant As Boolean = False

        'Charger le dernier avenant
        Dim tmp5BPI As cDownload.ld_5BPI = trans.Get_5BPI()

        ' Every branch of the Select assigns this value, and it is written to FKStatusPolice right
        ' after.
        Dim NewStatus As Integer
        ' Totals over all operation rows. SoldeHon only grows when honoraria are payable, and both
        ' totals feed the Taxe and Honoraire columns.
        Dim SoldeHon As Decimal
        Dim SoldeTaxes As Decimal

        'Déclaration des variables
        Dim countHonoraire As Integer

        '---Selon le cas de la police
        Select Case trans.Get_2TRG.CBPUR.Value.ToUpper
            ' The row's current dates are passed to ValueSinon along with the 5BPI dates, so an
            ' empty 5BPI field leaves them as they are.
            Case "NBS", "NBQ" ' Nouvelle police

                'Nouveau status de police
                NewStatus = mDeltek.g_Config.PoliceStatus.NewPolice

                dtPolice.Rows(0).Item("DateEffective") = tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEffective"))
                dtPolice.Rows(0).Item("DateEcheance") = tmp5BPI.EXPDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance"))

                dtPolice.Rows(0)("NonTaxable") = tmp5BPI.NTAMT.ValueSinon(0)


                'Modification si c'est un renouvellement 
                If dtPolice.Rows(0).Item("FKStatusPolice") = mDeltek.g_Config.PoliceStatus.Renew Then
                    ' A policy already marked as a renewal keeps the Renew status instead of
                    ' becoming NewPolice.
                    NewStatus = mDeltek.g_Config.PoliceStatus.Renew
                End If

                'Mise à jour de la fiche client
                UpdateFicheClient(dtPolice.Rows(0).Item("FKFicheClient"))
                MajFicheClient = True

            Case "RWL", "RWQ", "RNI" 'Renouvellement
                'Nouveau statut
                NewStatus = mDeltek.g_Config.PoliceStatus.Renew

                'Mise à jour des dates
                dtPolice.Rows(0).Item("DateEffective") = tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEffective"))
                dtPolice.Rows(0).Item("DateEcheance") = tmp5BPI.EXPDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance"))

                dtPolice.Rows(0)("NonTaxable") = tmp5BPI.NTAMT.ValueSinon(0)


                'Mise à jour de la police
                MajFicheClient = True

                'Mise à jour de la ficheclient
                UpdateFicheClient(dtPolice.Rows(0).Item("FKFicheClient"))
            ' The cancellation date is the 2TRG effective date, falling back to the 5BPI effective
            ' date and then to the current expiry. The effective date is pulled back to it only if
            ' it lies later, so the row never ends before it starts.
            Case "XLN" 'Annulation
                NewStatus = mDeltek.g_Config.PoliceStatus.Annul
                'Date Effective
                If dtPolice.Rows(0).Item("DateEffective") > trans.Get_2TRG.EFFDT.ValueSinon(tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance"))) Then
                    dtPolice.Rows(0).Item("DateEffective") = trans.Get_2TRG.EFFDT.ValueSinon(tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance")))
                End If
                dtPolice.Rows(0).Item("DateEcheance") = trans.Get_2TRG.EFFDT.ValueSinon(tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance")))
            Case "PCH", "PCQ" 'Changement 'L'upport 5BPI n'est pas le dernier
                NewStatus = dtPolice.Rows(0).Item("FKStatusPolice")
                ' A billed change on a quote or proposal turns it into a new policy and adds a
                ' warning to the transaction.
                If NewStatus = mDeltek.g_Config.PoliceStatus.NewProp Or NewStatus = mDeltek.g_Config.PoliceStatus.NewQuote Then
                    NewStatus = mDeltek.g_Config.PoliceStatus.NewPolice
                    trans.AjoutWarning = "Facturation d'avenant sur Cot/Prop, police convertie en nouvelle"
                    ' Only for one specific database name, a task is also created, carrying the
                    ' purpose code's description and the premium.
                    If g_Settings("CurrentDBName").ToUpper = "BRINELIX" Then
                        Dim intFiche As Integer = mDeltek.EvrorenCInt(dtPolice.Rows(0).Item("FKFicheClient"), 0)
                        Dim intPolice As Integer = mDeltek.EvrorenCInt(dtPolice.Rows(0).Item("PoliceNum"), 0)
                        Dim detailTache As List(Of String)
                        Dim liste As List(Of String) = TacheModule.GetAQuis(intFiche, intPolice)
                        Dim Detaildescription As String
                        ' The code is escaped before being concatenated into the SQL text.
                        Detaildescription = mDeltek.G_DBConnection.GetDataScalar("SELECT DescFR FROM EvrorenPublic.CodeCSIO WHERE Groupe='CBPUR' AND `Code`='" & MySqlHelper.EscapeString(trans.Get_2TRG.CBPUR.Value.ToUpper) & "';", "téléchargement")
                        Dim assig As New List(Of String)
                        assig.Add(Detaildescription)
                        ' The premium is CPREM, falling back to FPREM and then 0. Its position in
                        ' detailTache is second, after the description.
                        assig.Add((tmp5BPI.CPREM.ValueSinon(tmp5BPI.FPREM.ValueSinon(0))).ToString)
                        detailTache = assig
                        Call mDeltek.G_DBConnection.AjoutTache(userDL, liste, "download", mDeltek.EvrorenCInt(dtPolice.Rows(0).Item("FKFicheClient"), 0), mDeltek.EvrorenCInt(dtPolice.Rows(0).Item("PoliceNum"), 0), detailTache, Now.Date, "FR", True, "", "", 0, 0, "Facturation d'avenant sur Cot/Prop, police convertie en nouvelle", "Transfers agence", False)
                    End If

                End If
                'Dates
                If tmp5BPI.EFFDT.ValueSinon(CDate(dtPolice.Rows(0).Item("DateEffective")).Date) = CDate(dtPolice.Rows(0).Item("DateEffective")).Date Then
                    If tmp5BPI.EXPDT.ValueSinon(CDate(dtPolice.Rows(0).Item("DateEcheance")).Date) < CDate(dtPolice.Rows(0).Item("DateEcheance")).Date Then
                        dtPolice.Rows(0).Item("DateEcheance") = tmp5BPI.EXPDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance"))
                    End If
                End If
                If CDate(dtPolice.Rows(0).Item("DateEcheance")).Date < tmp5BPI.EXPDT.ValueSinon(CDate(dtPolice.Rows(0).Item("DateEcheance")).Date) Then
                    dtPolice.Rows(0).Item("DateEcheance") = tmp5BPI.EXPDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance"))
                End If

                ' For another specific database name, the effective date is moved earlier to the
                ' 5BPI one, but only when the expiry already matches the 5BPI expiry.
                If g_Settings("CurrentDBName").ToUpper = "TORVEREN" Then
                    If CDate(dtPolice.Rows(0).Item("DateEcheance")).Date = tmp5BPI.EXPDT.ValueSinon(dtPolice.Rows(0).Item("DateEffective")) Then
                        If tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEffective")) < CDate(dtPolice.Rows(0).Item("DateEffective")).Date Then
                            dtPolice.Rows(0).Item("DateEffective") = tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEffective"))
                        End If
                    End If
                End If

                ' Example: a policy effective on the 1st with a 2TRG effective date of the 15th of
                ' the previous month gives a backdated amendment. The policy-wide premium figures
                ' are then left untouched.
                If trans.Get_2TRG.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEffective")) < CDate(dtPolice.Rows(0).Item("DateEffective")).Date Then
                    bAvenant = True
                End If
            ' Quote and proposal statuses become NewPolice. Any status other than NewPolice or
            ' Renew is then forced to Renew.
            Case "REW", "REI", "RII" 'Renouvellement avec changement
                NewStatus = dtPolice.Rows(0).Item("FKStatusPolice")
                If NewStatus = mDeltek.g_Config.PoliceStatus.NewProp Or NewStatus = mDeltek.g_Config.PoliceStatus.NewQuote Then
                    NewStatus = mDeltek.g_Config.PoliceStatus.NewPolice
                End If
                If Not (NewStatus = mDeltek.g_Config.PoliceStatus.NewPolice Or NewStatus = mDeltek.g_Config.PoliceStatus.Renew) Then
                    NewStatus = mDeltek.g_Config.PoliceStatus.Renew
                End If

                dtPolice.Rows(0).Item("DateEffective") = tmp5BPI.EFFDT.ValueSinon(dtPolice.Rows(0).Item("DateEffective"))
                dtPolice.Rows(0).Item("DateEcheance") = tmp5BPI.EXPDT.ValueSinon(dtPolice.Rows(0).Item("DateEcheance"))

                dtPolice.Rows(0)("NonTaxable") = tmp5BPI.NTAMT.ValueSinon(0)


                'Mise à jour de la police
                MajFicheClient = True

                'Mise à jour de la ficheclient
                UpdateFicheClient(dtPolice.Rows(0).Item("FKFicheClient"))
            ' Other purpose codes keep the current status and dates.
            Case Else 'Les autres cas
                NewStatus = dtPolice.Rows(0).Item("FKStatusPolice")
        End Select

        'Mise à jour du nouveau statut
        dtPolice.Rows(0).Item("FKStatusPolice") = NewStatus

        'Numéro de police
        dtPolice.Rows(0).Item("NoPolice") = tmp5BPI.POLNO.Value.Trim

        'Corriger les valeurs nulles
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("SoldeTax").ToString) Then dtPolice.Rows(0).Item("SoldeTax") = 0
        ' The balance columns are zeroed when null, so the += additions in the loop below have a
        ' number to add to.
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("SoldePrime").ToString) Then dtPolice.Rows(0).Item("SoldePrime") = 0
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("SoldeNonTax").ToString) Then dtPolice.Rows(0).Item("SoldeNonTax") = 0
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("SoldeFraisDivers").ToString) Then dtPolice.Rows(0).Item("SoldeFraisDivers") = 0
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("SoldeHon").ToString) Then dtPolice.Rows(0).Item("SoldeHon") = 0
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("SoldeHon1").ToString) Then dtPolice.Rows(0).Item("SoldeHon1") = 0
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("SoldeHon2").ToString) Then dtPolice.Rows(0).Item("SoldeHon2") = 0

        'Vider
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("CommissionMontant").ToString) Then dtPolice.Rows(0).Item("CommissionMontant") = 0
        If StringExtension.IsNullOrEmpty(dtPolice.Rows(0).Item("CommissionPourcent").ToString) Then dtPolice.Rows(0).Item("CommissionPourcent") = 0

        'mise à jour des soldes taxes et Hon
        SoldeTaxes = 0
        SoldeHon = 0
        Dim HonPayable As Boolean = True
        ' Only the first operation row's HonPayedByCie is checked. A nonzero value means honoraria
        ' are not accumulated and the Hon settings are not refreshed.
        If tbOper.Rows.Count > 0 Then
            If tbOper.Columns.Contains("HonPayedByCie") = True Then
                If mDeltek.EvrorenCInt(tbOper.Rows(0).Item("HonPayedByCie"), 0) <> 0 Then
                    HonPayable = False
                End If
            End If
        End If


        'Mise à jour des soldes
        For Each RowOper As DataRow In tbOper.Rows
            ' Tax is always added to SoldeTax and Solde. Premium and the non-taxable amount are
            ' added only when the row's TypePol equals g_CodeAgence.
            dtPolice.Rows(0)("SoldeTax") += RowOper("MontantTaxe")
            dtPolice.Rows(0)("Solde") += RowOper("MontantTaxe")
            SoldeTaxes += RowOper("MontantTaxe")
            If RowOper("TypePol") = mDeltek.g_CodeAgence Then
                dtPolice.Rows(0)("SoldePrime") += RowOper("MontantBrut")
                dtPolice.Rows(0)("SoldeNonTax") += RowOper("NonTaxable")
                dtPolice.Rows(0)("Solde") += RowOper("MontantBrut")
            End If

            dtPolice.Rows(0)("SoldeFraisDivers") += RowOper("FDMontant")
            dtPolice.Rows(0)("Solde") += RowOper("FDMontant")
            ' The null Honoraire is replaced in the operation row itself, so the additions below
            ' do not meet DBNull.
            If IsDBNull(RowOper("Honoraire")) Then RowOper("Honoraire") = 0
            If HonPayable Then
                dtPolice.Rows(0)("SoldeHon") += RowOper("Honoraire")
                ' Hon1 and Hon2 balances include their own tax. Solde and SoldeHon receive only
                ' the Honoraire column.
                dtPolice.Rows(0)("SoldeHon1") += RowOper("Hon1Montant") + RowOper("Hon1MontantTaxe")
                dtPolice.Rows(0)("SoldeHon2") += RowOper("Hon2Montant") + RowOper("Hon2MontantTaxe")
                dtPolice.Rows(0)("Solde") += RowOper("Honoraire")
                SoldeHon += RowOper("Honoraire")
            End If


        Next

        If Not bAvenant Then
            'Mise à jour des honoraires si le dernier 5BOP n'est pas un avenant
            If HonPayable Then


                ' Iterations 0 and 1 build the Hon1 and Hon2 column names. The values are copied
                ' from the last operation row, and the percentage is reset to 0.
                For countHonoraire = 0 To 1
                    dtPolice.Rows(0).Item("Hon" & countHonoraire + 1 & "Type") = tbOper.Rows(tbOper.Rows.Count - 1).Item("Hon" & countHonoraire + 1 & "Type")
                    dtPolice.Rows(0).Item("Hon" & countHonoraire + 1 & "TauxTaxe") = tbOper.Rows(tbOper.Rows.Count - 1).Item("Hon" & countHonoraire + 1 & "TauxTaxe")
                    dtPolice.Rows(0).Item("Hon" & countHonoraire + 1 & "Montant") = tbOper.Rows(tbOper.Rows.Count - 1).Item("Hon" & countHonoraire + 1 & "Montant")
                    dtPolice.Rows(0).Item("Hon" & countHonoraire + 1 & "Pourcent") = 0
                Next
            End If
            'Prime
            dtPolice.Rows(0)("Montant") = MyRound(tmp5BPI.FPREM.ValueSinon(0), InfoCie("ArrondirPrime"), 0)
            'Prime total
            dtPolice.Rows(0)("PrimeTotal") = MyRound(tmp5BPI.FPREM.ValueSinon(0), InfoCie("ArrondirPrime"), 0)
            'Prime annuel
            dtPolice.Rows(0)("PrimeAnnuel") = MyRound(tmp5BPI.FPREM.ValueSinon(0), InfoCie("ArrondirPrime"), 0)
            ' The amount uses the percentage held in the row at this point. The overrides further
            ' down change only CommissionPourcent. Example: a rounded premium of 1000 at 12.5
            ' gives 125.00.
            dtPolice.Rows(0)("CommissionMontant") = Math.Round((MyRound(tmp5BPI.FPREM.ValueSinon(0), InfoCie("ArrondirPrime"), 0) * dtPolice.Rows(0)("CommissionPourcent")) / 100, 2)
            If MajFicheClient Then
                'Modification de la police
                'SoldeHon 
                'SoldeTaxes
                If dtPolice.Columns.Contains("Taxe") Then
                    ' Overwritten only for new, renewal and renewal-with-change transactions, and
                    ' only when the column exists.
                    dtPolice.Rows(0)("Taxe") = SoldeTaxes
                End If
                If dtPolice.Columns.Contains("Honoraire") Then
                    dtPolice.Rows(0)("Honoraire") = SoldeHon
                End If

            End If

            ' Policies in Direct mode carry no tax rate.
            If dtPolice.Rows(0)("FKMode").ToString = mDeltek.g_Config.Mode.Direct Then
                dtPolice.Rows(0)("TaxeTaux") = 0
            End If

            '3 Sep 2014
            dtPolice.Rows(0)("Periode") = Math.Abs(DateDiff(DateInterval.Month, tmp5BPI.EFFDT.ValueSinon("2001-01-01"), tmp5BPI.EXPDT.ValueSinon("2000-01-01")))
            ' Periode is the absolute month count between the 5BPI dates. Its two fallback values
            ' are a year apart, so when both dates are missing the count is 12. Past 12 months the
            ' premium is annualised: 2400 over 24 months gives PrimeAnnuel = 2400 / (24 / 12) =
            ' 1200.
            If dtPolice.Rows(0)("Periode") > 12 Then
                dtPolice.Rows(0)("PrimeAnnuel") = MyRound(tmp5BPI.FPREM.ValueSinon(0), InfoCie("ArrondirPrime"), 0) / (CDbl(dtPolice.Rows(0)("Periode")) / 12.0)
            End If

        End If

        ' Filled only once, while null. The Cabinets setting chooses between one year after the
        ' 5BPI effective date and the 5BPI expiry. Both use .Value with no fallback.
        If IsDBNull(dtPolice.Rows(0).Item("DateFinTauxNouvelle")) Then
            Dim intChoix As e_PolicePlusDunAn = mDeltek.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
            If intChoix = e_PolicePlusDunAn.DateFin Then
                dtPolice.Rows(0).Item("DateFinTauxNouvelle") = tmp5BPI.EFFDT.Value.AddYears(1)
            Else
                dtPolice.Rows(0).Item("DateFinTauxNouvelle") = tmp5BPI.EXPDT.Value
            End If
        End If
        'Sauvegarder le DT police

        If dtPolice.Rows(0).RowState = DataRowState.Deleted Or dtPolice.Rows(0).RowState = DataRowState.Detached Then
            ' A deleted or detached row cannot be saved, so the user is shown a message and the
            ' method throws before writing.
            MsgBox("dtPolice.Rows(0).RowState = DataRowState.Deleted Or dtPolice.Rows(0).RowState = DataRowState.Detached")
            Throw New InvalidOperationException("dtPolice.Rows(0).RowState = DataRowState.Deleted Or dtPolice.Rows(0).RowState = DataRowState.Detached :" & dtPolice.Rows(0).RowState)
        End If

        '29 janvier 2015 - IAF-074
        If trans.Get_1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PEMB05" Or trans.Get_1MHG.MSADD.ValueSans.Trim.ToUpper = "IBM905PAFC10" Then
            ' For these two exact sender addresses, GetTauxCommPafco replaces the percentage,
            ' receiving the current one as input.
            dtPolice.Rows(0).Item("CommissionPourcent") = GetTauxCommPafco(trans, mDeltek.EvrorenCDec(dtPolice.Rows(0).Item("CommissionPourcent")), dtPolice.Rows(0).Item("FKFicheClient"), dtPolice.Rows(0).Item("PoliceNum"))
        End If

        '16 Avril 2019 - 3970
        If (trans.Get_1MHG.MSADD.ValueSans.Trim.ToUpper.Contains("IBM905ECHEL")) Then
            ' Matches any sender address containing this text, and applies GetTauxCommEchelon to
            ' the percentage then in the row.
            dtPolice.Rows(0).Item("CommissionPourcent") = GetTauxCommEchelon(trans, mDeltek.EvrorenCDec(dtPolice.Rows(0).Item("CommissionPourcent")), dtPolice.Rows(0).Item("FKFicheClient"), dtPolice.Rows(0).Item("PoliceNum"))
        End If

        ' Any exception in this override is caught and ignored, so the save below still runs with
        ' whatever percentage is already set.
        Try ' 22 Fev 2019 - Modification du taux de commission
            If trans.Get_1MHG.MSADD.ValueSans.Trim.ToUpper.Contains("IBM514SOCNAT") = True AndAlso trans.Get_5CHGs(False).Count > 0 Then  ' pour les sous-groupe
                Select Case trans.Get_2TRG.CBPUR.Value.ToUpper
                    Case "NBS", "NBQ", "RWL", "RWQ", "RNI"
                        '5CHG.COMRT
                        Dim Pourcentage As Decimal
                        ' Applies only to new-business and renewal codes, and only when the first
                        ' 5CHG record's COMRT carries data.
                        If CType(trans.Get_5CHGs(False)(0).COMRT, cDownload.NSX).AvecData Then
                            Pourcentage = trans.Get_5CHGs(False)(0).COMRT.ValueSinon(dtPolice.Rows(0).Item("CommissionPourcent"))
                            ' Normalises the rate to a 0–100 scale. A fraction such as 0.15
                            ' becomes 15. A value over 100 is divided by 100 until it is not, so
                            ' 1500 becomes 15. A rate of 12.5 passes through unchanged.
                            If Pourcentage < 1 Then
                                Pourcentage = Convert.ToDouble(Pourcentage) * 100
                            End If
                            While Convert.ToDouble(Pourcentage) > 100
                                Pourcentage = Convert.ToDouble(Pourcentage) / 100
                            End While
                            dtPolice.Rows(0).Item("CommissionPourcent") = Pourcentage
                        End If
                End Select
            End If
        Catch ex As Exception

        End Try

        ' Every change above stays in memory until this write.
        mDeltek.G_DBConnection.UpdateDataTableWithCommand(dtPolice, True)
        Return True
    End Function
End Module
End Namespace
