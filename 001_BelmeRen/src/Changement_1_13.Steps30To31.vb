' Schema and data upgrade steps 30 and 31 of version 1.13, kept as members of a module split
' across several files. Step 30 first gives the EmetteurGroupe table a nullable RapportIdent
' column. It then clones the existing emitter-slip report definitions in Rapports into three new
' report identities, whose stored SQL joins EmetteurGroupe and filters on that new column. Each
' insert is guarded by a count on its identity, so rerunning the step leaves rows that already
' exist alone. Step 31 only delegates to two other routines in a fixed order.
Imports System.Linq

Partial Public Module Changement_1_13

#Region "ver 13"

    ''' <summary>
    ''' Order matters here: the column is added before the report rows are created, because the
    ''' copied Where text filters on EG.RapportIdent and any report run from those rows needs the
    ''' column to exist.
    ''' </summary>
    Private Sub ChangementDavid_1_13_30()
        ' The column is declared NULL, so existing EmetteurGroupe rows take NULL and match none of
        ' the new reports' filters until their RapportIdent is set to one of the three identities.
        mEvroren.G_DBConnection.AddColumnToTable("EmetteurGroupe", "RapportIdent", "ALTER TABLE `EmetteurGroupe` ADD COLUMN `RapportIdent` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FKEmployer`;", True, "DATABASE()")

        ' A count below 1 means no row has this identity yet; once any row exists the block is
        ' skipped, so the copy only happens on runs where the identity is absent.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE ident='BorderoEmtChantier';", 1) < 1 Then
            ' INSERT ... SELECT writes one new row per source row whose ident contains
            ' bordereauEmetteur, so two matching source rows, say for two cabinets, yield two
            ' copies; with no match nothing is inserted and the guard fires again on the next run.
            ' Only identity, descriptions, Tables, Where and Updatedate differ from the source.
            ' The appended join uses alias P, which the copied Tables text must already define,
            ' and the doubled quotes store Where as the original condition followed by AND
            ' EG.RapportIdent='BorderoEmtChantier'. In MySQL, CONCAT on a NULL Tables or Where
            ' yields NULL.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` ( 
  `FKCabinet`, 
  `Ident`, 
  `DescFR`, 
  `DescEN`, 
  `DescTxtFR`, 
  `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
) 
SELECT 
  `FKCabinet`, 
  'BorderoEmtChantier' AS `Ident`, 
  'Bordereau émetteur Chantier' AS `DescFR`, 
  'Transmitter Slip (Chantier)' AS `DescEN`, 
  'Bordereau émetteur Chantier' AS `DescTxtFR`, 
  'Transmitter Slip (Chantier)' AS `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  CONCAT(`Tables`, '\r\nJOIN `EmetteurGroupe` AS EG ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)') AS `Tables`, 
  CONCAT(`Where`,' AND EG.RapportIdent=''BorderoEmtChantier''') AS `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  '2017-02-03' AS `Updatedate` 
FROM 
  `Rapports` 
WHERE ident LIKE '%bordereauEmetteur%'; ")
        End If

        ' Same cloning as above for the GCR identity; only the ident, the descriptions and the
        ' literal compared with EG.RapportIdent change, so an emitter group appears in this report
        ' only when its RapportIdent is BorderoEmtGCR.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE ident='BorderoEmtGCR';", 1) < 1 Then
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` ( 
  `FKCabinet`, 
  `Ident`, 
  `DescFR`, 
  `DescEN`, 
  `DescTxtFR`, 
  `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
) 
SELECT 
  `FKCabinet`, 
  'BorderoEmtGCR' AS `Ident`, 
  'Bordereau émetteur GCR' AS `DescFR`, 
  'Transmitter Slip (GCR)' AS `DescEN`, 
  'Bordereau émetteur GCR' AS `DescTxtFR`, 
  'Transmitter Slip (GCR)' AS `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  CONCAT(`Tables`, '\r\nJOIN `EmetteurGroupe` AS EG ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)') AS `Tables`, 
  CONCAT(`Where`,' AND EG.RapportIdent=''BorderoEmtGCR''') AS `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  '2017-02-03' AS `Updatedate` 
FROM 
  `Rapports` 
WHERE ident LIKE '%bordereauEmetteur%'; ")
        End If

        ' Third clone, for the combined commercial identity; the literal in the guard, the Ident
        ' column and the appended Where filter must stay identical, otherwise the guard would not
        ' see the inserted row and each run would add another copy.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE ident='BorderoEmtCombineCom';", 1) < 1 Then
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` ( 
  `FKCabinet`, 
  `Ident`, 
  `DescFR`, 
  `DescEN`, 
  `DescTxtFR`, 
  `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
) 
SELECT 
  `FKCabinet`, 
  'BorderoEmtCombineCom' AS `Ident`, 
  'Bordereau émetteur Combinée Commercial' AS `DescFR`, 
  'Transmitter Slip (Combinée Commercial)' AS `DescEN`, 
  'Bordereau émetteur Combinée Commercial' AS `DescTxtFR`, 
  'Transmitter Slip (Combinée Commercial)' AS `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  CONCAT(`Tables`, '\r\nJOIN `EmetteurGroupe` AS EG ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)') AS `Tables`, 
  CONCAT(`Where`,' AND EG.RapportIdent=''BorderoEmtCombineCom''') AS `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  '2017-02-03' AS `Updatedate` 
FROM 
  `Rapports` 
WHERE ident LIKE '%bordereauEmetteur%'; ")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Step 31 has no work of its own; it runs the two routines in sequence, and an exception
    ''' raised by the first propagates out before the second runs.
    ''' </summary>
    Private Sub Changement_1_13_31()
        ChangementZenmelia_1_13_31()
        ChangementIxmelix_1_13_31()
    End Sub

End Module
