''' <summary>
''' Builds the installment schedule of an invoice's payment plans. LoadInfoVersement fills the
''' SelectVersementInfo template with the invoice's total, effective date, selected plan keys, fees
''' and tax, and runs it. It then pushes each plan's rounding remainders for amount, interest and
''' tax onto that plan's first installment, so the sums match the invoice. Callers choose whether
''' the working columns stay in the returned table.
''' </summary>
Public Module Versement

    ''' <summary>
    ''' Placeholders: {0} total, {1} effective date, {2} plan keys, {3} FA_HonTotal, {4}
    ''' FA_FDMOntant, {5} tax. Each VersementsDetails row is an installment taking its Part of the
    ''' total plus interest; fees flagged HonOnFirst or FraisOnFirst stay out of the split and are
    ''' added whole to installment 1. DatePayment is the later of the date plus IntervalMonth months
    ''' and the date plus IntervalDay days, and TypePayment says which won. Cabinets joins on 1=1,
    ''' so each row repeats once per cabinet row.
    ''' </summary>
    Private Const SelectVersementInfo As String = _
"SELECT VD.FKVersement," & vbNewLine & _
"ROUND(({0} * V.TauxInterest / 100) + (IFNULL(V.MontantInteret,0) * V.NbTransaction),2) AS InteretTotal," & vbNewLine & _
"VD.VersementNum," & vbNewLine & _
"IF(VD.Versementnum = 1, IF(Cab.FactIntFinActif,CONCAT(V.DescFR,' ',Cab.FactIntFinFR,' ',ROUND(({0} * V.TauxInterest / 100),2) + (IFNULL(V.MontantInteret,0) * V.NbTransaction),'$'), V.DescFR), '') AS DescFR," & vbNewLine & _
"IF(VD.Versementnum = 1, IF(Cab.FactIntFinActif,CONCAT(V.DescEN,' ',Cab.FactIntFinEN,' ',ROUND(({0} * V.TauxInterest / 100),2) + (IFNULL(V.MontantInteret,0) * V.NbTransaction),'$'), V.DescEN), '') AS DescEN," & vbNewLine & _
"CONCAT(VD.Versementnum,':') AS Versement," & vbNewLine & _
"ROUND(({0} - (IF(V.HonOnFirst,{3},0) + IF(V.FraisOnFirst,{4},0)) + ({0} * V.TauxInterest / 100)) * VD.Part, 2) + IFNULL(V.MontantInteret,0) + IF(VD.VersementNum = 1,IF(V.HonOnFirst,{3},0) + IF(V.FraisOnFirst,{4},0),0) AS Montant," & vbNewLine & _
"ROUND(({0} * V.TauxInterest / 100) * VD.Part,2) + IFNULL(V.MontantInteret,0)  AS InteretPlan, V.NbTransaction, V.TauxInterest, ROUND({5} * VD.Part,2) AS TaxePlan, IF(ADDDATE('{1}',INTERVAL VD.IntervalMonth MONTH) > ADDDATE('{1}', INTERVAL VD.IntervalDay DAY), ADDDATE('{1}',INTERVAL VD.IntervalMonth MONTH), ADDDATE('{1}', INTERVAL VD.IntervalDay DAY)) AS DatePayment," & vbNewLine & _
"IF(ADDDATE('{1}',INTERVAL VD.IntervalMonth MONTH) > ADDDATE('{1}', INTERVAL VD.IntervalDay DAY), 'MONTHLY', 'DAILY') AS TypePayment" & vbNewLine & _
"FROM `VersementsDetails` AS VD" & vbNewLine & _
"LEFT JOIN `Versements` AS V" & vbNewLine & _
"  ON V.`PKVersements` = VD.FKVersement" & vbNewLine & _
"LEFT JOIN Cabinets AS Cab" & vbNewLine & _
"  ON 1=1 " & vbNewLine & _
"WHERE V.PKVersements IN ({2})" & vbNewLine & _
"ORDER BY V.NbTransaction,VD.FKVersement,VD.VersementNum;"

    Function LoadInfoVersement(ByRef RowFacture As DataRow, extraInfo As Boolean) As cEvrorenDataTable
        Dim TotalFacture As Decimal
        Dim DateEffFac As Date
        Dim TotalInteretNbTrans, swapTotalHon, swapTotalFDM As Decimal
        Dim TotalTaxe As Decimal

        TotalFacture = CDec(RowFacture("FA_TotalDec"))
        DateEffFac = CDate(RowFacture("FA_DateEff"))
        swapTotalHon = EvrorenCDec(RowFacture("FA_HonTotal").ToString)
        swapTotalFDM = EvrorenCDec(RowFacture("FA_FDMOntant").ToString)

        ' A non-empty FA_VersementSelectionne wins; otherwise FA_ListSelectionVersement supplies
        ' the comma-separated plan keys.
        Dim VersementSelected As String = IIf(RowFacture("FA_VersementSelectionne").ToString <> "", RowFacture("FA_VersementSelectionne").ToString, RowFacture("FA_ListSelectionVersement").ToString)

        ' All six values are formatted below with the invariant culture, so decimals reach MySQL
        ' with a point rather than a comma.
        TotalTaxe = EvrorenCDec(RowFacture("FA_TaxeMontan").ToString)

        ' Cette requete récupére les infos les versements en changeant les selects dynamiques. 
        Dim LstVersementInfo = G_DBConnection.GetDataTable( _
            String.Format(System.Globalization.CultureInfo.InvariantCulture, SelectVersementInfo,
                          EvrorenCDec(TotalFacture),
                          DateEffFac.ToMysqlDateString,
                          VersementSelected,
                          swapTotalHon,
                          swapTotalFDM,
                          TotalTaxe), False)

        ' Ajustement du premier versement (Arrondis)
        Dim swapVersement As String
        Dim TotalMontant, TotalTotalInteret, totalIntPlan As Decimal
        ' Each key is pasted into DataTable filter expressions, so every element must be a plain
        ' number.
        For Each swapVersement In VersementSelected.Split(","c)
            TotalMontant = LstVersementInfo.Compute("SUM(Montant)", "FKVersement = " & swapVersement)
            ' Target for the plan: the invoice total plus InteretTotal, read from installment 1
            ' because every row of a plan carries the same value.
            TotalTotalInteret = EvrorenCDec(TotalFacture) + LstVersementInfo.Compute("SUM(InteretTotal)", "FKVersement = " & swapVersement & " AND VersementNum = 1")
            ' Example: a total of 100, no interest and three installments with Part 0.3333 give
            ' 33.33 each, summing to 99.99; installment 1 becomes 33.34 unless FA_NePasCorriger is
            ' set.
            If TotalMontant <> TotalTotalInteret Then
                If Not CBool(RowFacture("FA_NePasCorriger")) Then
                    LstVersementInfo.DefaultView.RowFilter = "VersementNum = 1 AND FKVersement = " & swapVersement
                    Dim swapMontant As Decimal = LstVersementInfo.DefaultView(0)("Montant")
                    swapMontant += (TotalTotalInteret - TotalMontant)
                    LstVersementInfo.DefaultView(0)("Montant") = swapMontant
                    ' Resetting the filter leaves the returned table's DefaultView showing every
                    ' row.
                    LstVersementInfo.DefaultView.RowFilter = ""
                End If
            End If

            totalIntPlan = LstVersementInfo.Compute("SUM(InteretPlan)", "FKVersement = " & swapVersement)
            TotalInteretNbTrans = LstVersementInfo.Compute("SUM(InteretTotal)", "FKVersement = " & swapVersement & " AND VersementNum = 1")
            ' Same correction for interest: the plan's InteretPlan shares must add up to its
            ' InteretTotal.
            If totalIntPlan <> TotalInteretNbTrans Then
                If Not CBool(RowFacture("FA_NePasCorriger")) Then
                    LstVersementInfo.DefaultView.RowFilter = "VersementNum = 1 AND FKVersement = " & swapVersement
                    Dim swapIntPlan As Decimal = LstVersementInfo.DefaultView(0)("InteretPlan")
                    swapIntPlan += TotalInteretNbTrans - totalIntPlan
                    LstVersementInfo.DefaultView(0)("InteretPlan") = swapIntPlan
                    LstVersementInfo.DefaultView.RowFilter = ""
                End If
            End If
            Dim TotalTaxes As Decimal = LstVersementInfo.Compute("SUM(TaxePlan)", "FKVersement = " & swapVersement)
            ' Tax shares are rounded per installment, so they are corrected against the invoice's
            ' FA_TaxeMontan in the same way.
            If TotalTaxes <> TotalTaxe Then
                If Not CBool(RowFacture("FA_NePasCorriger")) Then
                    LstVersementInfo.DefaultView.RowFilter = "VersementNum = 1 AND FKVersement = " & swapVersement
                    Dim SwapTaxPlan As Decimal = LstVersementInfo.DefaultView(0)("TaxePlan")
                    SwapTaxPlan += TotalTaxe - TotalTaxes
                    LstVersementInfo.DefaultView(0)("TaxePlan") = SwapTaxPlan
                    LstVersementInfo.DefaultView.RowFilter = ""
                End If
            End If
        Next
        ' Columns are removed only after the loop, which filters on VersementNum; without
        ' extraInfo the table keeps FKVersement, DescFR, DescEN, Versement, Montant and
        ' DatePayment.
        If Not extraInfo Then
            LstVersementInfo.Columns.Remove("InteretTotal")
            LstVersementInfo.Columns.Remove("VersementNum")
            LstVersementInfo.Columns.Remove("InteretPlan")
            LstVersementInfo.Columns.Remove("NbTransaction")
            LstVersementInfo.Columns.Remove("TaxePlan")
            LstVersementInfo.Columns.Remove("TauxInterest")
            LstVersementInfo.Columns.Remove("TypePayment")
        End If

        Return LstVersementInfo
    End Function

End Module
