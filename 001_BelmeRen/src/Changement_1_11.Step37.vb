' Applies the 1.11.37 database upgrade step. It adds a flag column to `Operation`, and it rewrites
' the select and footer SQL for the `Depot`, `conciliation`, `conciliationAPaye` and
' `conciliationPaye` reports through `UpdateRapportTable`. It adds two indexes, fills in a missing
' sub-code on some operations, and changes one company's code once a set date has passed.
' `Changement_1_11_37` is the entry point and runs three sub-steps in a fixed order against the
' shared `G_DBConnection`. Most statements carry their own guard, such as a `WHERE` that excludes
' rows already changed or a count checked first, so running the step again leaves the data as it
' is.
Partial Public Module Changement_1_11

#Region "Changement 1.11.37"

    ''' <summary>
    ''' Runs the sub-steps of this upgrade in a fixed order: first the schema and report changes,
    ''' then the dated company update, then the stored procedure step.
    ''' </summary>
    Private Sub Changement_1_11_37()
        ' Comes first so that `GLTransfered` exists on `Operation` before anything after it in
        ' this step relies on it.
        ChangementMaxime_1_11_37()
        ChangementDavid_1_11_37()
        ' Called last, after the tables and report definitions above have been changed.
        ChangementStoredProc_1_11_37()
    End Sub

    ''' <summary>
    ''' Updates the company code of the `Cies` row whose `PKCie` is 336, but only from a set
    ''' calendar date onward.
    ''' </summary>
    Private Sub ChangementDavid_1_11_37()
        ' `Now.Date` drops the time of day, so the test is true for the whole of the target day
        ' and every later day. Before that day the sub-step does nothing.
        If Now.Date >= DateSerial(2015, 12, 2) Then
            '2015-12-02
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM = 'IBM905PAFC10' WHERE PKCie = 336 AND CodeIBM <> 'IBM905PAFC10';")
        End If
    End Sub

    ''' <summary>
    ''' Adds the `GLTransfered` column, rewrites the select and footer SQL of four reports, adds two
    ''' indexes and repairs a sub-code. The report definitions are replaced by calls to
    ''' `UpdateRapportTable.UpdateTable`, one for `UpdateRapportCol.SelectColumns` and one for
    ''' `UpdateRapportCol.FooterSum` per report.
    ''' </summary>
    Private Sub ChangementMaxime_1_11_37()
        ' The `ALTER` adds a nullable `TINYINT(1)` that defaults to 0 and sits after
        ' `FKFinancementTransfertDetails`, so existing operations read 0. The `Depot` select list
        ' just below names `O.GLTransfered`, so that report's query depends on this column being
        ' present.
        G_DBConnection.AddColumnToTable("Operation", "GLTransfered", "ALTER TABLE `Operation` ADD COLUMN `GLTransfered` TINYINT(1) DEFAULT 0 NULL AFTER `FKFinancementTransfertDetails`;", True, "DATABASE()")

        ' The `Depot` row query is grouped. Client keys and names that differ inside a group are
        ' joined into one text with `' | '`, and names are given both as first-last and
        ' last-first. `IFNULL` turns missing amounts into 0, and each sum is multiplied by -1 to
        ' flip its sign. For example, `MontantBrut` values of -100 and -50 sum to -150 and show as
        ' 150. `MontantTotal` adds brut, `FDMontant`, `Honoraire` and `MontantTaxe`, so -100,
        ' NULL, -10 and -5 give -115, which shows as 115.
        UpdateRapportTable.UpdateTable("Depot", " O.FKSuccursale," & vbNewLine _
                            & " O.GLTransfered," & vbNewLine _
                            & " O.PkOperation," & vbNewLine _
                            & " GROUP_CONCAT(DISTINCT O.FKClient  SEPARATOR ' | ') AS FKClient," & vbNewLine _
                            & " GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) SEPARATOR ' | ') AS Nom," & vbNewLine _
                            & " GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) SEPARATOR ' | ') AS NomInvert," & vbNewLine _
                            & " O.DateEff," & vbNewLine _
                            & " LCSC.DescCourteFR as LCSC_DescCourteFR," & vbNewLine _
                            & " LCSC.DescCourteEN as LCSC_DescCourteEN," & vbNewLine _
                            & " O.FKCodeSousCode," & vbNewLine _
                            & " Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut," & vbNewLine _
                            & " SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, O.Reference",
                            UpdateRapportCol.SelectColumns)

        ' The `Depot` footer lists the same aliases in the same order as the select list. Every
        ' descriptive column is blanked with `''`, so only `MontantBrut` and `MontantTotal` hold
        ' totals. Both are built with the same `IFNULL` and sign flip as the rows, so the footer
        ' shows positive totals like the rows do.
        UpdateRapportTable.UpdateTable("Depot", " '' AS FKSuccursale," & vbNewLine _
                           & " '' AS GLTransfered," & vbNewLine _
                           & " '' AS PkOperation," & vbNewLine _
                           & " '' AS FKClient," & vbNewLine _
                           & " '' AS Nom," & vbNewLine _
                           & " '' AS NomInvert," & vbNewLine _
                           & " '' AS DateEff," & vbNewLine _
                           & " '' as LCSC_DescCourteFR," & vbNewLine _
                           & " '' AS LCSC_DescCourteEN," & vbNewLine _
                           & " '' AS FKCodeSousCode," & vbNewLine _
                           & " Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut," & vbNewLine _
                           & " SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, '' AS Reference",
                      UpdateRapportCol.FooterSum)

        ' conciliation
        UpdateRapportTable.UpdateTable("conciliation", "P.`NoPolice`, " & vbNewLine _
                            & "P.FKFicheClient," & vbNewLine _
                            & "O.FKLstCommissionPaye, " & vbNewLine _
                            & "O.PkOperation AS PKOper, " & vbNewLine _
                            & "LCP.DescFR AS LstCommPayeFR, " & vbNewLine _
                            & "LCP.DescEN AS LstCommPayeEN, " & vbNewLine _
                            & "LCP.Code AS LCP_Code," & vbNewLine _
                            & "TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`," & vbNewLine _
                            & "TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, " & vbNewLine _
                            & "Cl.DescCourtFR AS Cl_DescCourtFR, " & vbNewLine _
                            & "Cl.DescCourtEN AS Cl_DescCourtEN, " & vbNewLine _
                            & "`G`.`DescCourtFR` AS `G_DescCourtFR`, " & vbNewLine _
                            & "`G`.`DescCourtEN` AS `G_DescCourtEN`, " & vbNewLine _
                            & "`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, " & vbNewLine _
                            & "`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, " & vbNewLine _
                            & "`O`.`DateEff`, " & vbNewLine _
                            & "`O`.`CommissionPaidDate`, " & vbNewLine _
                            & "SUM(VMTF.MtFDCie) AS FraisDivers, " & vbNewLine _
                            & "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, " & vbNewLine _
                            & "`MontantBrut`, IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, " & vbNewLine _
                            & "`TauxComiComp`, " & vbNewLine _
                            & "`MontantComiComp`, " & vbNewLine _
                            & "IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, " & vbNewLine _
                            & "Ci.NomCourtFR, " & vbNewLine _
                            & "Ci.NomCourtEN",
                            UpdateRapportCol.SelectColumns)

        ' The `conciliation` row query counts `MontantTaxe` in `TPA` only when the company's `Tax`
        ' is `'Assureur'`. Payable is the fees, plus that tax, plus brut, minus `MontantComiComp`.
        ' Take fees 20, tax 15, brut 200 and commission 30: with `'Assureur'` the result is
        ' 20+15+200-30=205, and with any other `Tax` value it is 190. `FraisDivers` is a bare
        ' `SUM`, so it is NULL when no fee rows match, while Payable wraps that sum in `IFNULL`
        ' and counts it as 0. This footer blanks every descriptive column and sums the money
        ' columns across all rows, with its own `IFNULL` inside the Payable sum.
        UpdateRapportTable.UpdateTable("conciliation", "'' AS Cli_NomComplet, " & vbNewLine _
                            & "'' AS FKFicheClient," & vbNewLine _
                            & "'' AS Cli_NomCompletInvert, " & vbNewLine _
                            & "'' AS FKLstCommissionPaye, " & vbNewLine _
                            & "'' AS PKOper, " & vbNewLine _
                            & "'' AS LstCommPayeFR, " & vbNewLine _
                            & "'' AS LstCommPayeEN, " & vbNewLine _
                            & "'' AS LCP_Code," & vbNewLine _
                            & "'' AS NoPolice, " & vbNewLine _
                            & "'' AS Cl_DescCourtFR, " & vbNewLine _
                            & "'' AS Cl_DescCourtEN, " & vbNewLine _
                            & "'' AS G_DescCourtFR, " & vbNewLine _
                            & "'' AS G_DescCourtEN, " & vbNewLine _
                            & "'' AS LCSC_GroupeDescFR, " & vbNewLine _
                            & "'' AS LCSC_GroupeDescEN, " & vbNewLine _
                            & "'' AS DateEff, " & vbNewLine _
                            & "'' AS CommissionPaidDate, " & vbNewLine _
                            & "SUM(VMTF.MtFDCie) AS FraisDivers, " & vbNewLine _
                            & "SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA, " & vbNewLine _
                            & "SUM(`MontantBrut`) AS MontantBrut, " & vbNewLine _
                            & "SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, " & vbNewLine _
                            & "'' AS TauxComiComp, " & vbNewLine _
                            & "SUM(`MontantComiComp`) AS MontantComiComp, " & vbNewLine _
                            & "SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable, " & vbNewLine _
                            & "'' AS NomCourtFR, " & vbNewLine _
                            & "'' AS NomCourtEN",
                            UpdateRapportCol.FooterSum)

        ' conciliationAPaye
        UpdateRapportTable.UpdateTable("conciliationAPaye", "P.`NoPolice`, " & vbNewLine _
                            & "P.FKFicheClient," & vbNewLine _
                            & "O.FKLstCommissionPaye, " & vbNewLine _
                            & "O.PkOperation AS PKOper, " & vbNewLine _
                            & "LCP.DescFR AS LstCommPayeFR, " & vbNewLine _
                            & "LCP.DescEN AS LstCommPayeEN, " & vbNewLine _
                            & "LCP.Code AS LCP_Code," & vbNewLine _
                            & "TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`," & vbNewLine _
                            & "TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, " & vbNewLine _
                            & "Cl.DescCourtFR AS Cl_DescCourtFR, " & vbNewLine _
                            & "Cl.DescCourtEN AS Cl_DescCourtEN, " & vbNewLine _
                            & "`G`.`DescCourtFR` AS `G_DescCourtFR`, " & vbNewLine _
                            & "`G`.`DescCourtEN` AS `G_DescCourtEN`, " & vbNewLine _
                            & "`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, " & vbNewLine _
                            & "`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, " & vbNewLine _
                            & "`O`.`DateEff`, " & vbNewLine _
                            & "`O`.`CommissionPaidDate`, " & vbNewLine _
                            & "SUM(VMTF.MtFDCie) AS FraisDivers, " & vbNewLine _
                            & "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, " & vbNewLine _
                            & "`MontantBrut`, " & vbNewLine _
                            & "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, " & vbNewLine _
                            & "`TauxComiComp`, " & vbNewLine _
                            & "`MontantComiComp`, " & vbNewLine _
                            & "IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, " & vbNewLine _
                            & "Ci.NomCourtFR, " & vbNewLine _
                            & "Ci.NomCourtEN",
                            UpdateRapportCol.SelectColumns)
        ' `conciliationAPaye` uses the same row and footer formulas as `conciliation`, and its
        ' footer aliases follow the select list's order. A change to `TPA`, `MontantTotal` or
        ' Payable in one of the three conciliation reports has to be copied into the other two,
        ' row and footer both, or their totals will no longer agree.
        UpdateRapportTable.UpdateTable("conciliationAPaye", "'' AS NoPolice, " & vbNewLine _
                                & "'' AS FKFicheClient," & vbNewLine _
                                & "'' AS FKLstCommissionPaye, " & vbNewLine _
                                & "'' AS PKOper, " & vbNewLine _
                                & "'' AS LstCommPayeFR, " & vbNewLine _
                                & "'' AS LstCommPayeEN, " & vbNewLine _
                                & "'' AS LCP_Code," & vbNewLine _
                                & "'' AS Cli_NomComplet, " & vbNewLine _
                                & "'' AS Cli_NomCompletInvert, " & vbNewLine _
                                & "'' AS Cl_DescCourtFR, " & vbNewLine _
                                & "'' AS Cl_DescCourtEN, " & vbNewLine _
                                & "'' AS G_DescCourtFR, " & vbNewLine _
                                & "'' AS G_DescCourtEN, " & vbNewLine _
                                & "'' AS LCSC_GroupeDescFR, " & vbNewLine _
                                & "'' AS LCSC_GroupeDescEN, " & vbNewLine _
                                & "'' AS DateEff, " & vbNewLine _
                                & "'' AS CommissionPaidDate, " & vbNewLine _
                                & "SUM(VMTF.MtFDCie) AS FraisDivers, " & vbNewLine _
                                & "SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA, " & vbNewLine _
                                & "SUM(`MontantBrut`) AS MontantBrut, " & vbNewLine _
                                & "SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, " & vbNewLine _
                                & "'' AS TauxComiComp, " & vbNewLine _
                                & "SUM(`MontantComiComp`) AS MontantComiComp, " & vbNewLine _
                                & "SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable, " & vbNewLine _
                                & "'' AS NomCourtFR, " & vbNewLine _
                                & "'' AS NomCourtEN",
                                UpdateRapportCol.FooterSum)

        ' conciliationPaye
        UpdateRapportTable.UpdateTable("conciliationPaye", "P.`NoPolice`, " & vbNewLine _
                                & "P.FKFicheClient," & vbNewLine _
                                & "O.FKLstCommissionPaye, " & vbNewLine _
                                & "O.PkOperation AS PKOper, " & vbNewLine _
                                & "LCP.DescFR AS LstCommPayeFR, " & vbNewLine _
                                & "LCP.DescEN AS LstCommPayeEN, " & vbNewLine _
                                & "LCP.Code AS LCP_Code," & vbNewLine _
                                & "TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`," & vbNewLine _
                                & "TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, " & vbNewLine _
                                & "Cl.DescCourtFR AS Cl_DescCourtFR, " & vbNewLine _
                                & "Cl.DescCourtEN AS Cl_DescCourtEN, " & vbNewLine _
                                & "`G`.`DescCourtFR` AS `G_DescCourtFR`, " & vbNewLine _
                                & "`G`.`DescCourtEN` AS `G_DescCourtEN`, " & vbNewLine _
                                & "`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, " & vbNewLine _
                                & "`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, " & vbNewLine _
                                & "`O`.`DateEff`, " & vbNewLine _
                                & "`O`.`CommissionPaidDate`, " & vbNewLine _
                                & "SUM(VMTF.MtFDCie) AS FraisDivers, " & vbNewLine _
                                & "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, " & vbNewLine _
                                & "`MontantBrut`, " & vbNewLine _
                                & "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, " & vbNewLine _
                                & "`TauxComiComp`, " & vbNewLine _
                                & "`MontantComiComp`, " & vbNewLine _
                                & "IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, " & vbNewLine _
                                & "Ci.NomCourtFR, " & vbNewLine _
                                & "Ci.NomCourtEN",
                                UpdateRapportCol.SelectColumns)
        ' `conciliationPaye` repeats the `conciliationAPaye` definitions word for word. Its footer
        ' total for Payable is the sum of each row's fees, taxes and brut minus commission, not a
        ' sum of the row Payable column, so both must be edited together.
        UpdateRapportTable.UpdateTable("conciliationPaye", "'' AS NoPolice, " & vbNewLine _
                                & "'' AS FKFicheClient," & vbNewLine _
                                & "'' AS FKLstCommissionPaye, " & vbNewLine _
                                & "'' AS PKOper, " & vbNewLine _
                                & "'' AS LstCommPayeFR, " & vbNewLine _
                                & "'' AS LstCommPayeEN, " & vbNewLine _
                                & "'' AS LCP_Code," & vbNewLine _
                                & "'' AS Cli_NomComplet, " & vbNewLine _
                                & "'' AS Cli_NomCompletInvert, " & vbNewLine _
                                & "'' AS Cl_DescCourtFR, " & vbNewLine _
                                & "'' AS Cl_DescCourtEN, " & vbNewLine _
                                & "'' AS G_DescCourtFR, " & vbNewLine _
                                & "'' AS G_DescCourtEN, " & vbNewLine _
                                & "'' AS LCSC_GroupeDescFR, " & vbNewLine _
                                & "'' AS LCSC_GroupeDescEN, " & vbNewLine _
                                & "'' AS DateEff, " & vbNewLine _
                                & "'' AS CommissionPaidDate, " & vbNewLine _
                                & "SUM(VMTF.MtFDCie) AS FraisDivers, " & vbNewLine _
                                & "SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA, " & vbNewLine _
                                & "SUM(`MontantBrut`) AS MontantBrut, " & vbNewLine _
                                & "SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, " & vbNewLine _
                                & "'' AS TauxComiComp, " & vbNewLine _
                                & "SUM(`MontantComiComp`) AS MontantComiComp, " & vbNewLine _
                                & "SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable, " & vbNewLine _
                                & "'' AS NomCourtFR, " & vbNewLine _
                                & "'' AS NomCourtEN",
                                UpdateRapportCol.FooterSum)

        ' Indexes `Taches` on `FKFicheClient`, passing the same string as the call's other name
        ' argument.
        G_DBConnection.AddIndexToTable("Taches", "FKFicheClient", "FKFicheClient")
        ' Indexes `TachesAQui` on `FkEmployerAQui` in the same way.
        G_DBConnection.AddIndexToTable("TachesAQui", "FkEmployerAQui", "FkEmployerAQui")

        ' Counts the `Operation` rows with code `J` whose `FKCodeSousCode` is still 0, so the
        ' update below only runs when at least one such row exists. Once they are updated the
        ' count is 0, and later runs skip the update.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Operation WHERE FKCodeSousCode = 0 AND `Code` = 'J';") > 0 Then
            ' Uses the same `WHERE` as the count, so only those rows change. The new sub-code is
            ' written as the text `'219'`, which the database converts to the column's type.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET FKCodeSousCode = '219' WHERE FKCodeSousCode = 0 AND `Code` = 'J';")
        End If
    End Sub

#End Region

End Module
