' Upgrades the database schema and the report definitions stored in it. It adds aging queries that
' split client and supplier balances into 90, 60, 30 day and current buckets, and a
' communication-method lookup table with seed rows. It also revises the column and footer SQL of
' existing reports, re-codes sub-code 221, and adds columns and blank lookup rows. Every change
' goes through G_DBConnection or UpdateRapportTable, and each insert or data update is gated by a
' count or value check, so a second run leaves those rows alone. Report SQL is kept as text with
' {0} to {3} placeholders that are not filled in here, so their numbers must stay unchanged.
Imports BelmeRen.FonctionsProgramme
Partial Public Module Changement_1_11
#Region "ChangementZenmelia_1_11_15"
    Private Sub ChangementZenmelia_1_11_15()
        Dim sCmd As String

        ' Derived table GO for the aging report, with {1} as the reference date, {2} an extra
        ' condition and {3} the gestion key. The first branch takes unpaid operations
        ' (FKGLInvoicePay NULL, destination 0) as positive amounts. The second takes paid ones
        ' (source 0) negated. Each row puts its amount in at most one bucket column. With {1} as
        ' day D, an operation 45 days before D is older than D minus one month but not older than
        ' D minus two months, so it lands in 30Pos. Operations dated on or after D still count in
        ' Amount but in no bucket.
        Dim sSql = "(SELECT FKPourEntity, PourEntityName, Amount, DatePeriode,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 90Pos,
0 AS 90Neg,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0))  AS 60Pos,
0 AS 60Neg,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount,0)) AS 30Pos,
0 AS 30Neg,
(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount,0)) AS CurrentPos,
0 AS CurrentNeg
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
  ON GT.FKGLInvoice = GI.`PKGLInvoice`
JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.PKGLTransaction
  AND FKCodeDestination = 0
  AND `FKGLInvoicePay` IS NULL
WHERE GO.FKPourEntityType = 'Client' AND GI.FKGLGestion = {3} AND {2}
UNION ALL
SELECT FKPourEntity, PourEntityName, Amount * -1, DatePeriode,
0 AS 90Pos,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 90Neg,
0  AS 60Pos,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 60Neg,
0 AS 30Pos,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount * -1,0)) AS 30Neg,
0 AS CurrentPos,
(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount * -1,0)) AS CurrentNeg
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
  ON GT.FKGLInvoice = GI.`PKGLInvoice`
JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.PKGLTransaction
  AND FKCodeSource = 0
  AND `FKGLInvoicePay` IS NOT NULL
