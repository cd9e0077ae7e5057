' Brings a fixed set of report definitions in the Rapports table to an exact expected text, one
' report Ident at a time. For each report it reads the stored SelectColumns text and, only when
' that text differs from the expected string, writes new SelectColumns and FooterSum texts for
' that row. SelectColumns holds MySQL-style column expressions (backtick quoting, IF, IFNULL,
' CONCAT, CAST AS DECIMAL) that compute premiums, taxes, fees, honoraria, commissions and payables
' per row. FooterSum holds a matching list for a totals row. The blocks share no state and do not
' depend on each other's order; the last step also sets the Where filter of the somprodSouAgent
' report.
Imports System.Data.SqlServerCe

Partial Public Module Changement_1_09

    ''' <summary>
    ''' Runs every report block in sequence through G_DBConnection. Each block reads first and
    ''' writes only on a mismatch, so a second run finds matching text and writes nothing. The
    ''' comparison is an exact string test on the whole stored text. Any difference in spacing, line
    ''' breaks, backticks or letter case therefore counts as a mismatch and causes a rewrite. When a
    ''' column list is edited, the guard string and the string written below must be changed
    ''' together.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_16()
        ' The guard text must equal the SelectColumns value written below character for character.
        ' Cli_NomComplet and Cli_NomCompletInvert give the same person as "first last" and "last
        ' first", so the report can sort or display either way. TRIM strips the space left when
        ' one part is empty; for example, Prenom '' and Nom 'Roy' give ' Roy', which becomes
        ' 'Roy'. In MySQL, CONCAT returns NULL if either part is NULL.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'Payable_Ass'") <> "Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
`MontantComiComp`,
IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable,
Ci.NomCourtFR, 
Ci.NomCourtEN" Then
            ' Maps Rapports column names to their new text. Only the two keys added below are
            ' handed to Update for this row.
            Dim sql As New Dictionary(Of String, String)
            ' Payable is fees + insurer tax + gross premium - company commission. The tax counts
            ' only when the company's Tax column is 'Assureur'. For example, fees 10, tax 90,
            ' gross 1000 and commission 150 give 10 + 90 + 1000 - 150 = 950 when Tax is
            ' 'Assureur'. With any other value the tax is left out, giving 860. FraisDivers is a
            ' raw SUM, so it is NULL when no fee rows exist, while Payable wraps the same sum in
            ' IFNULL and treats it as 0. TauxComiComp prefers NewTauxComiComp and falls back to
            ' TauxComiComp when the new rate is NULL.
            sql.Add("SelectColumns", "Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
`MontantComiComp`,
IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable,
Ci.NomCourtFR, 
Ci.NomCourtEN")
            ' The totals row keeps one entry per detail column, aliased with the same names. Text
            ' columns become '' so the footer's columns line up with the detail rows. Money
            ' columns are summed over the whole result. Here Payable sums the per-row expression
            ' with IFNULL inside it, so a row with no fee row adds 0 instead of turning its
            ' contribution into NULL.
            sql.Add("FooterSum", "'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS NoPolice,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS G_DescCourtFR,
'' AS G_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateEff,
SUM(VMTF.MtFDCie) AS FraisDivers,
SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA,
SUM(`MontantBrut`) AS MontantBrut,
SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal,
'' AS TauxComiComp,
SUM(`MontantComiComp`) AS MontantComiComp,
SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable,
'' AS NomCourtFR,
'' AS NomCourtEN")

            ' Writes both texts into the Rapports row whose Ident is 'Payable_Ass'. The filter is
            ' passed as literal SQL text.
            G_DBConnection.Update("Rapports", sql, "Ident = 'Payable_Ass'", False)
        End If

        ' Guard for the 'payable_producteur' report. TauxResultant is the company rate times the
        ' producer's share, times the paid share, rounded to three decimals. For example, a
        ' company rate of 15, TauxComiProd of 40 and PartPaye of 50 give 15 × 0.40 × 0.50 = 3.000.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'payable_producteur'") <> "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable" Then
            ' Each block declares its own dictionary inside its If, so no key from another
            ' report's block can leak into this write.
            Dim sql As New Dictionary(Of String, String)

            ' Commission and Payable both add the summed fees F.Montant and one honorarium to the
            ' premium share. The honorarium is the amount of the first of Hon1, Hon2 or Hon3 whose
            ' type is 2, and 0 if none is. Commission uses the three-decimal TauxResultant;
            ' Payable uses the unrounded rate. Both are cast to DECIMAL(12,2). For example, gross
            ' 10000 with rates 12.5, 33.3333 and 100 give an unrounded rate of 4.1666625.
            ' Commission becomes 10000 × 4.167 / 100 = 416.70, while Payable becomes 416.67.
            sql.Add("SelectColumns", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable")
            ' SQL does not allow an aggregate inside another aggregate. The footer therefore sums
            ' row-level expressions that use IFNULL(F.Montant, 0) per joined row, in place of the
            ' detail's inner SUM(F.Montant). Rate columns become '' because a total of percentages
            ' has no meaning here. MontantBrut, FD, Commission, Hon and Payable are the summed
            ' columns.
            sql.Add("FooterSum", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Commission,
SUM(IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable")

            ' Stores the new texts on the 'payable_producteur' row only.
            G_DBConnection.Update("Rapports", sql, "Ident = 'payable_producteur'", False)
        End If

        ' Guard for 'payable_producteur_actuel'. Its list is the 'payable_producteur' list with
        ' MontantBrut and Payable multiplied by -1. Commission, FD and Hon keep the sign the
        ' formulas give them.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'payable_producteur_actuel'") <> "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
-1 * (O.MontantBrut) AS MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
-1 * (CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable" Then
            ' A fresh dictionary scoped to this If block.
            Dim sql As New Dictionary(Of String, String)
            ' The sign flips show the same operations from the opposite side. For example, gross
            ' 1000 at a resulting rate of 3.000, with no fees or honoraria, gives MontantBrut
            ' -1000, Commission 30.00 and Payable -30.00. The -1 is applied outside the CAST, so
            ' the two-decimal rounding happens before the sign change.
            sql.Add("SelectColumns", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
-1 * (O.MontantBrut) AS MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
-1 * (CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable")
            ' Negating the summed value, -1 * SUM(x), gives the same total as summing negated
            ' rows. The footer therefore matches the sign of the negated detail columns:
            ' MontantBrut and Payable totals come out negative, while the Commission, FD and Hon
            ' totals stay unsigned.
            sql.Add("FooterSum", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
-1 * (SUM(O.MontantBrut)) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Commission,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
-1 * (SUM(CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)))) AS Payable")

            ' Writes only the 'payable_producteur_actuel' row.
            G_DBConnection.Update("Rapports", sql, "Ident = 'payable_producteur_actuel'", False)
        End If


        ' Guard for 'payable_producteur_Agence'. Its expressions repeat the 'payable_producteur'
        ' formulas. Because the test is an exact string comparison, every space at the start of a
        ' line in this guard text is part of what must match. The rows this report actually
        ' selects come from other columns of its Rapports row, which this block does not change.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'payable_producteur_Agence'") <> "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
 TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable" Then
            ' A new dictionary for this report's two columns.
            Dim sql As New Dictionary(Of String, String)
            ' The same Commission and Payable formulas as 'payable_producteur', including the
            ' rounded rate in Commission and the unrounded rate in Payable. Any edit made to one
            ' of these producer reports has to be repeated in each copy to keep them consistent.
            sql.Add("SelectColumns", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable")
            ' The footer totals gross, fees, commission, honoraria and payable with per-row IFNULL
            ' in place of nested SUMs; the other columns are ''.
            sql.Add("FooterSum", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(IFNULL(F.Montant,0)) AS FD,
SUM(CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Commission,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable")

            ' Applies the update to the 'payable_producteur_Agence' row.
            G_DBConnection.Update("Rapports", sql, "Ident = 'payable_producteur_Agence'", False)
        End If


        ' Guard for 'payable_producteur_Direct'. Its text repeats the Agence and producer
        ' formulas, so the same worked numbers apply. For example, gross 1000 at rate 3.000 with
        ' fees 5 and honorarium 20 gives Commission 55.00.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'payable_producteur_Direct'") <> "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable" Then
            ' Dictionary for this block's update.
            Dim sql As New Dictionary(Of String, String)
            ' New SelectColumns for the Direct variant. The column names and order match the other
            ' producer reports, so any code that reads these columns by name sees the same fields
            ' for all of them.
            sql.Add("SelectColumns", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable")
            ' Footer for the Direct variant. It is built the same way as the Agence footer: '' for
            ' descriptive columns and sums of per-row expressions for money columns.
            sql.Add("FooterSum", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Commission,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable")

            ' Writes the 'payable_producteur_Direct' row.
            G_DBConnection.Update("Rapports", sql, "Ident = 'payable_producteur_Direct'", False)
        End If


        ' Guard for 'payable_sous-agents'. It adds Ass_NomComplet and splits the amounts further.
        ' Montant is all fees. TPA is tax only where DP.FactAvecTaxe = 1. FD is fees only where
        ' the fee type FD.FKType is 2. Hon keeps the first-type-2 rule. Payable changes formula
        ' depending on P.FKMode.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'payable_sous-agents'") <> "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet, 
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Ass.Prenom, ' ', Ass.Nom) AS Ass_NomComplet,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.TauxComiComp) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS Montant,
SUM(IF(DP.FactAvecTaxe = 1, MontantTaxe,0)) AS TPA,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
SUM(IF(FD.FKType = 2, F.Montant,0)) AS FD,
IF(P.`FKMode` = 1,SUM(MontantBrut - CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)) / 100.0) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0)),CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable" Then
            ' Dictionary holding this report's new texts.
            Dim sql As New Dictionary(Of String, String)
            ' When P.FKMode is 1, Payable is the gross premium minus the full commission, then
            ' adds back type-2 fees and every type-2 honorarium amount. In any other mode it is
            ' just the commission. For example, FKMode 1, gross 1000, unrounded rate 3 and no fees
            ' or honoraria give 1000 - 30.00 = 970.00. With FKMode 2, the same row gives 30.00.
            ' Hon1, Hon2 and Hon3 are each added when their type is 2, unlike the commission,
            ' which takes only the first one.
            sql.Add("SelectColumns", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet, 
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Ass.Prenom, ' ', Ass.Nom) AS Ass_NomComplet,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.TauxComiComp) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS Montant,
SUM(IF(DP.FactAvecTaxe = 1, MontantTaxe,0)) AS TPA,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
SUM(IF(FD.FKType = 2, F.Montant,0)) AS FD,
IF(P.`FKMode` = 1,SUM(MontantBrut - CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)) / 100.0) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0)),CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable")
            ' The footer moves the FKMode test inside SUM, so each row contributes its own mode's
            ' value. A mix of modes in one result is therefore totalled row by row. Like the other
            ' footers, it uses IFNULL(F.Montant, 0) per row in place of the detail's inner SUM.
            sql.Add("FooterSum", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Ass_NomComplet,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS Montant,
SUM(IF(DP.FactAvecTaxe = 1, MontantTaxe,0)) AS TPA,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(IF(FD.FKType = 2, F.Montant,0)) AS FD,
SUM(IF(P.`FKMode` = 1,(MontantBrut - CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)) / 100.0) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0)),CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)))) AS Payable")

            ' Writes the 'payable_sous-agents' row.
            G_DBConnection.Update("Rapports", sql, "Ident = 'payable_sous-agents'", False)
        End If

        ' Guard for 'somprodass'. Every money figure appears twice: _Agence sums only rows with
        ' P.FKMode = 1, and _Direct sums every other mode. Each row falls into exactly one side,
        ' so Agence plus Direct equals the total over all rows. ComiMoyenne is the commission as a
        ' percentage of gross, rounded to two places. For example, commission 150 on gross 1000
        ' gives 15.00. It is set to 0 when the commission sum is NULL or 0.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'somprodass'") <> "Ci.NomLongFR,
Ci.NomLongEN,
Ci.CodeAgent,
SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(P.FKMode = 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(P.FKMode = 1,IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(P.FKMode = 1,IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(P.FKMode <> 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(P.FKMode <> 1,IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(P.FKMode <> 1,IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(P.FKMode = 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode = 1,`MontantComiComp`,0))=0,0, ROUND(SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode = 1,`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))=0,0,ROUND( SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct" Then
            ' Dictionary for the 'somprodass' update.
            Dim sql As New Dictionary(Of String, String)
            ' MontantFraisBrut is the gross premium plus fees. TPA counts tax only for companies
            ' whose Tax is 'Assureur'. MontantTotal is that tax plus gross. Payable repeats the
            ' Payable_Ass rule per mode. For example, gross 1000, fees 10, tax 90 and commission
            ' 150 give 950. Per-row fees pass through IFNULL, so a missing fee adds 0.
            sql.Add("SelectColumns", "Ci.NomLongFR,
Ci.NomLongEN,
Ci.CodeAgent,
SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(P.FKMode = 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(P.FKMode = 1,IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(P.FKMode = 1,IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(P.FKMode <> 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(P.FKMode <> 1,IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(P.FKMode <> 1,IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(P.FKMode = 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode = 1,`MontantComiComp`,0))=0,0, ROUND(SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode = 1,`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))=0,0,ROUND( SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct")
            ' The detail columns are already aggregates, so the footer reuses them unchanged. Only
            ' the three name columns become ''. The totals row is the same query's sums over the
            ' whole filtered set.
            sql.Add("FooterSum", "'' AS NomLongFR,
'' AS NomLongEN,
'' AS CodeAgent,
SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(P.FKMode = 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(P.FKMode = 1,IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(P.FKMode = 1,IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(P.FKMode <> 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(P.FKMode <> 1,IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(P.FKMode <> 1,IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(P.FKMode = 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode = 1,`MontantComiComp`,0))=0,0, ROUND(SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode = 1,`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))=0,0,ROUND( SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct")
            ' Writes the 'somprodass' row.
            G_DBConnection.Update("Rapports", sql, "Ident = 'somprodass'", False)
        End If


        ' Guard for 'somprodProducteur', grouped by DP.Nom with Agence and Direct halves split on
        ' P.FKMode = 1. Honnoraire is the fees plus the first type-2 honorarium. Commission is
        ' gross times the three-decimal rate divided by 100. The total column is both together,
        ' each cast to DECIMAL(12,2) before summing.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'somprodProducteur'") <> "DP.Nom,	
SUM(IF(P.FKMode = 1, MontantBrut, 0)) AS Prime_Agence,
SUM(IF( P.FKMode = 1, CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,
SUM(IF( P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence,	
SUM(IF( P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,
SUM(IF(P.FKMode <> 1, MontantBrut, 0)) AS Prime_Direct,
SUM(IF( P.FKMode <> 1, CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,
SUM(IF( P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF( P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct" Then
            ' Dictionary for this report's new texts.
            Dim sql As New Dictionary(Of String, String)
            ' Worked example for one FKMode 1 row: gross 1000, TauxResultant 3.000, F.Montant 5,
            ' and Hon2 as the first type-2 honorarium at 20. That row gives Prime_Agence 1000,
            ' Honnoraire_Agence 25.00, Commission_Agence 30.00 and
            ' CommissionHonnoraireTotal_Agence 55.00. The same row adds 0 to each Direct column.
            ' Commision_Direct and CommisionHonnoraireTotal_Direct keep their spelling, and
            ' anything reading them must use these exact names.
            sql.Add("SelectColumns", "DP.Nom,	
SUM(IF(P.FKMode = 1, MontantBrut, 0)) AS Prime_Agence,
SUM(IF(P.FKMode = 1, CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,
SUM(IF(P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,
SUM(IF(P.FKMode <> 1, MontantBrut, 0)) AS Prime_Direct,
SUM(IF(P.FKMode <> 1, CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,
SUM(IF(P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct")
            ' The footer starts with two '' columns, Nom and NomInvert, followed by the same
            ' conditional sums as the detail list.
            sql.Add("FooterSum", "'' AS Nom,
'' AS NomInvert,
SUM(IF(P.FKMode = 1, MontantBrut, 0)) AS Prime_Agence,
SUM(IF( P.FKMode = 1, CAST(((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,
SUM(IF( P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF( P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,
SUM(IF(P.FKMode <> 1, MontantBrut, 0)) AS Prime_Direct,
SUM(IF( P.FKMode <> 1, CAST(((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,
SUM(IF( P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF( P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct")

            ' Writes the 'somprodProducteur' row.
            G_DBConnection.Update("Rapports", sql, "Ident = 'somprodProducteur'", False)
        End If

        ' Guard for 'somprodSouAgent'. Commission here already includes fees and the first type-2
        ' honorarium. Recevable is the gross premium minus that commission, plus type-2 fees and
        ' every type-2 honorarium amount. TPA is computed only for the Agence half.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'somprodSouAgent'") <> "DP.Nom,
SUM(IF(P.FKMode = 1, MontantBrut, 0)) AS Prime_Agence,
SUM(IF( P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF( P.FKMode = 1, IF(DP.FactAvecTaxe = 1, MontantTaxe,0),0)) AS TPA,
SUM(IF( P.FKMode = 1, IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Agence,
SUM(IF( P.FKMode = 1, IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Agence,
SUM(IF(P.FKMode = 1, MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Agence,
SUM(IF(P.FKMode <> 1, MontantBrut, 0)) AS Prime_Direct,
SUM(IF( P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF( P.FKMode <> 1, IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Direct,
SUM(IF( P.FKMode <> 1, IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Direct,
SUM(IF(P.FKMode <> 1, MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Direct" Then
            ' Dictionary for the 'somprodSouAgent' update.
            Dim sql As New Dictionary(Of String, String)
            ' Worked example for an FKMode 1 row: gross 1000, rate 3.000, one fee of 10 with
            ' FD.FKType 2, and Hon1Type 2 with Hon1Montant 20. Commission_Agence is 30 + 10 + 20 =
            ' 60.00. Recevable_Agence is 1000 - 60 + 10 + 20 = 970. When all fees and honoraria
            ' are type 2, the add-backs cancel the parts the commission included, leaving gross
            ' minus the rate-based share.
            sql.Add("SelectColumns", "DP.Nom,
SUM(IF(P.FKMode = 1, MontantBrut, 0)) AS Prime_Agence,
SUM(IF(P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(P.FKMode = 1, IF(DP.FactAvecTaxe = 1, MontantTaxe,0),0)) AS TPA,
SUM(IF(P.FKMode = 1, IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Agence,
SUM(IF(P.FKMode = 1, IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Agence,
SUM(IF(P.FKMode = 1, MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Agence,
SUM(IF(P.FKMode <> 1, MontantBrut, 0)) AS Prime_Direct,
SUM(IF(P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(P.FKMode <> 1, IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Direct,
SUM(IF(P.FKMode <> 1, IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Direct,
SUM(IF(P.FKMode <> 1, MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Direct")
            ' The footer repeats the detail sums after two '' name columns, so the totals row
            ' carries the same Agence and Direct figures summed over every row.
            sql.Add("FooterSum", "'' AS Nom,
'' AS NomInvert,
SUM(IF(P.FKMode = 1, MontantBrut, 0)) AS Prime_Agence,
SUM(IF(P.FKMode = 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(P.FKMode = 1, IF(DP.FactAvecTaxe = 1, MontantTaxe,0),0)) AS TPA,
SUM(IF(P.FKMode = 1, IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Agence,
SUM(IF(P.FKMode = 1, IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Agence,
SUM(IF(P.FKMode = 1, MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Agence,
SUM(IF(P.FKMode <> 1, MontantBrut, 0)) AS Prime_Direct,
SUM(IF(P.FKMode <> 1, CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(P.FKMode <> 1, IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Direct,
SUM(IF(P.FKMode <> 1, IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Direct,
SUM(IF(P.FKMode <> 1, MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Direct")

            ' Writes the 'somprodSouAgent' row.
            G_DBConnection.Update("Rapports", sql, "Ident = 'somprodSouAgent'", False)
        End If

        ' A separate check on the same row's Where column. It runs whether or not the
        ' SelectColumns block above wrote anything, so the filter is brought into line on its own.
        ' The expected filter keeps rows with LCSC.GroupFacture = 1 and DP.FKTypeProduction = 2,
        ' again compared as exact text.
        If G_DBConnection.GetDataScalar("SELECT `Where` FROM Rapports WHERE Ident = 'somprodSouAgent'") <> "LCSC.GroupFacture=1 AND DP.FKTypeProduction= 2" Then
            ' Where is quoted with backticks because WHERE is a reserved SQL word. The filter
            ' value is a single-quoted SQL literal inside the VB string. This write goes through
            ' ExecuteNonQueryDistant as raw SQL instead of the dictionary-based Update used above.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET `Where` = 'LCSC.GroupFacture=1 AND DP.FKTypeProduction= 2' WHERE Ident = 'somprodSouAgent'")
        End If

    End Sub

End Module
