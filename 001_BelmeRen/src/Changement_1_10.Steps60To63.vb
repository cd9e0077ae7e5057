' Applies two numbered schema and data steps to the report and settings tables. Step 60 derives a
' new report definition, PoliceAvecSource, by copying the PoliceEnVigueur row of Rapports and
' extending its column, filter and footer texts. Step 63 runs ChangementGL, then adds columns to
' RapportConfig and Employers, and rewrites the PoliceEnVigueur definition. Each data change first
' checks the current table content, so running a step again leaves data already in place
' unchanged.
Imports EvrorenFunctionControl

Partial Public Module Changement_1_10

    ''' <summary>
    ''' Entry point for step 60; all its work is in ChangementIxmelix_1_10_60.
    ''' </summary>
    Private Sub Changement_1_10_60()
        ChangementIxmelix_1_10_60()
    End Sub

    ''' <summary>
    ''' Builds the new report as an INSERT ... SELECT over the PoliceEnVigueur row, so each copied
    ''' column keeps that row's value and only the listed ones are altered; if no PoliceEnVigueur
    ''' row exists, nothing is inserted.
    ''' </summary>
    Private Sub ChangementIxmelix_1_10_60()

        ' The count guard makes the insert happen at most once per Ident; a later rewrite of
        ' PoliceEnVigueur, such as the one in step 63, does not reach the copy, which keeps the
        ' texts it had when copied.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `Rapports` WHERE Ident='PoliceAvecSource';", 1) = 0 Then
            ' The CONCAT calls append to the source texts, e.g. DescFR "X" becomes "X avec
            ' source". The doubled quotes in the Where text become <>'' in the stored filter, so
            ' policies with a blank RefTexte are dropped. FooterSum gets a matching empty
            ' P_RefTexte so the footer row keeps one column per selected column. MySQL CONCAT
            ' yields NULL when any argument is NULL, so a NULL source text stays NULL. The vbTab
            ' pieces only add whitespace to the SQL.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) SELECT `FKCabinet`, 'PoliceAvecSource' AS `Ident`, " &
                vbTab & "CONCAT(`DescFR`, ' avec source'), " &
                vbTab & "CONCAT(`DescEN`, ' with source'), " &
                vbTab & "CONCAT(`DescTxtFR`, ' avec source'), " &
                vbTab & "CONCAT(`DescTxtEN`, ' with source'), " &
                vbTab & "CONCAT(`ChampsVisibleDefault`, ', P_RefTexte'), " &
                vbTab & "`ChampsTotalDispo`, " &
                vbTab & "CONCAT(`SelectColumns`, ', P.RefTexte AS P_RefTexte'), " &
                vbTab & "`Tables`, " &
                vbTab & "CONCAT(`Where`, ' AND TRIM(P.RefTexte)<>'''''), " &
                vbTab & "`GroupBy`, " &
                vbTab & "`Having`, " &
                vbTab & "`Order`, " &
                vbTab & "CONCAT(`FooterSum`, ', '''' AS P_RefTexte'), " &
                vbTab & "`FooterResumeFR`, " &
                vbTab & "`FooterResumeEN`, " &
                vbTab & "`UI`, " &
                vbTab & "`DateDefault`, " &
                vbTab & "`TypeRapport`, " &
                vbTab & "`ChampGLGestionName`, " &
                vbTab & "`ChampSuccName`, " &
                vbTab & "`ChampModuleName`, " &
                vbTab & "`ChampDateEffName`, " &
                vbTab & "`ChampDateEchName`, " &
                vbTab & "`ChampDateOpName`, " &
                vbTab & "`ChampDatePerName`, " &
                vbTab & "`ChampFKProdName`, " &
                vbTab & "`ChampFKUserName`, " &
                vbTab & "`ChampFKStatusPoliceName`, " &
                vbTab & "`ChampFKCIeName`, " &
                vbTab & "`ChampFKGenreName`, " &
                vbTab & "`ChampFKCodeSousCodeName`, " &
                vbTab & "`ChampChoixAgenceDirect`, " &
                vbTab & "`ChampFKLstCommissionPaye`, " &
                vbTab & "`ShowInRapportWindow`, " &
                vbTab & "`SpecialVisualize`, " &
                vbTab & "`ShowRowLine`, " &
                vbTab & "`TypeDeRapport`, " &
                vbTab & "`WhereFinDeMois`, " &
                vbTab & "`Comptabilite`, " &
                vbTab & "`ChartLstColName`, " &
                vbTab & "`ChartLstName`, " &
                vbTab & "`ChartDisplay`, " &
                vbTab & "`ChartLstNameEN`, " &
                vbTab & "`ChartDisplayEN`, " &
                vbTab & "`Actif`, " &
                vbTab & "NOW() AS `Updatedate`" & vbTab & " " &
                vbTab & "FROM " &
                vbTab & "`Rapports` WHERE " &
                vbTab & "Ident='PoliceEnVigueur';")
        End If

    End Sub
    ''' <summary>
    ''' ChangementGL runs first, then the Zenmelia changes.
    ''' </summary>
    Private Sub Changement_1_10_63()

        ChangementGL()

        ' Runs after ChangementGL within the same step.
        ChangementZenmelia_1_10_63()

    End Sub

    ''' <summary>
    ''' Does the schema changes first, then the report rewrite, which only touches Rapports data.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_63()

        ' Besides adding AjusterOper and AjusterPolice (both TINYINT(1), default 0, placed in that
        ' order after NePasPrendreDateDeFinDeMoisPourReleveDeCompte), the same ALTER redefines
        ' ChargerInteret as nullable and makes NePasPrendreDateDeFinDeMoisPourReleveDeCompte NOT
        ' NULL.
        G_DBConnection.AddColumnToTable("RapportConfig", "AjusterOper", "ALTER TABLE `RapportConfig` CHANGE `ChargerInteret` `ChargerInteret` TINYINT(1) NULL  COMMENT '0 pas d\'interets sinon interets automatique', CHANGE `NePasPrendreDateDeFinDeMoisPourReleveDeCompte` `NePasPrendreDateDeFinDeMoisPourReleveDeCompte` TINYINT(1) NOT NULL, ADD COLUMN `AjusterOper` TINYINT(1) DEFAULT 0 NULL  COMMENT 'Savoir si on doit ajuster les oper de facturation selon le taux de taxe dans l\'oper.' AFTER `NePasPrendreDateDeFinDeMoisPourReleveDeCompte`, ADD COLUMN `AjusterPolice` TINYINT(1) DEFAULT 0 NULL  COMMENT 'Si on doit rajouter une operation de balancement de police pour refleter le taux de taxe.' AFTER `AjusterOper`;", True, "DATABASE()")

        ' Adds ModeConsultation to Employers, defaulting to 0, after CurrentlyLoggedIn.
        G_DBConnection.AddColumnToTable("Employers", "ModeConsultation", "ALTER TABLE `Employers` ADD COLUMN `ModeConsultation` TINYINT(1) DEFAULT 0 NULL AFTER `CurrentlyLoggedIn`;", True, "DATABASE()")

        ' Only SelectColumns is compared, as an exact string including spacing and line breaks, so
        ' any text difference triggers the rewrite, while a difference confined to the other three
        ' fields does not.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'PoliceEnVigueur'") <> "P.`FKFicheClient`   AS P_FKFicheClient,
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,
M.`CodeFR`       AS M_CodeFR,
P.`NoPolice`      AS P_NoPolice,
P.`PoliceNum`     AS P_PoliceNum,
P.`FKStatusPolice`   AS P_FKStatusPolice,
CL.`DescCourtFR`    AS CL_DescCourtFR,
CL.`DescCourtEN`    AS CL_DescCourtEN,
SP.`NomCourtFR`    AS SP_NomCourtFR,
SP.`NomCourtEN`    AS SP_NomCourtEN,
G.DescCourtFR AS G_DescCourteFR,
G.DescCourtEN AS G_DescCourteEN,
P.`DateEcheance`  AS P_DateEcheance,
P.`PrimeTotal`     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
P.`CommissionMontant` AS P_CommissionMontant,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
P.`PrimeAnnuel`    AS P_PrimeAnnuel,
ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)     AS CommissionMontantAnnuel,
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,
IFNULL(C.Rue, '') AS Rue,
IFNULL(C.App, '') AS App,
IFNULL(C.Ville,'') AS Ville,
IFNULL(C.CodePostal,'') AS CodePostal,
IFNULL(C.Province, '') AS Province,
CI.NomMoyenFR AS CI_NomAssureur,IFNULL(C.Telephone, '') AS TelR,
IFNULL(C.TelTrav, '') AS TelT,
IFNULL(C.TelCell, '') AS TelA" Then

            ' Keys are Rapports column names and values the new texts given to Update.
            Dim dico As New Dictionary(Of String, String)

            ' The tax columns trace as follows: with PrimeAnnuel 1200, NonTaxable 100, Periode 12
            ' and TaxeTaux 9, the non-taxable part is 100/12*12 = 100, TaxeAnnuel is
            ' ROUND(1100*9/100,2) = 99.00 and PrimeTaxeAnnuel is 1299. A Periode of 0 divides by
            ' zero, which MySQL returns as NULL in a SELECT.
            dico.Add("SelectColumns", "P.`FKFicheClient`   AS P_FKFicheClient,
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,
M.`CodeFR`       AS M_CodeFR,
P.`NoPolice`      AS P_NoPolice,
P.`PoliceNum`     AS P_PoliceNum,
P.`FKStatusPolice`   AS P_FKStatusPolice,
CL.`DescCourtFR`    AS CL_DescCourtFR,
CL.`DescCourtEN`    AS CL_DescCourtEN,
SP.`NomCourtFR`    AS SP_NomCourtFR,
SP.`NomCourtEN`    AS SP_NomCourtEN,
G.DescCourtFR AS G_DescCourteFR,
G.DescCourtEN AS G_DescCourteEN,
P.`DateEcheance`  AS P_DateEcheance,
P.`PrimeTotal`     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
P.`CommissionMontant` AS P_CommissionMontant,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
P.`PrimeAnnuel`    AS P_PrimeAnnuel,
ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)     AS CommissionMontantAnnuel,
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,
IFNULL(C.Rue, '') AS Rue,
IFNULL(C.App, '') AS App,
IFNULL(C.Ville,'') AS Ville,
IFNULL(C.CodePostal,'') AS CodePostal,
IFNULL(C.Province, '') AS Province,
CI.NomMoyenFR AS CI_NomAssureur,IFNULL(C.Telephone, '') AS TelR,
IFNULL(C.TelTrav, '') AS TelT,
IFNULL(C.TelCell, '') AS TelA")

            ' Lists the same aliases in the same order as SelectColumns: money columns are summed
            ' with the same formulas, and every other column is an empty string so the footer
            ' lines up column by column.
            dico.Add("FooterSum", "'' AS P_FKFicheClient,
'' AS C_NomComplet,
'' AS C_NomCompletInvert,
'' AS M_CodeFR,
'' AS P_NoPolice,
'' AS P_PoliceNum,
'' AS P_FKStatusPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS SP_NomCourtFR,
'' AS SP_NomCourtEN,
'' AS G_DescCourteFR,
'' AS G_DescCourteEN,
'' AS P_DateEcheance, SUM(P.`PrimeTotal`) AS P_PrimeTotal,
'' AS P_CommissionPourcent, SUM(P.`CommissionMontant`) AS P_CommissionMontant,
'' AS P_FKEmployer,
'' AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel,
SUM(ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,
SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel,
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
'' AS Adress,
'' AS Rue,
'' AS App,
'' AS Ville,
'' AS CodePostal,
'' AS Province,
'' AS CI_NomAssureur,
'' AS TelR,
'' AS TelT,
'' AS TelA")

            ' Every name here also appears in ChampsTotalDispo, and the address and phone aliases
            ' from SelectColumns appear in neither list.
            dico.Add("ChampsVisibleDefault", "P_PoliceNum,SP_NomCourtFR,SP_NomCourtEN,P_FKFicheClient,M_CodeFR,CL_DescCourtFR,CL_DescCourtEN,P_NoPolice,C_NomComplet,P_DateEcheance,P_PrimeTotal,P_CommissionPourcent,P_CommissionMontant,P_FKEmployer,P_PrimeAnnuel,CommissionMontantAnnuel,DP_CodeProducteur,TaxeAnnuel,PrimeTaxeAnnuel,CI_NomAssureur")
            ' Adds P_FKStatusPolice, G_DescCourteFR and G_DescCourteEN to the default visible set.
            dico.Add("ChampsTotalDispo", "P_PoliceNum,P_FKStatusPolice,SP_NomCourtFR,SP_NomCourtEN,P_FKFicheClient,M_CodeFR,CL_DescCourtFR,CL_DescCourtEN,P_NoPolice,C_NomComplet,P_DateEcheance,P_PrimeTotal,P_CommissionPourcent,P_CommissionMontant,P_FKEmployer,P_PrimeAnnuel,CommissionMontantAnnuel,DP_CodeProducteur,TaxeAnnuel,PrimeTaxeAnnuel,CI_NomAssureur,G_DescCourteFR,G_DescCourteEN")

            ' Writes all four dictionary entries to the single PoliceEnVigueur row.
            G_DBConnection.Update("Rapports", dico, "Ident = 'PoliceEnVigueur'", False)

        End If

    End Sub

End Module
