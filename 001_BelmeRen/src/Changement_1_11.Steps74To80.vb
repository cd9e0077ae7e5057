' Applies schema and report-definition changes to the MySQL database behind
' mEvroren.G_DBConnection, all through that one shared connection. The methods create tables, add
' columns, insert rows that are guarded by a count or state check, and rewrite stored report SQL
' fragments with UpdateRapportTable.UpdateTable (report ident, text, target column). Order matters
' between the two numbered steps: ChangementZenmelia_1_11_74 inserts the PlacementAppel report,
' and ChangementIxmelix_1_11_80 later overwrites that report's descriptions. Changement_1_11_80
' runs ChangementMaxime_1_11_80 and then ChangementIxmelix_1_11_80.
Imports System.Data.SqlServerCe
Imports MySql.Data.MySqlClient
Imports ExcelLibrary.SpreadSheet
Imports System.Text.RegularExpressions
Imports System.Xml
Imports BelmeRen.FonctionG
Imports BelmeRen.FonctionCondition
Imports System.Data.Common
Imports Renci.SshNet
Imports System.Security.Cryptography
Imports BelmeRen.IniFile

Partial Public Module Changement_1_11

    ''' <summary>
    ''' Runs its changes top to bottom on the shared connection: a new table, a guarded state
    ''' change, report column rewrites, two guarded inserts, new columns and tables, and then SELECT
    ''' and footer rewrites for several reports.
    ''' </summary>
    Private Sub ChangementZenmelia_1_11_74()
        ' UserDate gets an auto-increment key and a nullable FKEmployer and LastDate, stored as
        ' InnoDB with a utf8 unicode collation; the table name, "0" and the DATABASE() schema
        ' expression are passed along with the statement.
        mEvroren.G_DBConnection.CreateTableWhitSql("UserDate", "CREATE TABLE `UserDate`(`PKUserDate` INT(11) NOT NULL AUTO_INCREMENT, `FKEmployer` INT(11), `LastDate` DATE, PRIMARY KEY (`PKUserDate`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' The check reads row 1 only, but the update sets both rows 1 and 7 to ChangeState 6; if
        ' row 1 is already non-zero, row 7 is left as it is.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT ChangeState FROM LstCodeSousCodes WHERE PKCodeSousCode = 1") = 0 Then
            mEvroren.G_DBConnection.Update("LstCodeSousCodes", New Dictionary(Of String, String) From {{"ChangeState", "6"}}, "PKCodeSousCode IN (1,7)", False)
        End If

        ' On rajoute la fkCie pour traiter la duplication sur la BoitedeDiscussion sans la charge de traitement qui pourrait être placer sur FPoint
        UpdateRapportTable.UpdateTable("payable_producteur", "O.FKCie", UpdateRapportCol.ChampFKCIeName)
        UpdateRapportTable.UpdateTable("payable_producteur_actuel", "O.FKCie", UpdateRapportCol.ChampFKCIeName)
        UpdateRapportTable.UpdateTable("payable_producteur_Agence", "O.FKCie", UpdateRapportCol.ChampFKCIeName)
        UpdateRapportTable.UpdateTable("payable_producteur_Direct", "O.FKCie", UpdateRapportCol.ChampFKCIeName)
        UpdateRapportTable.UpdateTable("payable_sous-agents", "O.FKCie", UpdateRapportCol.ChampFKCIeName)


        ' Ajout de la nouvelle ligne B2B2C
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TachesSousType WHERE CodeType = 'B2B2C'") = 0 Then
            ' The count guard on CodeType 'B2B2C' keeps a rerun from adding a second sub-type row;
            ' all values, including FkType 4, are passed as strings in the dictionary.
            Dim dico As New Dictionary(Of String, String)
            dico.Add("NomSousTypeFR", "Appel enregistré")
            dico.Add("NomSousTypeEN", "Recorded call")
            dico.Add("FkType", "4")
            dico.Add("CodeType", "B2B2C")
            mEvroren.G_DBConnection.Insert("TachesSousType", dico)
        End If

        ' Ajout du rapport PlacementAppel
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'PlacementAppel'") = 0 Then
            ' The SQL text keeps MySQL backslash escapes (\' and \r\n) inside its literals. The
            ' English descriptions are left blank here and filled in by ChangementIxmelix_1_11_80.
            ' A call counts as outgoing when Calling equals CalledExtension or Called, and
            ' Numereau then shows the other party. A login session with no LogFermeture covers
            ' calls until midnight at the end of its opening day. For example, a session opened at
            ' 09:00 and never closed covers calls until 00:00 the next day. The employee is
            ' B2.FKEmployer when set; otherwise it is the one logged on that extension. The user
            ' filter uses the same expression.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','PlacementAppel','Liste des appels placée et non placée',' ','Liste des appels placée et non placé',NULL,NULL,NULL,'DISTINCT TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')),\' \',TRIM(IFNULL(E.`Nom`,\'\')))) AS NomEmployer, \r\nB2.`StartTime`, \r\nB2.`EndTime`,\r\nB2.`UniqueID`, \r\nIF(B2.Calling = B2.CalledExtension OR Calling = Called, \'Sortant\', \'Entrant\') AS TypeDappel, \r\nIF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau, \r\nIF(Calling = B2.CalledExtension, \'\',CallerID) AS CallerID,\r\nB2.FKFicheClient,\r\nB2.FKPolice,\r\nTRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,\'\')),\' \',TRIM(IFNULL(ET.`Nom`,\'\')))) AS NomEmployerTransfere','B2B2C AS B2\r\nLEFT JOIN EmployerLog AS EL\r\n  ON EL.`B2B2CPoste` = B2.`CalledExtension`\r\n  AND B2.`StartTime` BETWEEN EL.`LogOuverture` AND IFNULL(EL.`LogFermeture`,DATE_FORMAT(ADDDATE(EL.`LogOuverture`, 1),\'%Y-%m-%d 00:00:00\'))\r\nLEFT JOIN Employers AS E\r\n  ON E.`PKEmployer` = IFNULL(B2.FKEmployer, EL.`FKEmploye`)\r\nLEFT JOIN Employers AS ET\r\n  ON ET.`PKEmployer` = B2.`FKEmployerTransferer`','Type = \'CDR\'',NULL,NULL,'ORDER BY B2.StartTime, B2.UniqueID',NULL,NULL,NULL,'Date,DateEff,User','ChampDateEffName','User',NULL,NULL,NULL,'B2.StartTime',NULL,NULL,NULL,NULL,'IFNULL(B2.FKEmployer, EL.`FKEmploye`)',NULL,NULL,NULL,NULL,NULL,NULL,'1','B2B2C','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-02-23 14:33:45');")
        End If

        ' Ref is the Reference text before the first "\ Commentaire" marker (the doubled backslash
        ' reaches MySQL as one backslash inside the literal), trimmed; for example, "Frais\
        ' Commentaire: x" has the backslash at position 6, so Ref is SUBSTRING(1,5), which gives
        ' "Frais". Without the marker, Ref is the whole trimmed Reference and Commentaire starts
        ' past the end, so it is empty. Ordre is the matched adjustment key, or 0 when no
        ' RefAjustement description matches. NeeToBeBold is false on detail rows.
        UpdateRapportTable.UpdateTable("AjustGroupe", "O.FKClient, 
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ', TRIM(IFNULL(C.Nom,'')))) AS NomClient,
O.FKPolice,
IFNULL(RA.`PKRefAjustement`,0) AS Ordre,
TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) AS Ref, 
TRIM(REPLACE(TRIM(SUBSTRING(O.`Reference`,IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)+1))),'\\ Commentaire:','')) AS Commentaire,
O.`MontantBrut`, 
O.`MontantTaxe`, 
O.Honoraire, 
O.`FDMontant`, 
(1=0) AS NeeToBeBold", UpdateRapportCol.SelectColumns)

        ' Three UNION ALL branches share the same column layout and the same {0} filter: detail
        ' rows with Ordre equal to the key, one bold total row per Ordre at key+0.5 (FKPolice
        ' holds COUNT(*) and the amounts are summed), and one empty spacer row at key+0.75. For
        ' example, adjustments with key 3 give details at 3, a total at 3.5 and a blank at 3.75,
        ' ahead of key 4, so ordering by Ordre puts each group's total and then a blank line after
        ' it. References that match no description all fall into group 0.
        UpdateRapportTable.UpdateTable("AjustGroupe", "Operation AS O
LEFT JOIN `RefAjustement` AS RA
 ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))
 OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))
JOIN FicheClient AS FC
  ON FC.PKFicheClient = O.FKClient
LEFT JOIN Clients AS C
  ON C.PKClient = FC.FKClient
JOIN Operation AS OO
  ON OO.PkOperation = O.`NumOperation`
WHERE OO.`Code` = 'J' AND OO.`SousCode` = '*'
AND {0}
UNION ALL
SELECT NULL AS FKClient, 
'' AS NomClient,
COUNT(*) AS FKPolice,
IFNULL(RA.`PKRefAjustement`,0) +0.5 AS Ordre,
'Total: ' AS Ref, 
'' AS Commentaire,
SUM(O.`MontantBrut`), 
SUM(O.`MontantTaxe`), 
SUM(O.Honoraire), 
SUM(O.`FDMontant`), 
(1=1) AS NeeToBeBold
FROM Operation AS O
LEFT JOIN `RefAjustement` AS RA
 ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))
 OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))
JOIN Operation AS OO
  ON OO.PkOperation = O.`NumOperation`
WHERE OO.`Code` = 'J' AND OO.`SousCode` = '*'
AND {0}
GROUP BY Ordre
UNION ALL
SELECT NULL AS FKClient, 
'' AS NomClient,
NULL AS FKPolice,
IFNULL(RA.`PKRefAjustement`,0) +0.75 AS Ordre,
'' AS Ref, 
'' AS Commentaire,
NULL, 
NULL, 
NULL, 
NULL, 
(1=0) AS NeeToBeBold
FROM Operation AS O
LEFT JOIN `RefAjustement` AS RA
 ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))
 OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))
JOIN Operation AS OO
  ON OO.PkOperation = O.`NumOperation`
WHERE OO.`Code` = 'J' AND OO.`SousCode` = '*'
AND {0}
GROUP BY Ordre", UpdateRapportCol.Tables)

        ' TransferedTo is nullable, so existing CieDetails rows get NULL; the column is placed
        ' after CodeAgent, which must already exist.
        mEvroren.G_DBConnection.AddColumnToTable("CieDetails", "TransferedTo", "ALTER TABLE `CieDetails` ADD COLUMN `TransferedTo` INT(11) NULL AFTER `CodeAgent`;", True, "DATABASE()")
        ' Each row links a policy and client file to an old and a new CieDetails row, together
        ' with the employer. UpdateDate is stamped when the row is inserted. RevertedDate starts
        ' as NULL and takes the current time through MySQL's ON UPDATE on any later update of the
        ' row, not only when Reverted changes.
        mEvroren.G_DBConnection.CreateTableWhitSql("CieDetailsMerge", "CREATE TABLE `CieDetailsMerge`(  
  `PKCieDetailsMerge` INT(11) NOT NULL AUTO_INCREMENT,
  `FKFicheClient` INT(11) NOT NULL,
  `FKPolice` INT(11) NOT NULL,
  `FKCieDetailOld` INT(11) NOT NULL,
  `FKCieDetailNew` INT(11) NOT NULL,
  `FKEmployer` INT(11) NOT NULL,
  `Reverted` TINYINT(1) DEFAULT 0,
  `UpdateDate` TIMESTAMP NULL DEFAULT CURRENT_TIMESTAMP,
  `RevertedDate` TIMESTAMP NULL ON UPDATE CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKCieDetailsMerge`));", "0", "DATABASE()")

        ' With DEFAULT 1, positions that already exist read as active once the column is added.
        mEvroren.G_DBConnection.AddColumnToTable("B2B2CPoste", "Actif", "ALTER TABLE `B2B2CPoste` ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL AFTER `FKEmployer`;", True, "DATABASE()")
        ' The hyphenated column name needs backticks in SQL; DEFAULT 0 means no administrator row
        ' has the new right until it is set.
        mEvroren.G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--B2B2CPoste", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--B2B2CPoste` TINYINT(1) DEFAULT 0  NULL AFTER `D_Gestion--ChangeRelIndividu`;", True, "DATABASE()")

        ' Rows are aggregated per client file: the latest due date, and summed premiums and
        ' commissions. CommissionMontantAnnuel uses the stored CommissionMontant when CI.HisCime
        ' is true, and otherwise PrimeAnnuel*pct/100 rounded to cents; for example, 1200 at 12.5
        ' gives 150.00. TaxeAnnuel removes the annualized non-taxable part before the rate is
        ' applied: PrimeAnnuel 1200, NonTaxable 100 and Periode 12 give 100, and (1200-100)*9/100
        ' gives 99.00, so PrimeTaxeAnnuel is 1299.00. Under MySQL's default mode a Periode of 0
        ' divides to NULL, and SUM skips that row.
        UpdateRapportTable.UpdateTable("FicheEnVigueur", "P.`FKFicheClient`   AS P_FKFicheClient,
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,
M.`CodeFR`       AS M_CodeFR, 
CL.`DescCourtFR`    AS CL_DescCourtFR,
CL.`DescCourtEN`    AS CL_DescCourtEN,
SP.`NomCourtFR`    AS SP_NomCourtFR,
SP.`NomCourtEN`    AS SP_NomCourtEN, 
DateDlk(MAX(P.`DateEcheance`),0) AS P_DateEcheance,
MAX(P.`DateEcheance`) AS P_DateEcheanceDate,
SUM(P.`PrimeTotal`)     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
SUM(P.`CommissionMontant`) AS P_CommissionMontant,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`)    AS P_PrimeAnnuel,
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND(P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0,2)))     AS CommissionMontantAnnuel,
SUM(ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS TaxeAnnuel,
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel", UpdateRapportCol.SelectColumns)
        ' The footer repeats the 19 select aliases in the same order, with '' in the columns that
        ' are not summed, so each total sits under its own column; the summed expressions are the
        ' same as in the select, so the footer matches the sum of the shown rows.
        UpdateRapportTable.UpdateTable("FicheEnVigueur", "'' AS P_FKFicheClient,
'' AS C_NomComplet,
'' AS C_NomCompletInvert,
'' AS M_CodeFR, 
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS SP_NomCourtFR,
''  AS SP_NomCourtEN, 
'' AS P_DateEcheance,
'' AS P_DateEcheanceDate,
SUM(P.`PrimeTotal`)     AS P_PrimeTotal,
'' AS P_CommissionPourcent,
SUM(P.`CommissionMontant`) AS P_CommissionMontant,
'' AS P_FKEmployer,
'' AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`)    AS P_PrimeAnnuel,
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND(P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0,2))) AS CommissionMontantAnnuel,
SUM(ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS TaxeAnnuel,
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel", UpdateRapportCol.FooterSum)

        ' This report has one row per policy with no aggregation, using the same commission and
        ' tax formulas as FicheEnVigueur but applied to each row. Adress joins the five address
        ' parts with ", " and turns NULL parts into '', so the separators stay; for example, a
        ' NULL App gives "12 Rue X, , Laval, H7A, QC".
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "P.`FKFicheClient`   AS P_FKFicheClient,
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
IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,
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
IFNULL(C.TelCell, '') AS TelA", UpdateRapportCol.SelectColumns)
        ' There is one placeholder or sum for each of the 33 select aliases, in the same order;
        ' only PrimeTotal, CommissionMontant, PrimeAnnuel and the three annual figures are
        ' totalled.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "'' AS P_FKFicheClient,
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
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel,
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
'' AS TelA", UpdateRapportCol.FooterSum)

        ' This follows PoliceEnVigueur's layout without the two G_ columns and adds P_RefTexte at
        ' the end.
        UpdateRapportTable.UpdateTable("PoliceAvecSource", "P.`FKFicheClient`   AS P_FKFicheClient,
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
P.`DateEcheance`  AS P_DateEcheance,
P.`PrimeTotal`     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
P.`CommissionMontant` AS P_CommissionMontant,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
P.`PrimeAnnuel`    AS P_PrimeAnnuel,
IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,
IFNULL(C.Rue, '') AS Rue,
IFNULL(C.App, '') AS App,
IFNULL(C.Ville,'') AS Ville,
IFNULL(C.CodePostal,'') AS CodePostal,
IFNULL(C.Province, '') AS Province,
CI.NomMoyenFR AS CI_NomAssureur,
IFNULL(C.Telephone, '') AS TelR,
IFNULL(C.TelTrav, '') AS TelT,
IFNULL(C.TelCell, '') AS TelA,
P.RefTexte AS P_RefTexte", UpdateRapportCol.SelectColumns)
        ' The footer keeps the same 32-column order as the select above, including the trailing
        ' P_RefTexte placeholder, so any column added to one list must be added to the other at
        ' the same position.
        UpdateRapportTable.UpdateTable("PoliceAvecSource", "'' AS P_FKFicheClient,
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
'' AS P_DateEcheance,
SUM(P.`PrimeTotal`) AS P_PrimeTotal,
'' AS P_CommissionPourcent,
SUM(P.`CommissionMontant`) AS P_CommissionMontant,
'' AS P_FKEmployer,
'' AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel,
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel,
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
'' AS TelA,
'' AS P_RefTexte", UpdateRapportCol.FooterSum)

        ' Only SelectColumns is rewritten here, so the aliases p, c, cd, m, lsp and e must already
        ' be defined by this report's stored Tables text. These columns carry no AS aliases, so
        ' MySQL names each result column after the bare field name.
        UpdateRapportTable.UpdateTable("client_police_vigueur", "p.Policenum, 
c.DescCourtFR, 
c.DescCourtEN, 
cd.NomCourtFR, 
cd.NomCourtEN, 
m.CodeFR, 
m.CodeEN, 
p.NoPolice, 
lsp.NomCourtFR, 
lsp.NomCourtEN, 
p.DateEcheance, 
p.PrimeAnnuel, 
p.CommissionPourcent, 
p.CommissionMontant, 
e.CodeUtil", UpdateRapportCol.SelectColumns)

    End Sub

#Region "Changement 1-11"

    ''' <summary>
    ''' The Zenmelia step runs before the Ixmelix one.
    ''' </summary>
    Private Sub Changement_1_11_80()

        ' ChangementMaxime_1_11_80 is called first and ChangementIxmelix_1_11_80 second; both are
        ' private to this module.
        ChangementMaxime_1_11_80()
        ChangementIxmelix_1_11_80()

    End Sub

    ''' <summary>
    ''' Sets the PlacementAppel report texts in both languages and then adds two display-preference
    ''' columns.
    ''' </summary>
    Private Sub ChangementIxmelix_1_11_80()

        ' This rewrites the descriptions of the report inserted by ChangementZenmelia_1_11_74, so
        ' that insert must already have run.
        UpdateRapportTable.UpdateTable("PlacementAppel", "Liste des appels placés et non placés", UpdateRapportCol.DescFR)
        ' The FR short description and the FR text description are given the same wording; the
        ' next two lines do the same for EN.
        UpdateRapportTable.UpdateTable("PlacementAppel", "Liste des appels placés et non placés", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("PlacementAppel", "List of calls placed and unplaced", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("PlacementAppel", "List of calls placed and unplaced", UpdateRapportCol.DescTxtEN)

        ' One ALTER adds both BIT(1) columns with default b'0', the second placed after the first,
        ' so their order within the statement matters; only the first column's name is passed as
        ' the existence check, and ShortCutFicheClientDisplayTache must already exist.
        mEvroren.G_DBConnection.AddColumnToTable("EmployesPreference", "ShortCutFicheClientDisplayActiviter", "ALTER TABLE `EmployesPreference` ADD COLUMN `ShortCutFicheClientDisplayActiviter` BIT(1) DEFAULT b'0'  NULL AFTER `ShortCutFicheClientDisplayTache`, ADD COLUMN `ShortCutFicheClientDisplayListeLog` BIT(1) DEFAULT b'0'  NULL AFTER `ShortCutFicheClientDisplayActiviter`;", True, "DATABASE()")
    End Sub

#End Region


End Module
