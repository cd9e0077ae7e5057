' Applies steps 45 and 50 of the 1_14 database upgrade by sending schema and report-definition
' changes through the shared G_DBConnection and the UpdateRapportTable helper. Each step's entry
' point calls two sub-steps in a fixed order. Those sub-steps add nullable flag or counter columns
' with ALTER TABLE and rewrite single columns of existing report definitions by report key. They
' also insert new report definitions into `Rapports`, either from literal values or by copying
' existing rows. The copied tax reports are built from `Taxe_encais` rows read at run time, so
' they only appear if those source rows already exist.
Imports ExcelLibrary
Imports Renci.SshNet.Messages
Imports MySql.Data.MySqlClient
Imports EvrorenCommonLibrary
Imports EvrorenFonctionC
Imports BelmeRen.EvrorenObjetC

Partial Public Module Changement_1_14
    ''' <summary>
    ''' Entry point for step 45. It runs the report-tag and life-operation sub-step first, then the
    ''' preference and tax-report sub-step. The two work on different tables, columns and report
    ''' keys, so neither reads anything the other writes.
    ''' </summary>
    Private Sub Changement_1_14_45()
        ' Runs the policy-report tags, the entre_argent column lists, the OperVie report and the
        ' AssoFC and admin-rights columns.
        Call ChangementMaxime_1_14_45()

        ' Runs the PoliceVie labels, the branch and employee preference columns and the copied tax
        ' reports.
        Call ChangementDavid_1_14_45()
    End Sub

    ''' <summary>
    ''' Besides the labels and preference columns, it clones tax reports with INSERT…SELECT over the
    ''' `Rapports` rows whose Ident is `Taxe_encais` or `Taxe_encais_calcule`. Each source row
    ''' yields two copies through the two UNION branches. For example, `Taxe_encais_calcule` becomes
    ''' `Taxe_Ajust_calcule` in the first branch and `Taxe_encaisAjust_calcule` in the second. The
    ''' copied `Where` text is replaced by a literal filter: operation code A only in the first
    ''' branch, and codes E, M, F, T, DIV or A in the second. The doubled quotes in that literal are
    ''' stored as single quotes. With no source rows, nothing is inserted.
    ''' </summary>
    Private Sub ChangementDavid_1_14_45()

        ' Writes the French label, and the English one on the next line, into the PoliceVie
        ' report's short descriptions. The same pair is written again just below into the text
        ' descriptions, so all four fields carry matching wording.
        UpdateRapportTable.UpdateTable("PoliceVie", "Police Vie", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("PoliceVie", "Policy Life", UpdateRapportCol.DescEN)

        ' Same French and English values as above, this time targeting the DescTxtFR and DescTxtEN
        ' columns.
        UpdateRapportTable.UpdateTable("PoliceVie", "Police Vie", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("PoliceVie", "Policy Life", UpdateRapportCol.DescTxtEN)

        ' The statement batch adds the column and then sets it to 1 on every existing branch row.
        ' Branches present when this runs get 1. Rows inserted later get the DEFAULT 0 unless the
        ' insert supplies a value.
        G_DBConnection.AddColumnToTable("Succursales", "MotDeplaceDansFC", "ALTER TABLE `Succursales` ADD COLUMN `MotDeplaceDansFC` TINYINT(1) DEFAULT 0 NULL COMMENT 'MotDeplaceDansFC';UPDATE Succursales SET MotDeplaceDansFC=1;", True, "DATABASE()")
        ' No follow-up UPDATE here. MySQL fills existing rows with the DEFAULT, so the preference
        ' starts at 0 for every current employee.
        G_DBConnection.AddColumnToTable("EmployesPreference", "ClientVeriferOnOuverture", "ALTER TABLE `EmployesPreference` ADD COLUMN `ClientVeriferOnOuverture` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Same two-statement pattern as the branch flag: existing preference rows are switched to
        ' 1 right after the column is created, while later rows default to 0.
        G_DBConnection.AddColumnToTable("EmployesPreference", "FCavecTermePolice", "ALTER TABLE `EmployesPreference` ADD COLUMN `FCavecTermePolice` TINYINT(1) DEFAULT 0 NULL;UPDATE EmployesPreference SET FCavecTermePolice = 1;", True, "DATABASE()")

        ' Like the other preference flags without an UPDATE, existing rows receive 0 from the
        ' column default.
        G_DBConnection.AddColumnToTable("EmployesPreference", "FCOrderColVie", "ALTER TABLE `EmployesPreference` ADD COLUMN `FCOrderColVie` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        'Ajoute le rapport Taxe_Ajust
        G_DBConnection.addRapport("Taxe_Ajust",
                                   "INSERT INTO `Rapports` ( " & vbCrLf &
                                   "  `FKCabinet`, " & vbCrLf &
                                   "  `Ident`, " & vbCrLf &
                                   "  `DescFR`, " & vbCrLf &
                                   "  `DescEN`, " & vbCrLf &
                                   "  `DescTxtFR`, " & vbCrLf &
                                   "  `DescTxtEN`, " & vbCrLf &
                                   "  `ChampsVisibleDefault`, " & vbCrLf &
                                   "  `ChampsTotalDispo`, " & vbCrLf &
                                   "  `SelectColumns`, " & vbCrLf &
                                   "  `Tables`, " & vbCrLf &
                                   "  `Where`, " & vbCrLf &
                                   "  `GroupBy`, " & vbCrLf &
                                   "  `Having`, " & vbCrLf &
                                   "  `Order`, " & vbCrLf &
                                   "  `FooterSum`, " & vbCrLf &
                                   "  `FooterResumeFR`, " & vbCrLf &
                                   "  `FooterResumeEN`, " & vbCrLf &
                                   "  `Filtrer`, " & vbCrLf &
                                   "  `UI`, " & vbCrLf &
                                   "  `DateDefault`, " & vbCrLf &
                                   "  `TypeRapport`, " & vbCrLf &
                                   "  `ChampGLGestionName`, " & vbCrLf &
                                   "  `ChampSuccName`, " & vbCrLf &
                                   "  `ChampModuleName`, " & vbCrLf &
                                   "  `ChampDateEffName`, " & vbCrLf &
                                   "  `ChampDateEchName`, " & vbCrLf &
                                   "  `ChampDateOpName`, " & vbCrLf &
                                   "  `ChampDatePerName`, " & vbCrLf &
                                   "  `ChampFKProdName`, " & vbCrLf &
                                   "  `ChampFKUserName`, " & vbCrLf &
                                   "  `ChampFKCategorieClient`, " & vbCrLf &
                                   "  `ChampFKCategorieVie`, " & vbCrLf &
                                   "  `ChampFKStatusPoliceName`, " & vbCrLf &
                                   "  `ChampFKCIeName`, " & vbCrLf &
                                   "  `ChampFKGenreName`, " & vbCrLf &
                                   "  `ChampFKCodeSousCodeName`, " & vbCrLf &
                                   "  `ChampChoixAgenceDirect`, " & vbCrLf &
                                   "  `ChampFKLstCommissionPaye`, " & vbCrLf &
                                   "  `ShowInRapportWindow`, " & vbCrLf &
                                   "  `SpecialVisualize`, " & vbCrLf &
                                   "  `ShowRowLine`, " & vbCrLf &
                                   "  `TypeDeRapport`, " & vbCrLf &
                                   "  `WhereFinDeMois`, " & vbCrLf &
                                   "  `Comptabilite`, " & vbCrLf &
                                   "  `ChartLstColName`, " & vbCrLf &
                                   "  `ChartLstName`, " & vbCrLf &
                                   "  `ChartDisplay`, " & vbCrLf &
                                   "  `ChartLstNameEN`, " & vbCrLf &
                                   "  `ChartDisplayEN`, " & vbCrLf &
                                   "  `Actif`, " & vbCrLf &
                                   "  `Updatedate` " & vbCrLf &
                                   ") " & vbCrLf &
                                   "SELECT " & vbCrLf &
                                   "  `FKCabinet`, " & vbCrLf &
                                   "  REPLACE(`Ident`,'Taxe_encais','Taxe_Ajust') AS `Ident`, " & vbCrLf &
                                   "  REPLACE(DescFR,'encaissées','ajustées')`DescFR`, " & vbCrLf &
                                   "  REPLACE(DescEN,'Received','Ajusted')`DescEN`, " & vbCrLf &
                                   "  REPLACE(DescTxtFR,'encaissements et les remboursements','ajustements')`DescTxtFR`, " & vbCrLf &
                                   "  REPLACE(DescTxtEN,'receipts and refunds','ajustments')`DescTxtEN`, " & vbCrLf &
                                   "  `ChampsVisibleDefault`, " & vbCrLf &
                                   "  `ChampsTotalDispo`, " & vbCrLf &
                                   "  `SelectColumns`, " & vbCrLf &
                                   "  `Tables`, " & vbCrLf &
                                   "  '(O.`Code` = ''A'') AND `Ci`.`Tax` = ''Cabinet''' AS `Where`, " & vbCrLf &
                                   "  `GroupBy`, " & vbCrLf &
                                   "  `Having`, " & vbCrLf &
                                   "  `Order`, " & vbCrLf &
                                   "  `FooterSum`, " & vbCrLf &
                                   "  `FooterResumeFR`, " & vbCrLf &
                                   "  `FooterResumeEN`, " & vbCrLf &
                                   "  `Filtrer`, " & vbCrLf &
                                   "  `UI`, " & vbCrLf &
                                   "  `DateDefault`, " & vbCrLf &
                                   "  `TypeRapport`, " & vbCrLf &
                                   "  `ChampGLGestionName`, " & vbCrLf &
                                   "  `ChampSuccName`, " & vbCrLf &
                                   "  `ChampModuleName`, " & vbCrLf &
                                   "  `ChampDateEffName`, " & vbCrLf &
                                   "  `ChampDateEchName`, " & vbCrLf &
                                   "  `ChampDateOpName`, " & vbCrLf &
                                   "  `ChampDatePerName`, " & vbCrLf &
                                   "  `ChampFKProdName`, " & vbCrLf &
                                   "  `ChampFKUserName`, " & vbCrLf &
                                   "  `ChampFKCategorieClient`, " & vbCrLf &
                                   "  `ChampFKCategorieVie`, " & vbCrLf &
                                   "  `ChampFKStatusPoliceName`, " & vbCrLf &
                                   "  `ChampFKCIeName`, " & vbCrLf &
                                   "  `ChampFKGenreName`, " & vbCrLf &
                                   "  `ChampFKCodeSousCodeName`, " & vbCrLf &
                                   "  `ChampChoixAgenceDirect`, " & vbCrLf &
                                   "  `ChampFKLstCommissionPaye`, " & vbCrLf &
                                   "  `ShowInRapportWindow`, " & vbCrLf &
                                   "  `SpecialVisualize`, " & vbCrLf &
                                   "  `ShowRowLine`, " & vbCrLf &
                                   "  `TypeDeRapport`, " & vbCrLf &
                                   "  `WhereFinDeMois`, " & vbCrLf &
                                   "  `Comptabilite`, " & vbCrLf &
                                   "  `ChartLstColName`, " & vbCrLf &
                                   "  `ChartLstName`, " & vbCrLf &
                                   "  `ChartDisplay`, " & vbCrLf &
                                   "  `ChartLstNameEN`, " & vbCrLf &
                                   "  `ChartDisplayEN`, " & vbCrLf &
                                   "  `Actif`, " & vbCrLf &
                                   "  NOW() AS `Updatedate` " & vbCrLf &
                                   "FROM " & vbCrLf &
                                   "  `Rapports` " & vbCrLf &
                                   "WHERE `Ident` IN ('Taxe_encais','Taxe_encais_calcule') " & vbCrLf &
                                   " " & vbCrLf &
                                   "UNION " & vbCrLf &
                                   " " & vbCrLf &
                                   "SELECT " & vbCrLf &
                                   "  `FKCabinet`, " & vbCrLf &
                                   "  REPLACE(`Ident`,'Taxe_encais','Taxe_encaisAjust') AS `Ident`, " & vbCrLf &
                                   "  REPLACE(DescFR,'encaissées','encaissées et ajustées')`DescFR`, " & vbCrLf &
                                   "  REPLACE(DescEN,'Received','Received and Ajusted')`DescEN`, " & vbCrLf &
                                   "  REPLACE(DescTxtFR,'encaissements et les remboursements','encaissements, les remboursements et les ajustements')`DescTxtFR`, " & vbCrLf &
                                   "  REPLACE(DescTxtEN,'receipts and refunds','receipts, refunds and ajustments')`DescTxtEN`, " & vbCrLf &
                                   "  `ChampsVisibleDefault`, " & vbCrLf &
                                   "  `ChampsTotalDispo`, " & vbCrLf &
                                   "  `SelectColumns`, " & vbCrLf &
                                   "  `Tables`, " & vbCrLf &
                                   "  '(O.`Code` = ''E'' OR O.`Code` = ''M'' OR O.`Code` = ''F'' OR O.`Code` = ''T'' OR O.`Code` = ''DIV'' OR O.`Code` = ''A'') AND `Ci`.`Tax` = ''Cabinet''' AS `Where`, " & vbCrLf &
                                   "  `GroupBy`, " & vbCrLf &
                                   "  `Having`, " & vbCrLf &
                                   "  `Order`, " & vbCrLf &
                                   "  `FooterSum`, " & vbCrLf &
                                   "  `FooterResumeFR`, " & vbCrLf &
                                   "  `FooterResumeEN`, " & vbCrLf &
                                   "  `Filtrer`, " & vbCrLf &
                                   "  `UI`, " & vbCrLf &
                                   "  `DateDefault`, " & vbCrLf &
                                   "  `TypeRapport`, " & vbCrLf &
                                   "  `ChampGLGestionName`, " & vbCrLf &
                                   "  `ChampSuccName`, " & vbCrLf &
                                   "  `ChampModuleName`, " & vbCrLf &
                                   "  `ChampDateEffName`, " & vbCrLf &
                                   "  `ChampDateEchName`, " & vbCrLf &
                                   "  `ChampDateOpName`, " & vbCrLf &
                                   "  `ChampDatePerName`, " & vbCrLf &
                                   "  `ChampFKProdName`, " & vbCrLf &
                                   "  `ChampFKUserName`, " & vbCrLf &
                                   "  `ChampFKCategorieClient`, " & vbCrLf &
                                   "  `ChampFKCategorieVie`, " & vbCrLf &
                                   "  `ChampFKStatusPoliceName`, " & vbCrLf &
                                   "  `ChampFKCIeName`, " & vbCrLf &
                                   "  `ChampFKGenreName`, " & vbCrLf &
                                   "  `ChampFKCodeSousCodeName`, " & vbCrLf &
                                   "  `ChampChoixAgenceDirect`, " & vbCrLf &
                                   "  `ChampFKLstCommissionPaye`, " & vbCrLf &
                                   "  `ShowInRapportWindow`, " & vbCrLf &
                                   "  `SpecialVisualize`, " & vbCrLf &
                                   "  `ShowRowLine`, " & vbCrLf &
                                   "  `TypeDeRapport`, " & vbCrLf &
                                   "  `WhereFinDeMois`, " & vbCrLf &
                                   "  `Comptabilite`, " & vbCrLf &
                                   "  `ChartLstColName`, " & vbCrLf &
                                   "  `ChartLstName`, " & vbCrLf &
                                   "  `ChartDisplay`, " & vbCrLf &
                                   "  `ChartLstNameEN`, " & vbCrLf &
                                   "  `ChartDisplayEN`, " & vbCrLf &
                                   "  `Actif`, " & vbCrLf &
                                   "  NOW() AS `Updatedate` " & vbCrLf &
                                   "FROM " & vbCrLf &
                                   "  `Rapports` " & vbCrLf &
                                   "WHERE `Ident` IN ('Taxe_encais','Taxe_encais_calcule');")


    End Sub

    ''' <summary>
    ''' After the tag and column-list rewrites, it inserts the OperVie report from literal VALUES.
    ''' Its ChampsVisibleDefault and ChampsTotalDispo list the same 19 names as the aliases in its
    ''' select text, so both lists must change together. In that text, `\r\n` and `\'` are MySQL
    ''' string escapes, stored as line breaks and quotes. The Employers table is joined twice, as E
    ''' and P. The client is reached through PoliceVie, matched on FKFicheClient and on PoliceNum
    ''' equal to FKPolice. NbAnnee is Terme / 12, so a Terme of 120 yields 10.
    ''' </summary>
    Private Sub ChangementMaxime_1_14_45()
        ' Correction Tag FCS
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        ' Together with the call just above, thirteen policy-based report keys receive the same
        ' P.FKMode string in ChampChoixAgenceDirect. The operation-based entre_argent report below
        ' uses the O alias for its columns instead.
        UpdateRapportTable.UpdateTable("FicheEnVigueur", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("PoliceAvecSource", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("proposition", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("echeance", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("nanr", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("Police", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("Cotation", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("echeanceTotal", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("annulee", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("police_financees", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("police_renouvelle", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        ' Last of the policy keys. The entre_argent report that follows has its select list and
        ' footer rewritten rather than this tag.
        UpdateRapportTable.UpdateTable("police_nouvelle", "P.FKMode", UpdateRapportCol.ChampChoixAgenceDirect)
        ' Replaces the entre_argent select list with 24 columns, whose aliases the footer below
        ' repeats in the same order. Every amount is multiplied by LCSC.DebitCredit, which sets
        ' its sign, and a null Honoraire counts as 0. For example, with DebitCredit -1,
        ' MontantBrut 100, MontantTaxe 15, no Honoraire and FDMontant 10, MontantTotal is -125.
        ' With an interest of 2, FDSansInt is -10 - 2 = -12, because the interest is subtracted
        ' without the sign factor.
        UpdateRapportTable.UpdateTable("entre_argent", "O.FKCodeSousCode," & vbCrLf &
"O.FKClient," & vbCrLf &
"TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Client_Nom," & vbCrLf &
"TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS Client_NomInvert," & vbCrLf &
"Ci.NomCourtFR as Ci_NomCourtFR," & vbCrLf &
"Ci.NomCourtEN as Ci_NomCourtEN," & vbCrLf &
"O.NoIARD," & vbCrLf &
"O.FkPolice," & vbCrLf &
"O.NumOperation," & vbCrLf &
"Cl.DescCourtFR as Cl_DescCourtFR," & vbCrLf &
"Cl.DescCourtEN as Cl_DescCourtEN," & vbCrLf &
"O.RaisonDesc," & vbCrLf &
"O.DateOp," & vbCrLf &
"O.DateEff," & vbCrLf &
"(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal," & vbCrLf &
"LCSC.DebitCredit*(O.MontantBrut) as MontantBrut," & vbCrLf &
"LCSC.DebitCredit*(O.MontantBrut+MontantTaxe) AS PrimeTx," & vbCrLf &
"LCSC.DebitCredit*(IFNULL(O.Honoraire,0)) AS Hon," & vbCrLf &
"LCSC.DebitCredit*(O.FDMontant) AS FD," & vbCrLf &
"LCSC.DebitCredit*(O.FDMontant) - IFNULL(FDI.Interet,0) AS FDSansInt," & vbCrLf &
"DP.Nom as Prod_Nom," & vbCrLf &
"LCSC.DescFR as LCSC_DescFR," & vbCrLf &
"LCSC.DescEN as LCSC_DescEN," & vbCrLf &
"IFNULL(FDI.Interet,0) AS Interet", UpdateRapportCol.SelectColumns)
        ' Footer row for entre_argent. It keeps the 24 aliases of the select list, in the same
        ' order, so each sum lines up under its column. Text and date columns become empty
        ' strings, and the FKClient slot carries COUNT(*) as the row count. Each amount is the SUM
        ' of the same signed expression used per row, so the footer MontantTotal equals the sum of
        ' the displayed MontantTotal values. Any change to one list needs the same change in the
        ' other.
        UpdateRapportTable.UpdateTable("entre_argent", "'' AS FKCodeSousCode," & vbCrLf &
"COUNT(*) AS FKClient," & vbCrLf &
"'' AS Client_Nom," & vbCrLf &
"'' AS Client_NomInvert," & vbCrLf &
"'' AS Ci_NomCourtFR," & vbCrLf &
"'' AS Ci_NomCourtEN," & vbCrLf &
"'' AS NoIARD," & vbCrLf &
"'' AS FkPolice," & vbCrLf &
"'' AS NumOperation," & vbCrLf &
"'' AS Cl_DescCourtFR," & vbCrLf &
"'' AS Cl_DescCourtEN," & vbCrLf &
"'' AS RaisonDesc," & vbCrLf &
"'' AS DateOp," & vbCrLf &
"'' AS DateEff," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut)) AS MontantBrut," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe)) AS PrimeTx," & vbCrLf &
"SUM(LCSC.DebitCredit*(IFNULL(O.Honoraire,0))) AS Hon," & vbCrLf &
"SUM(LCSC.DebitCredit*((O.FDMontant))) AS FD," & vbCrLf &
"SUM(LCSC.DebitCredit*((O.FDMontant))) - SUM(IFNULL(FDI.Interet,0)) AS FDSansInt," & vbCrLf &
"'' AS Prod_Nom," & vbCrLf &
"'' AS LCSC_DescFR," & vbCrLf &
"'' AS LCSC_DescEN," & vbCrLf &
"SUM(IFNULL(FDI.Interet,0)) AS Interet", UpdateRapportCol.FooterSum)

        'Faire rapport OperVie
        G_DBConnection.addRapport("OperVie", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)" & vbCrLf &
"values('0','OperVie','Opération vie','Life operation','Opération vie','Life operation','PKOperationVie,NomEmployer,NomProd,NomClient,DescMoyenEN,DescMoyenFR,CieDetailFR,CieDetailEN,CategorieFR,CategorieEN,Montant,TauxCom,Commission,TauxBoni,MtBoni,Volume,NbAnnee,DescCompletFR,DescCompletEN','PKOperationVie,NomEmployer,NomProd,NomClient,DescMoyenEN,DescMoyenFR,CieDetailFR,CieDetailEN,CategorieFR,CategorieEN,Montant,TauxCom,Commission,TauxBoni,MtBoni,Volume,NbAnnee,DescCompletFR,DescCompletEN','OV.`PKOperationVie`,\r\nTRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')), \' \',TRIM(IFNULL(E.`Nom`,\'\')))) AS NomEmployer,\r\nTRIM(CONCAT(TRIM(IFNULL(P.`Prenom`,\'\')), \' \',TRIM(IFNULL(P.`Nom`,\'\')))) AS NomProd,\r\nTRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,\'\')), \' \',TRIM(IFNULL(C.`Nom`,\'\')))) AS NomClient,\r\nLCSC.`DescMoyenEN`,\r\nLCSC.`DescMoyenFR`,\r\nCDV.`NomCourtFR` AS CieDetailFR,\r\nCDV.`NomCourtEN` AS CieDetailEN,\r\nCV.`DescFR` AS CategorieFR,\r\nCV.`DescEN` AS CategorieEN,\r\nOV.`Montant`,\r\nOV.`TauxCom`,\r\nOV.Commission,\r\nOV.TauxBoni,\r\nOV.MtBoni,\r\nOV.Volume,\r\nOV.Terme / 12 AS NbAnnee,\r\nGV.DescCompletFR,\r\nGV.DescCompletEN','OperationVie AS OV\r\nLEFT JOIN Employers AS E\r\n  ON E.`PKEmployer` = OV.`FKEmployer`\r\nLEFT JOIN Employers AS P\r\n  ON P.`PKEmployer` = OV.`FKProducteur`\r\nLEFT JOIN PoliceVie AS PV\r\n  ON PV.`FKFicheClient` = OV.`FKFicheClient`\r\n  AND PV.`PoliceNum` = OV.`FKPolice`\r\nLEFT JOIN Clients AS C\r\n  ON C.`PKClient` = PV.`FKClient`\r\nLEFT JOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.`Code` = OV.`Code`\r\n  AND LCSC.`SousCode` = OV.`SousCode`\r\nLEFT JOIN CategorieVie AS CV\r\n  ON CV.`PKCategorieVie` = PV.`FKCategorie`\r\nLEFT JOIN CieDetailVie AS CDV\r\n  ON CDV.`PKCieDetailVie` = PV.`FKCieDetailVie`\r\nLEFT JOIN GenreVie AS GV\r\n  ON GV.`PKGenreVie` = PV.FKGenre',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,GenreVie,AssureurVie,CategorieVie','ChampDatePerName','Evroren',NULL,'OV.FKSuccursale','OV.FKModule','OV.DateEff',NULL,'OV.DateOp','OV.DatePeriode','OV.FKProducteur',NULL,NULL,'PV.FKCategorie','PV.StatusPolice','PV.FKCieDetailVie','PV.FKGenre','LCSC.PKCodeSousCode',NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-09-01 15:29:07');")

        ' One ALTER adds two columns. MaxPolNumVie goes after NbPolice, and NbPoliceVie after
        ' MaxPolNumVie, so the clauses must stay in this order. Only MaxPolNumVie is given as the
        ' column name argument.
        G_DBConnection.AddColumnToTable("AssoFC", "MaxPolNumVie", "ALTER TABLE `AssoFC`" & vbCrLf &
"ADD COLUMN `MaxPolNumVie` INT(11) NULL AFTER `NbPolice`," & vbCrLf &
"ADD COLUMN `NbPoliceVie` INT(11) NULL AFTER `MaxPolNumVie`;", True, "DATABASE()")

        ' The column name contains `--` and so must stay backtick-quoted. AFTER places it beside
        ' `D_Gestion--UtilitaireAdmin`, which must already exist for MySQL to accept the
        ' statement. Existing administrators get the default 0.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--AdminVie", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--AdminVie` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--UtilitaireAdmin`;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Entry point for step 50, following the same two-sub-step order as step 45.
    ''' </summary>
    Private Sub Changement_1_14_50()
        Call ChangementMaxime_1_14_50()

        ' Adds the single employee preference flag for this step.
        Call ChangementDavid_1_14_50()
    End Sub

    ''' <summary>
    ''' Only adds one preference column. It has no follow-up UPDATE, so every existing employee row
    ''' gets the default 0.
    ''' </summary>
    Private Sub ChangementDavid_1_14_50()
        'Nouvelle préférence
        G_DBConnection.AddColumnToTable("EmployesPreference", "TacheSansPapierDrop", "ALTER TABLE `EmployesPreference` ADD COLUMN `TacheSansPapierDrop` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")
    End Sub
End Module
