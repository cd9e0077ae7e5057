' Database upgrade steps for versions 1.10.72 and 1.10.77, all run through the shared
' G_DBConnection. Each version entry point calls its sub-steps, and those sub-steps do three kinds
' of work: they rewrite SQL fragments stored in the Rapports table for the Operation, conciliation
' and tax reports, they add columns to CommProp, and they backfill a date on paid operations. Each
' report rewrite first reads the stored text and writes only when it differs from the expected
' literal, so running a step again changes nothing once the text matches.
Partial Public Module Changement_1_10
#Region "Version 1.10.72 Beta"
    ''' <summary>
    ''' Runs both 1.10.72 sub-steps in a fixed order; they rewrite different Rapports rows.
    ''' </summary>
    Private Sub Changement_1_10_72()
        ChangementMaxime_1_10_72()
        ChangementDavid_1_10_72()
    End Sub

    ''' <summary>
    ''' Every operation's fees land in exactly one of FD or Interets. A DIV row with NSF = 0 and
    ''' fees 10 plus tax 1.50 adds 11.50 to Interets. The same row with NSF = 1 adds it to FD
    ''' instead. Descriptive columns are '' because the footer only carries totals.
    ''' </summary>
    Private Sub ChangementDavid_1_10_72()
        'Correction du footer sum de l'état Operation
        Dim footerSumOperation As String = "'' AS FKClient,
