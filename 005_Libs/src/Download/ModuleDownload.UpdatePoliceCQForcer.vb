' Reconciles the first row of a policy table with the 5BPI record from a download transaction,
' then saves that row to the database when anything changed. UpdatePoliceCQ acts only on new
' proposals or new quotes: it reassigns the company and recomputes commission, refreshes premium
' and dates (asking the user before changing only the expiry date), and fills an empty new-rate
' end date. UpdatePoliceForcer skips rows whose stored effective date is later than the downloaded
' one, turns quotes into proposals, refreshes premium and dates, and adds a warning to the
' transaction. Both return whether the row was modified and saved.
Imports System.Windows.Forms
Imports BelmeRen

Namespace Download
Partial Public Module ModuleDownload

#Region "PoliceCQ"
    ''' <summary>
    ''' Only row 0 of dtPolice is read or written. Any other status leaves the row untouched and
    ''' returns False.
    ''' </summary>
    Function UpdatePoliceCQ(ByRef dtPolice As cEvrorenDataTable, ByRef InfoCie As DataRow, ByRef trans As cDownload)

        Dim ModifPolice As Boolean = False
        'quand on import c'est forcément par le PDF mais aujourejhui on arrete et on valide pas cette partie 16/06/2016
        Dim PoliceStatus = dtPolice.Rows(0).Item("FKStatusPolice")
        If PoliceStatus = mEvroren.g_Config.PoliceStatus.NewProp OrElse PoliceStatus = mEvroren.g_Config.PoliceStatus.NewQuote Then

            ' When the company changes, commission is recomputed from the new company's rate,
            ' keyed on class, genre, branch, mode, effective date and cabinet.
            If dtPolice.Rows(0).Item("FKCie") <> InfoCie("PKCieDetail") Then
                dtPolice.Rows(0).Item("FKCie") = InfoCie("PKCieDetail")
                Dim classe As e_Classes = System.Enum.Parse(GetType(e_Classes), dtPolice.Rows(0).Item("FKClasse").ToString())

                Dim CommPolice As CommissionAssureur = Assureur.GetTauxCommission(mEvroren.G_DBConnection, InfoCie("PKCieDetail").ToString, classe, dtPolice.Rows(0).Item("FKGenre").ToString, dtPolice.Rows(0).Item("FKSuccursales").ToString.ToString, dtPolice.Rows(0).Item("FKMode").ToString, DateTime.Parse(dtPolice.Rows(0).Item("DateEffective").ToString).ToMysqlDateString, dtPolice.Rows(0).Item("FKCabinet").ToString)
                ' A percent rate of 15 on a Montant of 2000 gives CommissionMontant 300 and
                ' CommissionPourcent 15. Any other type treats Valeur as a fixed amount and sets
                ' the percent to "0".
                If CommPolice.Type = e_TypeCommission.Pourcent Then
                    dtPolice.Rows(0).Item("CommissionPourcent") = CommPolice.Valeur
                    dtPolice.Rows(0).Item("CommissionMontant") = mEvroren.EvrorenCDec(dtPolice.Rows(0).Item("Montant")) * (CommPolice.Valeur / 100)
                Else
                    dtPolice.Rows(0).Item("CommissionPourcent") = "0"
                    dtPolice.Rows(0).Item("CommissionMontant") = CommPolice.Valeur
                End If
                ModifPolice = True
            End If

            'ON Force la date d'effective et la date d'échéance pour vérifier si ils sont à jour y'a de mauvaises surprises
            Dim ub_5BPI As cDownload.ld_5BPI = trans.Get_5BPI
            ' The premium set here is assigned again below, once Periode is known.
            If CType(ub_5BPI.FPREM, cDownload.NSX).AvecData Then
                dtPolice.Rows(0).Item("PrimeAnnuel") = ub_5BPI.FPREM(0)
                ModifPolice = True
            End If
            Dim bUpdate As Boolean = True
            ' The user is asked only when the effective date already matches and just the expiry
            ' date differs. Answering No blocks the whole date update below, including Periode.
            If dtPolice.Rows(0).Item("DateEffective") = ub_5BPI.EFFDT(dtPolice.Rows(0).Item("DateEffective")) And dtPolice.Rows(0).Item("DateEcheance") <> ub_5BPI.EXPDT(dtPolice.Rows(0).Item("DateEcheance")) Then
                If cMessageBox.Show("Date d'échéance différente que celle de la police, voulez-vous mettre la date d'échéance à jour?", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    bUpdate = False
                End If
            End If

            If (dtPolice.Rows(0).Item("DateEffective") <> ub_5BPI.EFFDT(dtPolice.Rows(0).Item("DateEffective")) Or dtPolice.Rows(0).Item("DateEcheance") <> ub_5BPI.EXPDT(dtPolice.Rows(0).Item("DateEcheance"))) AndAlso bUpdate Then
                dtPolice.Rows(0).Item("DateEffective") = ub_5BPI.EFFDT(dtPolice.Rows(0).Item("DateEffective"))
                dtPolice.Rows(0).Item("DateEcheance") = ub_5BPI.EXPDT(dtPolice.Rows(0).Item("DateEcheance"))
                ' Periode is the absolute month count between the downloaded effective and expiry
                ' dates. Dates two years apart give 24.
                dtPolice.Rows(0).Item("Periode") = Math.Abs(DateAndTime.DateDiff(DateInterval.Month, ub_5BPI.EFFDT("2001-01-01"), ub_5BPI.EXPDT("2000-01-01")))
                ModifPolice = True
            End If
            If CType(ub_5BPI.FPREM, cDownload.NSX).AvecData Then
                ' Periods longer than a year spread the premium over years. FPREM 3000 with
                ' Periode 24 gives 3000 / (24 / 12) = 1500. At 12 months or less, the full premium
                ' is kept.
                If dtPolice.Rows(0).Item("Periode") > 12 Then
                    dtPolice.Rows(0).Item("PrimeAnnuel") = ub_5BPI.FPREM(0) / (CDbl(dtPolice.Rows(0).Item("Periode")) / 12)
                Else
                    dtPolice.Rows(0).Item("PrimeAnnuel") = ub_5BPI.FPREM(0)
                End If
                ModifPolice = True
            End If
            ' Filled only when empty. The unfiltered Cabinets setting chooses either one year
            ' after the downloaded effective date or the downloaded expiry date.
            If IsDBNull(dtPolice.Rows(0).Item("DateFinTauxNouvelle")) Then
                Dim PlusDUnAnTousPareil As e_PolicePlusDunAn = mEvroren.G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
                If PlusDUnAnTousPareil = e_PolicePlusDunAn.OuiPareil Then
                    dtPolice.Rows(0).Item("DateFinTauxNouvelle") = ub_5BPI.EFFDT.Value.AddYears(1)
                Else
                    dtPolice.Rows(0).Item("DateFinTauxNouvelle") = ub_5BPI.EXPDT.Value
                End If
                ModifPolice = True
            End If
            ' The database write happens only if some step above flagged a change.
            If ModifPolice Then
                mEvroren.G_DBConnection.UpdateDataTableWithCommand(dtPolice, True)
            End If
        End If

        Return ModifPolice
    End Function
    ''' <summary>
    ''' Unlike UpdatePoliceCQ, this runs for every status, leaves company and commission alone, and
    ''' never prompts the user.
    ''' </summary>
    Function UpdatePoliceForcer(ByRef dtPolice As cEvrorenDataTable, ByRef InfoCie As DataRow, ByRef trans As cDownload)

        Dim ModifPolice As Boolean = False

        'ON Force la date d'effective et la date d'échéance pour vérifier si ils sont à jour y'a de mauvaises surprises
        Dim ub_5BPI As cDownload.ld_5BPI = trans.Get_5BPI
        ' A stored effective date later than the downloaded one stops everything. Nothing is
        ' changed or saved.
        If dtPolice.Rows(0).Item("DateEffective") > ub_5BPI.EFFDT(dtPolice.Rows(0).Item("DateEffective")) Then
            ModifPolice = False
            Return ModifPolice
        End If

        Dim PoliceStatus = dtPolice.Rows(0).Item("FKStatusPolice")
        If PoliceStatus = mEvroren.g_Config.PoliceStatus.NewQuote Then
            ' A quote becomes a proposal. Other statuses are kept as they are.
            dtPolice.Rows(0).Item("FKStatusPolice") = mEvroren.g_Config.PoliceStatus.NewProp
            ModifPolice = True
        End If


        If CType(ub_5BPI.FPREM, cDownload.NSX).AvecData Then
            dtPolice.Rows(0).Item("PrimeAnnuel") = ub_5BPI.FPREM(0)
            ModifPolice = True
        End If
        If dtPolice.Rows(0).Item("DateEffective") <> ub_5BPI.EFFDT(dtPolice.Rows(0).Item("DateEffective")) Or dtPolice.Rows(0).Item("DateEcheance") <> ub_5BPI.EXPDT(dtPolice.Rows(0).Item("DateEcheance")) Then
            dtPolice.Rows(0).Item("DateEffective") = ub_5BPI.EFFDT(dtPolice.Rows(0).Item("DateEffective"))
            dtPolice.Rows(0).Item("DateEcheance") = ub_5BPI.EXPDT(dtPolice.Rows(0).Item("DateEcheance"))
            dtPolice.Rows(0).Item("Periode") = Math.Abs(DateAndTime.DateDiff(DateInterval.Month, ub_5BPI.EFFDT("2001-01-01"), ub_5BPI.EXPDT("2000-01-01")))
            ModifPolice = True
        End If
        If CType(ub_5BPI.FPREM, cDownload.NSX).AvecData Then
            ' A non-numeric Periode, such as a null value, is reset to 0 so the comparison below
            ' works. The full premium is then kept.
            If Not IsNumeric(dtPolice.Rows(0).Item("Periode").ToString()) Then
                dtPolice.Rows(0).Item("Periode") = 0
            End If
            If dtPolice.Rows(0).Item("Periode") > 12 Then
                dtPolice.Rows(0).Item("PrimeAnnuel") = ub_5BPI.FPREM(0) / (CDbl(dtPolice.Rows(0).Item("Periode")) / 12)
            Else
                dtPolice.Rows(0).Item("PrimeAnnuel") = ub_5BPI.FPREM(0)
            End If
            ModifPolice = True
        End If

        If ModifPolice Then
            ' The warning is attached to the transaction before the save, so it is set whenever
            ' the row is written.
            trans.AjoutWarning = "Forcer la mise à jour de la police"
            mEvroren.G_DBConnection.UpdateDataTableWithCommand(dtPolice, True)
        End If

        Return ModifPolice
    End Function
#End Region

End Module

End Namespace