WHERE GO.FKPourEntityType = 'Client' AND GI.FKGLGestion = {3} AND {2}) AS GO"

        ' The text is passed with UpdateRapportCol.Tables as the target column, so only that part
        ' of the SommaireChrono definition is replaced; this call has no guard and rewrites the
        ' column on every run.
        UpdateRapportTable.UpdateTable("SommaireChrono", sSql, UpdateRapportCol.Tables)

        ' The supplier version is inserted only when no row with this Ident exists, so an existing
        ' definition is never overwritten by a rerun.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'SommChronFour';") = 0 Then
            ' Values are positional against this column list, so a column added here needs its
            ' value at the same place in the values part.
            sCmd = "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf
            ' SelectColumns sums each bucket per entity and leaves the Solde90, Solde60, Solde30
            ' and SoldeCurrent columns at zero; {0} supplies the Employe value.
            sCmd &= "values('0','SommChronFour','Sommaire chronologique des fournisseurs','Sommaire chronologique des fournisseurs','Sommaire chronologique des fournisseurs','Sommaire chronologique des fournisseurs',NULL,NULL,'{0} AS Employe,\r\n"
            sCmd &= "FKPourEntity,\r\nPourEntityName, \r\n"
            sCmd &= "SUM(Amount) AS Solde,\r\n"
            sCmd &= "SUM(90Pos) AS 90Pos,\r\n"
            sCmd &= "SUM(90Neg) AS 90Neg,\r\n"
            sCmd &= "0 AS Solde90,\r\n"
            sCmd &= "SUM(60Pos) AS 60Pos,\r\n"
            sCmd &= "SUM(60Neg) AS 60Neg,\r\n"
            sCmd &= "0 AS Solde60,\r\n"
            sCmd &= "SUM(30Pos) AS 30Pos,\r\n"
            sCmd &= "SUM(30Neg) AS 30Neg,\r\n"
            sCmd &= "0 AS Solde30,\r\n"
            sCmd &= "SUM(CurrentPos) AS CurrentPos,\r\n"
            sCmd &= "SUM(CurrentNeg) AS CurrentNeg,\r\n"
            sCmd &= "0 AS SoldeCurrent',"
            ' Same derived table as the client query above, with 'Fournisseur' as entity type;
            ' quotes are escaped with backslashes and line breaks written as \r\n because the
            ' whole query sits inside a MySQL string literal. After it come Where NULL and GroupBy
            ' 'GROUP BY FKPourEntity'.
            sCmd &= "'(SELECT FKPourEntity, PourEntityName, Amount, DatePeriode,\r\n(IF(GO.`DatePeriode` < ADDDATE(\'{1}\', INTERVAL -3 MONTH),Amount,0)) AS 90Pos,\r\n0 AS 90Neg,\r\n(IF(GO.`DatePeriode` < ADDDATE(\'{1}\', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE(\'{1}\', INTERVAL -3 MONTH),Amount,0))  AS 60Pos,\r\n0 AS 60Neg,\r\n(IF(GO.`DatePeriode` < ADDDATE(\'{1}\', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE(\'{1}\', INTERVAL -2 MONTH),Amount,0)) AS 30Pos,\r\n0 AS 30Neg,\r\n(IF(GO.`DatePeriode` < \'{1}\' AND GO.DatePeriode >= ADDDATE(\'{1}\', INTERVAL -1 MONTH),Amount,0)) AS CurrentPos,\r\n0 AS CurrentNeg\r\nFROM GLInvoice AS GI\r\nJOIN GLTransaction AS GT\r\n  ON GT.FKGLInvoice = GI.`PKGLInvoice`\r\nJOIN GLOperation AS GO\r\n  ON GO.`FKGLTransaction` = GT.PKGLTransaction\r\n  AND FKCodeDestination = 0\r\n  AND `FKGLInvoicePay` IS NULL\r\nWHERE GO.FKPourEntityType = \'Fournisseur\' AND GI.FKGLGestion = {3} AND {2}\r\nUNION ALL\r\nSELECT FKPourEntity, PourEntityName, Amount * -1, DatePeriode,\r\n0 AS 90Pos,\r\n(IF(GO.`DatePeriode` < ADDDATE(\'{1}\', INTERVAL -3 MONTH),Amount * -1,0)) AS 90Neg,\r\n0  AS 60Pos,\r\n(IF(GO.`DatePeriode` < ADDDATE(\'{1}\', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE(\'{1}\', INTERVAL -3 MONTH),Amount * -1,0)) AS 60Neg,\r\n0 AS 30Pos,\r\n(IF(GO.`DatePeriode` < ADDDATE(\'{1}\', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE(\'{1}\', INTERVAL -2 MONTH),Amount * -1,0)) AS 30Neg,\r\n0 AS CurrentPos,\r\n(IF(GO.`DatePeriode` < \'{1}\' AND GO.DatePeriode >= ADDDATE(\'{1}\', INTERVAL -1 MONTH),Amount * -1,0)) AS CurrentNeg\r\nFROM GLInvoice AS GI\r\nJOIN GLTransaction AS GT\r\n  ON GT.FKGLInvoice = GI.`PKGLInvoice`\r\nJOIN GLOperation AS GO\r\n  ON GO.`FKGLTransaction` = GT.PKGLTransaction\r\n  AND FKCodeSource = 0\r\n  AND `FKGLInvoicePay` IS NOT NULL\r\nWHERE GO.FKPourEntityType = \'Fournisseur\' AND GI.FKGLGestion = {3} AND {2}) AS GO',NULL,'GROUP BY FKPourEntity',NULL,NULL,"
            ' FooterSum reads its totals from GLCar for employee {0}; ChampDatePerName points at
            ' GO.DatePeriode, the alias used inside the derived table.
            sCmd &= "'SELECT `FKPourEntity`,`PourEntityName`,`Solde`,`Solde90`,`Solde60`,`Solde30`,`SoldeCurrent`, 0 AS NeeToBeBold\r\nFROM GLCar\r\nWHERE FKEmploye = {0}',NULL,NULL,'Date,DatePer','ChampDatePerName','Evroren',NULL,NULL,NULL,NULL,NULL,NULL,'GO.DatePeriode',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','CAR','0','Producteur',NULL,'1',NULL,NULL,NULL,NULL,NULL,'1','2015-09-30 11:06:03');"
            G_DBConnection.ExecuteNonQueryDistant(sCmd)
        End If


        ' Table, column and added-column steps each pass the name to check first, so they can be
        ' rerun after the objects exist.
        G_DBConnection.CreateTableWhitSql("ClientCommunicationList", "CREATE TABLE `ClientCommunicationList`(`PKClientCommunicationList` INT(11) NOT NULL AUTO_INCREMENT, `DescFR` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci, `DescEN` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci, PRIMARY KEY (`PKClientCommunicationList`));", "0", "DATABASE()")
        G_DBConnection.AddColumnToTable("FicheClient", "FKClientCommunicationList", "ALTER TABLE `FicheClient` ADD COLUMN `FKClientCommunicationList` INT(11) NULL AFTER `FKEmployerOuvertPar`;", True, "DATABASE()")
        ' Only DescCommFR is checked, and DescCommEN is added in the same ALTER statement, so the
        ' two columns are created together.
        G_DBConnection.AddColumnToTable("ClientCommunicationList", "DescCommFR", "ALTER TABLE `ClientCommunicationList` ADD COLUMN `DescCommFR` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `DescEN`, ADD COLUMN `DescCommEN` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `DescCommFR`;", True, "DATABASE()")


        ' The lookup is seeded only while it is empty, so rows edited later are never reset.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM ClientCommunicationList") = 0 Then
            ' AUTO_INCREMENT is dropped first because MySQL treats an explicit 0 in an
            ' auto-increment column as a request for the next value, and row 0 (all descriptions
            ' empty) must keep key 0.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `ClientCommunicationList` CHANGE `PKClientCommunicationList` `PKClientCommunicationList` INT(11) NOT NULL;")
            ' The six inserts are sent as one multi-statement command with fixed keys 0 to 5.
            G_DBConnection.ExecuteNonQueryDistant("insert into `ClientCommunicationList` (`PKClientCommunicationList`, `DescFR`, `DescEN`, `DescCommFR`, `DescCommEN`) values('0','','','','');
insert into `ClientCommunicationList` (`PKClientCommunicationList`, `DescFR`, `DescEN`, `DescCommFR`, `DescCommEN`) values('1','Courriel','eMail','Courriel','eMail');
insert into `ClientCommunicationList` (`PKClientCommunicationList`, `DescFR`, `DescEN`, `DescCommFR`, `DescCommEN`) values('2','Courrier','Mail','Courrier','Mail');
insert into `ClientCommunicationList` (`PKClientCommunicationList`, `DescFR`, `DescEN`, `DescCommFR`, `DescCommEN`) values('3','Téléphone résidentiel','Home phone','Téléphone','Phone');
insert into `ClientCommunicationList` (`PKClientCommunicationList`, `DescFR`, `DescEN`, `DescCommFR`, `DescCommEN`) values('4','Téléphone travail','Work phone','Sans frais','1-800');
insert into `ClientCommunicationList` (`PKClientCommunicationList`, `DescFR`, `DescEN`, `DescCommFR`, `DescCommEN`) values('5','Fax/cell','Fax/cell','Fax/cell','Fax/cell');")
        End If


        ' Detail columns for FicheEnVigueur, aggregated per group. TaxeAnnuel removes the
        ' annualized non-taxable part before applying the rate. With PrimeAnnuel 1200, NonTaxable
        ' 50, Periode 12 and TaxeTaux 9, it is (1200 - 50) * 9 / 100 = 103.5, and PrimeTaxeAnnuel
        ' is 1303.5. A Periode of 0 makes the MySQL division yield NULL, which SUM skips.
        sSql = " P.`FKFicheClient`   AS P_FKFicheClient,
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
 SUM(ROUND(P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0,2))     AS CommissionMontantAnnuel,
 SUM(ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS TaxeAnnuel,
 SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel"
        UpdateRapportTable.UpdateTable("FicheEnVigueur", sSql, UpdateRapportCol.SelectColumns)
        ' Footer row with the same aliases as the detail columns, so it lines up with them: text
        ' columns are blanked and only the sums are kept, using the same tax formula.
        sSql = " '' AS P_FKFicheClient,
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
 SUM(ROUND(P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0,2))     AS CommissionMontantAnnuel,
 SUM(ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS TaxeAnnuel,
 SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel"
        UpdateRapportTable.UpdateTable("FicheEnVigueur", sSql, UpdateRapportCol.FooterSum)

        ' Sub-code 221 is rewritten only while its French description differs, so a second run
        ' makes no change.
        If G_DBConnection.GetDataScalar("SELECT DescFR FROM LstCodeSousCodes WHERE PKCodeSousCode = 221") <> "Interet-Vrs" Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE `LstCodeSousCodes`
SET DescFR = 'Interet-Vrs', DescEN = 'Interet-Pmt', NotesEN = 'Charge-Interest Versement', NotesFR = 'Charge-Interest Versement', DescCourteFR = 'IntV', DescCourteEN = 'IntP',
DescMoyenFR = 'Interets Vrs', DescMoyenEN = 'interest Adjust', GroupeDescFR = 'Interet-Vrs', GroupeDescEN = 'Interet-Pmt', GroupForResultat = 4, GroupFacture = TRUE
WHERE PKCodeSousCode = 221;")
        End If

        ' The count only gates the update; once it runs, every operation with sub-code 221 gets
        ' Code 'DIV', whatever its previous code.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Operation WHERE FKCodeSOusCode = 221 and `Code` = 'J'") > 0 Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET `Code` = 'DIV' WHERE FKCodeSousCode = 221;")
        End If
        ' The sub-code list itself is re-coded separately, so its code matches the operations
        ' changed just above.
        If G_DBConnection.GetDataScalar("SELECT `Code` FROM LstCodeSousCodes WHERE PKCodeSousCode = 221;") <> "DIV" Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET `Code` = 'DIV' WHERE PKCodeSousCode = 221;")
        End If

        ' Makes Versements.Actif a nullable TINYINT(1) defaulting to 1, so new rows are active
        ' when no value is given.
        G_DBConnection.AlterColumnToTable("Versements", "Actif", "TINYINT(1)", "ALTER TABLE `Versements` CHANGE `Actif` `Actif` TINYINT(1) DEFAULT 1 NULL;", False)
    End Sub
#End Region

#Region "Changement_1_11_23"
    ''' <summary>
    ''' Runs the data and schema step before the stored-procedure step.
    ''' </summary>
    Private Sub Changement_1_11_23()
        ChangementZenmelia_1_11_23()
        ChangementStoredProc_1_11_23()
    End Sub
#End Region
#Region "ChangementZenmelia_1_11_23"

    Private Sub ChangementZenmelia_1_11_23()
        ' PDFEncryptFact defaults to 1, so licences that already exist get 1 when the column is
        ' added.
        G_DBConnection.AddColumnToTable("Licences", "PDFEncryptFact", "ALTER TABLE `Licences` ADD COLUMN `PDFEncryptFact` TINYINT(1) DEFAULT 1 NULL AFTER `DateAcquisition`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("eMail", "InfoAdditionnel", "ALTER TABLE `eMail` ADD COLUMN `InfoAdditionnel` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FKeMailType`;", True, "DATABASE()")

        ' Ajout du status et salutation vide
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstStatut WHERE `Code` = '-';") = 0 Then
            ' The dictionary maps column names to values for Insert, which adds one row with code
            ' '-' and empty descriptions.
            Dim Fields = New Dictionary(Of String, String)
            Fields.Add("Code", "-")
            Fields.Add("DescFR", "")
            Fields.Add("DescEN", "")
            G_DBConnection.Insert("LstStatut", Fields)
        End If

        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstSalutation WHERE `Code` = '-';") = 0 Then
            Dim Fields = New Dictionary(Of String, String)
            Fields.Add("Code", "-")
            Fields.Add("DescFR", "")
            Fields.Add("DescEN", "")
            G_DBConnection.Insert("LstSalutation", Fields)
        End If

        ' Footer sums for the encaiss report; each amount is multiplied by the sub-code's
        ' DebitCredit sign, and a NULL Honoraire counts as 0. For DebitCredit -1, MontantBrut 100,
        ' MontantTaxe 9, Honoraire NULL and FDMontant 2, the row adds -111 to MontantTotal and
        ' -109 to PrimeTx.
        Dim sSql = " '' AS FKCodeSousCode,
 '' AS FKClient,
 '' AS Client_Nom, 
 '' AS Client_NomInvert,
 '' AS Ci_NomCourtFR,
 '' AS Ci_NomCourtEN,
 '' AS NoIARD,
 '' AS FkPolice,
 '' AS NumOperation,
 '' AS Cl_DescCourtFR,
 '' AS Cl_DescCourtEN,
 '' RaisonDesc,
 '' DateOp,
 '' DateEff,
 SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal,
 SUM(LCSC.DebitCredit * (O.MontantBrut)) AS MontantBrut,
 SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe)) AS PrimeTx,
 SUM(LCSC.DebitCredit * IFNULL(O.Honoraire,0)) AS Hon,
 SUM(LCSC.DebitCredit * O.FDMontant) AS FD,
 '' AS Prod_Nom,
 '' AS LCSC_DescFR,
 '' AS LCSC_DescEN,
 '' AS MontantComiComp"
        ' Only the FooterSum column of the encaiss definition is replaced; its other columns stay
        ' as they are.
        UpdateRapportTable.UpdateTable("encaiss", sSql, UpdateRapportCol.FooterSum)
    End Sub
#End Region

End Module
