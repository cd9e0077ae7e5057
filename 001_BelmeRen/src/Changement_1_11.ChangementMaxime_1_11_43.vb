' Upgrades the reporting database and its stored report definitions.
' UpdateRapportTable.UpdateTable receives a report ident, a block of SQL and an UpdateRapportCol
' value (Tables, SelectColumns or FooterSum) naming which part of that report the text is for; the
' same names appear as columns of the Rapports insert at the end. The sub rewrites the sources and
' columns of several existing reports, adds a grouping setting to RapportConfig, creates and seeds
' the RefAjustement lookup table if the current schema lacks it, and then inserts the AjustGroupe
' report. That report's SQL joins RefAjustement, so the table step comes first.
Partial Public Module Changement_1_11

    ''' <summary>
    ''' Runs every step in a fixed order on the shared connection. The last two steps check first
    ''' and do nothing when their table or row already exists, so those steps can run again without
    ''' failing or adding duplicates.
    ''' </summary>
    Private Sub ChangementMaxime_1_11_43()

        ' Derived table GI lists each GL operation once per side that touches a code in the {0}
        ' list. The first SELECT matches on the source code and forces FKCodeDestination to 0. The
        ' second matches on the destination code and forces FKCodeSource to 0. A transfer whose
        ' source and destination are both in the list therefore yields two rows, and the zeroed
        ' column shows which side each row came from. Rows need transaction type 3 and a nonzero
        ' amount. {0} and {1} are composite-format placeholders the caller must fill, {1} with an
        ' extra condition. The outer parentheses and alias let the text sit directly in a FROM
        ' clause.
        Dim UnionProperCode As String = "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeSource`
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}) AS GI"


        ' The three payment-sum reports share the same source, so one UnionProperCode string
        ' serves them all. If they must ever differ, each call needs its own string.
        UpdateRapportTable.UpdateTable("SomVersement", UnionProperCode, UpdateRapportCol.Tables)
        UpdateRapportTable.UpdateTable("SomVersementFed", UnionProperCode, UpdateRapportCol.Tables)
        UpdateRapportTable.UpdateTable("SomVersementProv", UnionProperCode, UpdateRapportCol.Tables)

        'Ajout 25-09-2015 pour Rapport carrières groupé par fiche client
        mEvroren.G_DBConnection.AddColumnToTable("RapportConfig", "CarGroupedBy", "ALTER TABLE `RapportConfig` ADD COLUMN `CarGroupedBy` SMALLINT(2) DEFAULT 0 NULL  COMMENT '0 Aucun, 1 Module, 2 Fiche Client, 3 Producteurs' AFTER `CarOrdre`;", True, "DATABASE()")

        ' Update 17-11-2015 Ticket 1291 - Rapports SQL - Ajouter la somme des frais (FD) dans les colonnes impactés
        Dim SourceSQL = "O.FKClient AS FKFicheClient,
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
SUM(O.MontantTaxe) AS MontantTaxe,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable"
        ' Per-operation columns for the producer payable report. SUM on MontantTaxe and on the fee
        ' rows F means the report groups by operation. TauxResultant multiplies the company rate
        ' by the producer share and the paid share, for example 15 × 0.60 × 0.50 = 4.500.
        ' Commission is 0.50 × MontantComiProd when Ci.HisCIME is set. Otherwise it takes
        ' MontantComiComp when it equals the company rate, or MontantBrut × rate / 100, then
        ' applies both shares: 1000 × 15% = 150, × 0.60 = 90, × 0.50 = 45.00. CommissionCabinet is
        ' MontantComiComp minus that figure, so 150 − 45 = 105. Hon is the first of Hon1 to Hon3
        ' whose type is 2, or 0 if none is.
        UpdateRapportTable.UpdateTable("payable_producteur", SourceSQL, UpdateRapportCol.SelectColumns)

        ' Footer row for the same report. Text columns are emitted as '' so the footer keeps the
        ' per-row column names and only the money columns are totalled. Each operation's
        ' commission is rounded to two decimals before SUM, so the footer total matches the sum of
        ' the displayed row values rather than a rounding of the raw total.
        SourceSQL = "'' AS FKFicheClient,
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
SUM(O.MontantTaxe) AS MontantTaxe,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable"
        ' Payable is the summed commission plus all fees F plus the first type-2 fee of each row.
        ' Recevable adds nothing for TypePol 'D' rows. For other rows it takes MontantBrut +
        ' MontantTaxe + FDMontant + Hon1Montant − Hon2Montant minus the commission. That
        ' commission has no HisCIME branch.
        UpdateRapportTable.UpdateTable("payable_producteur", SourceSQL, UpdateRapportCol.FooterSum)

        ' Footer totals for the module summary. CodeModule and FkSuccursale are blanked, and every
        ' money column is split in two: the _Agence sums keep only TypePol 'A' rows and the
        ' _Direct sums keep every other TypePol. Tax counts only when Ci.Tax is 'Assureur', and
        ' missing VMTF fees count as 0. Payable is fees + tax + MontantBrut − MontantComiComp. For
        ' example, 25 + 90 + 1000 − 150 gives 965.
        SourceSQL = "'' AS CodeModule,
'' AS FkSuccursale,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct"
        ' ComiMoyenne is the commission total as a percentage of the gross total, rounded to two
        ' places. For example, 150 / 1000 × 100 gives 15.00. It returns 0 when the commission sum
        ' is NULL (no rows) or exactly 0.
        UpdateRapportTable.UpdateTable("SomProdModule", SourceSQL, UpdateRapportCol.FooterSum)

        ' Per-row version of the module summary. It returns the real module code and branch key
        ' instead of blanks, and its aggregate expressions match the footer text above one for
        ' one. An edit to one copy must be repeated in the other, or rows and footer will
        ' disagree.
        SourceSQL = "M.CodeModule,
M.FkSuccursale,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct"
        ' Writes the per-row columns for the module summary, the report whose footer was set a few
        ' lines above.
        UpdateRapportTable.UpdateTable("SomProdModule", SourceSQL, UpdateRapportCol.SelectColumns)

        ' Insurer summary rows. They lead with the insurer's long French and English names and its
        ' agent code, followed by the same agency/direct aggregates used in the module summary.
        SourceSQL = "Ci.NomLongFR,
Ci.NomLongEN,
Ci.CodeAgent,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct"
        ' Stores the insurer-summary row columns. The footer call just below must keep the same
        ' column names and order.
        UpdateRapportTable.UpdateTable("somprodass", SourceSQL, UpdateRapportCol.SelectColumns)

        ' Footer for the insurer summary. The three identifying columns are blanked so that only
        ' the money and average-rate columns carry totals.
        SourceSQL = "'' AS NomLongFR,
'' AS NomLongEN,
'' AS CodeAgent,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct"
        ' Writes the insurer-summary footer. It pairs with the per-row text above, which uses the
        ' same aggregate expressions.
        UpdateRapportTable.UpdateTable("somprodass", SourceSQL, UpdateRapportCol.FooterSum)

        ' Producer summary split into agency (TypePol 'A') and direct rows. Commission is
        ' MontantBrut times the resultant rate rounded to three places, divided by 100. For
        ' example, 1000 × 4.500 / 100 gives 45.00. The fee column adds all F amounts to the first
        ' type-2 fee slot. Each row's value is cast to DECIMAL(12,2) before SUM, so every
        ' operation is rounded to cents first and the totals equal the sum of rounded amounts. The
        ' total column is commission plus those fees.
        SourceSQL = "DP.Nom,	
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct"
        ' Stores the producer-summary row columns. The footer below holds the matching totals.
        UpdateRapportTable.UpdateTable("somprodProducteur", SourceSQL, UpdateRapportCol.SelectColumns)

        ' Footer for the producer summary. Nom and NomInvert are blanked and every money column
        ' repeats the per-row formula inside SUM, so a footer figure totals the same rounded
        ' amounts the rows would show.
        SourceSQL = "'' AS Nom,
'' AS NomInvert,
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF( O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,
SUM(IF( O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF( O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF( O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,
SUM(IF( O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF( O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct"
        ' Writes the producer-summary footer text under the FooterSum part of the
        ' somprodProducteur definition.
        UpdateRapportTable.UpdateTable("somprodProducteur", SourceSQL, UpdateRapportCol.FooterSum)

        ' Sub-agent summary. Here the commission columns already include the F amounts and the
        ' first type-2 fee. TPA counts tax only on agency rows whose DP.FactAvecTaxe is 1. FD
        ' keeps only fees with FKType 2. Hon adds every slot of type 2, not just the first.
        ' Recevable is gross minus that combined commission, plus the type-2 fee and type-2 Hon
        ' amounts. For example, brut 1000, commission 45, fee 25, hon 10 gives a combined 80 and a
        ' Recevable of 1000 − 80 + 25 + 10 = 955.
        SourceSQL = "DP.Nom,
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(O.TypePol = 'A', IF(DP.FactAvecTaxe = 1, MontantTaxe,0),0)) AS TPA,
SUM(IF(O.TypePol = 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Agence,
SUM(IF(O.TypePol = 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Agence,
SUM(IF(O.TypePol = 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(O.TypePol <> 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Direct,
SUM(IF(O.TypePol <> 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Direct,
SUM(IF(O.TypePol <> 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Direct"
        ' Stores the sub-agent row columns. The footer text that follows must keep the same column
        ' names and order.
        UpdateRapportTable.UpdateTable("somprodSouAgent", SourceSQL, UpdateRapportCol.SelectColumns)

        ' Footer for the sub-agent summary. Nom and NomInvert are blanked and each money column
        ' wraps the per-row expression in SUM.
        SourceSQL = "'' AS Nom,
'' AS NomInvert,
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(O.TypePol = 'A', IF(DP.FactAvecTaxe = 1, MontantTaxe,0),0)) AS TPA,
SUM(IF(O.TypePol = 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Agence,
SUM(IF(O.TypePol = 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Agence,
SUM(IF(O.TypePol = 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(O.TypePol <> 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Direct,
SUM(IF(O.TypePol <> 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Direct,
SUM(IF(O.TypePol <> 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Direct"
        ' Writes the sub-agent footer text under the FooterSum part of the somprodSouAgent
        ' definition.
        UpdateRapportTable.UpdateTable("somprodSouAgent", SourceSQL, UpdateRapportCol.FooterSum)

        ' Looks in INFORMATION_SCHEMA, limited to the current schema by DATABASE(), so a table of
        ' the same name in another schema does not count. The scalar is compared with 0, so the
        ' table is created only when it is absent.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE table_name = 'RefAjustement' AND TABLE_SCHEMA = DATABASE()") = 0 Then
            ' Creates the lookup table and seeds it with seven adjustment kinds in a single call.
            ' Each kind has a short code, French and English descriptions and a display order.
            ' AUTO_INCREMENT=8 makes the next inserted row follow the seeded keys 1 to 7. The
            ' AjustGroupe report below matches operation references against DescFR and DescEN, so
            ' renaming a seeded description changes which adjustments get grouped.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("CREATE TABLE `RefAjustement` (
  `PKRefAjustement` int(11) NOT NULL AUTO_INCREMENT,
  `Code` varchar(3) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DescFR` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DescEN` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Ordre` smallint(3) DEFAULT NULL,
  `UpdateDate` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKRefAjustement`)
) ENGINE=InnoDB AUTO_INCREMENT=8 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;
insert  into `RefAjustement`(`PKRefAjustement`,`Code`,`DescFR`,`DescEN`,`Ordre`,`UpdateDate`) values (1,'H','Annul. Hon.','Fees Cancel.',1,'2015-12-10 10:48:06'),(2,'I','Annul. Int.','Int. Cancel.',2,'2015-12-10 10:48:18'),(3,'T','Transf. Pol','Pol Transf.',3,'2015-12-10 10:48:37'),(4,'D','Solde','Balance',4,'2015-12-10 10:48:48'),(5,'C','M. Créance','Bad Debt',5,'2015-12-10 10:49:06'),(6,'S','Annul Solde','Bal. Cancel.',6,'2015-12-10 10:49:23'),(7,'.','Autre','Other',7,'2015-12-10 10:49:36');")
        End If

        ' Inserts the report only when no Rapports row has the ident AjustGroupe, so running the
        ' step again leaves an existing, possibly customised, definition untouched.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'AjustGroupe'") = 0 Then
            ' The stored report takes Operation rows with Code 'J', SousCode '*' and the {0}
            ' filter. Each Reference is split at the Commentaire marker: the text before it is
            ' Ref, the rest without the marker is Commentaire. Ref matches RefAjustement by French
            ' or English description, and Ordre is that key or 0. Three UNION parts emit detail
            ' rows at Ordre n, a bold total row at n+0.5 (count in FKPolice, sums), and a blank
            ' row at n+0.75. ORDER BY Ordre then gives 4, 4.5, 4.75, 5 and so on. Backslashes and
            ' \r\n are unescaped once by MySQL here and again when the stored query runs.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','AjustGroupe','Ajustement groupé','Grouped adjustment',NULL,NULL,NULL,NULL,'FKClient, \r\nFKPolice,\r\nIFNULL(RA.`PKRefAjustement`,0) AS Ordre,\r\nTRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`)))) AS Ref, \r\nTRIM(REPLACE(TRIM(SUBSTRING(O.`Reference`,IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`)+1))),\'\\\\ Commentaire:\',\'\')) AS Commentaire,\r\nO.`MontantBrut`, \r\nO.`MontantTaxe`, \r\nO.Honoraire, \r\nO.`FDMontant`, \r\n(1=0) AS NeeToBeBold\r\n','Operation AS O\r\nLEFT JOIN `RefAjustement` AS RA\r\n ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`))))\r\n OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`))))\r\nWHERE O.`Code` = \'J\' AND O.`SousCode` = \'*\'\r\nAND {0}\r\nUNION ALL\r\nSELECT NULL AS FKClient, \r\nCOUNT(*) AS FKPolice,\r\nIFNULL(RA.`PKRefAjustement`,0) +0.5 AS Ordre,\r\n\'Total: \' AS Ref, \r\n\'\' AS Commentaire,\r\nSUM(O.`MontantBrut`), \r\nSUM(O.`MontantTaxe`), \r\nSUM(O.Honoraire), \r\nSUM(O.`FDMontant`), \r\n(1=1) AS NeeToBeBold\r\nFROM Operation AS O\r\nLEFT JOIN `RefAjustement` AS RA\r\n ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`))))\r\n OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`))))\r\nWHERE O.`Code` = \'J\' AND O.`SousCode` = \'*\'\r\nAND {0}\r\nGROUP BY Ordre\r\nUNION ALL\r\nSELECT NULL AS FKClient, \r\nNULL AS FKPolice,\r\nIFNULL(RA.`PKRefAjustement`,0) +0.75 AS Ordre,\r\n\'\' AS Ref, \r\n\'\' AS Commentaire,\r\nNULL, \r\nNULL, \r\nNULL, \r\nNULL, \r\n(1=0) AS NeeToBeBold\r\nFROM Operation AS O\r\nLEFT JOIN `RefAjustement` AS RA\r\n ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`))))\r\n OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,\'\\\\ Commentaire\') > 0, INSTR(Reference,\'\\\\ Commentaire\') -1, LENGTH(O.`Reference`))))\r\nWHERE O.`Code` = \'J\' AND O.`SousCode` = \'*\'\r\nAND {0}\r\nGROUP BY Ordre',NULL,NULL,NULL,'ORDER BY Ordre',NULL,NULL,NULL,'Date,DatePer,Producteur,TypePol,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule\r\n','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2015-12-10 15:03:32');")
        End If

    End Sub

End Module