'' AS Nom, 
'' AS NomInvert,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' as NumOperation,
 '' AS Cl_DescCourtFR,
 '' AS Cl_DescCourtEN,
 '' AS RaisonDesc,
 '' AS DateOp,
 '' AS DateEff,
 '' AS Code, 
 '' AS FKStatusPolice,
 SUM(O.MontantBrut) AS MontantBrut,
 SUM(O.MontantBrut) AS MontantReel,
 SUM(IFNULL(O.Honoraire,0)) AS Hon,
 SUM(IF( NOT (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS FD,
 SUM(IF( (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS Interets,
 SUM(`O`.`MontantComiComp`) AS `O_MontantComiComp`,
 AVG(`O`.`TauxComiComp`)           AS `O_TauxComiComp`,
 AVG(`O`.`TauxComiProd`)           AS `O_TauxComiProd`,
 SUM(`O`.`MontantComiProd`) AS `O_MontantComiProd`,
 SUM(`O`.`NonTaxable`)            AS `O_NonTaxable`,
 SUM(`O`.`MontantTaxe`) AS `O_MontantTaxe`,
 SUM(`O`.`MontantTaxe`) AS TaxeReel,
 AVG(`O`.`TauxTaxe`)             AS `O_TauxTaxe`,
 ''   AS `E_NomComplet`,
 ''   AS `LCSC_DescFR`,
 ''             AS `LCSC_DescEN`,
 SUM((IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0))) AS MontantTotal,
 '' AS Reference"

        ' The comparison is exact, so any difference in whitespace or line breaks causes a
        ' rewrite.
        If G_DBConnection.GetDataScalar("Select FooterSum FROM Rapports WHERE Ident = 'Operation'").ToString <> footerSumOperation Then
            ' The fragment holds single quotes (''), so it is wrapped in double quotes, which
            ' MySQL accepts as string delimiters by default. A double quote inside the fragment
            ' would end the literal early.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports set FooterSum = """ & footerSumOperation & """ WHERE Ident = 'Operation'")
        End If

    End Sub

    ''' <summary>
    ''' AddColumnToTable is given only PrimeAvantFlex as the column name, but the statement also
    ''' adds AncienAssu. It then sets PrimeAvantFlex to 0 on every CommProp row.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_72()
        'Rajoute une colonne PrimeAvantFlex, Mettre cette colonne à 0 pour toutes les CommProps qui n'ont pas cette colonne
        G_DBConnection.AddColumnToTable("CommProp", "PrimeAvantFlex", "ALTER TABLE `CommProp` ADD COLUMN `PrimeAvantFlex` DECIMAL(7,2) NULL AFTER `FranchApp`, ADD COLUMN `AncienAssu` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `PrimeExpirant`; UPDATE CommProp SET PrimeAvantFlex = 0;", True, "DATABASE()")

        'Rajouter Les colonnes Ci.NomCourtEN, Cl.DescCourtEN, G.DescCourtEN, LCSC.GroupeDescEN, Taxable dans le SelectColumns et FooterSum du rapport conciliation a Paye
        Const selectColumnsConciliation As String = "P.`NoPolice`, 
O.FKLstCommissionPaye, 
O.PkOperation AS PKOper, 
LCP.DescFR AS LstCommPayeFR, 
LCP.DescEN AS LstCommPayeEN, 
LCP.Code AS LCP_Code,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
Cl.DescCourtEN AS Cl_DescCourtEN, 
`G`.`DescCourtFR` AS `G_DescCourtFR`, 
`G`.`DescCourtEN` AS `G_DescCourtEN`, 
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, 
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, 
`O`.`DateEff`, 
`O`.`CommissionPaidDate`, 
SUM(VMTF.MtFDCie) AS FraisDivers, 
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, 
`MontantBrut`, 
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, 
`TauxComiComp`, 
`MontantComiComp`, 
IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, 
Ci.NomCourtFR, Ci.NomCourtEN"
        ' Payable per row is the fee (null treated as 0), plus tax when Ci.Tax is 'Assureur', plus
        ' gross, minus company commission. For example, fee null, tax 9, gross 100 and commission
        ' 15 gives 0 + 9 + 100 - 15 = 94.
        Const footerSumConciliation As String = "'' AS Cli_NomComplet, 
'' AS Cli_NomCompletInvert, 
'' AS FKLstCommissionPaye, 
'' AS PKOper, 
'' AS LstCommPayeFR, 
'' AS LstCommPayeEN, 
'' AS LCP_Code,
'' AS NoPolice, 
'' AS Cl_DescCourtFR, 
'' AS Cl_DescCourtEN, 
'' AS G_DescCourtFR, 
'' AS G_DescCourtEN, 
'' AS LCSC_GroupeDescFR, 
'' AS LCSC_GroupeDescEN, 
'' AS DateEff, 
'' AS CommissionPaidDate, 
SUM(VMTF.MtFDCie) AS FraisDivers, 
SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA, 
SUM(`MontantBrut`) AS MontantBrut, 
SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, 
'' AS TauxComiComp, 
SUM(`MontantComiComp`) AS MontantComiComp, 
SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable, 
'' AS NomCourtFR, 
'' AS NomCourtEN"

        ' Only the SelectColumns of conciliationAPaye is checked. When it differs, both columns of
        ' both conciliation rows are overwritten, so conciliationPaye follows whatever
        ' conciliationAPaye needs.
        If G_DBConnection.GetDataScalar("Select SelectColumns FROM Rapports WHERE Ident = 'conciliationAPaye'") <> selectColumnsConciliation Then
            Dim valeur As New Dictionary(Of String, String)
            valeur.Add("SelectColumns", selectColumnsConciliation)
            valeur.Add("FooterSum", footerSumConciliation)

            G_DBConnection.Update("Rapports", valeur, "Ident IN ('conciliationAPaye','conciliationPaye')", False)
        End If

        'Mettre la vielle CommissionPaidDate pour les operations payees
        Dim pkLstCommissionPayeP As Integer = G_DBConnection.GetDataScalar("SELECT PKLstCommissionPaye FROM LstCommissionPaye WHERE `Code` = 'P' AND NOT Comptabilite", 0)
        ' Only rows still missing a date receive the fixed date. Dates already set are kept, so
        ' rerunning this line is harmless.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET CommissionPaidDate = '2015-01-01' WHERE CommissionPaidDate IS NULL AND FKLstCommissionPaye = " & pkLstCommissionPayeP)
    End Sub
#End Region

#Region "Version 1.10.77"
    ''' <summary>
    ''' Version 1.10.77 has a single sub-step.
    ''' </summary>
    Private Sub Changement_1_10_77()
        ChangementMaxime_1_10_77()
    End Sub

    ''' <summary>
    ''' Taxable sums gross minus non-taxable per operation. For example, gross 100 with non-taxable
    ''' 20 contributes 80.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_77()
        'Corriger l'etat rapport de taxes

        If G_DBConnection.GetDataScalar("SELECT FooterSum FROM Rapports WHERE Ident = 'Taxe_Fact'") <> "'' AS FKClient,
'' AS NomComplet, '' AS NomCompletInvert,
'' AS DateEff,
'' AS DatePeriode,
'' AS DateOp,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS G_DescCourtFR,
'' AS G_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.FDMontant) AS FDMontant,
SUM((IFNULL(O.Honoraire, 0))) AS Honoraire,
SUM(O.NonTaxable) AS NonTaxable,
SUM(O.MontantBrut - O.NonTaxable) AS Taxable,
'' AS TauxTaxe,
SUM(O.MontantTaxe) AS MontantTaxe,
'' AS `Tax` " Then
            ' This literal must stay character-for-character equal to the one compared above.
            ' Otherwise the update runs again on every pass.
            Dim valeur As New Dictionary(Of String, String)
            valeur.Add("FooterSum", "'' AS FKClient,
'' AS NomComplet, '' AS NomCompletInvert,
'' AS DateEff,
'' AS DatePeriode,
'' AS DateOp,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS G_DescCourtFR,
'' AS G_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.FDMontant) AS FDMontant,
SUM((IFNULL(O.Honoraire, 0))) AS Honoraire,
SUM(O.NonTaxable) AS NonTaxable,
SUM(O.MontantBrut - O.NonTaxable) AS Taxable,
'' AS TauxTaxe,
SUM(O.MontantTaxe) AS MontantTaxe,
'' AS `Tax` ")

            ' Writes only the FooterSum column and only for the Taxe_Fact row.
            G_DBConnection.Update("Rapports", valeur, "Ident = 'Taxe_Fact'", False)
        End If


    End Sub
#End Region

End Module
