' Adds invoice memo columns to Succursales, reconciliation flags to Operation, an error-message
' column to TacheAutomatique and interest and count columns to Versements. It also builds
' B2B2CTransfert from repeated B2B2C calls and registers the ConcilBankAssu report.
' Changement_1_13_24 runs the Maxime block before the David block. The Operation flags are derived
' from FKLstCommissionPaye twice: once in the SQL that adds them, and again in a guarded batch.
' The LstCommissionPaye.SetText values written afterwards pair each status with the same flags.
Partial Public Module Changement_1_13

    Private Sub Changement_1_13_24()
        ChangementMaxime_1_13_24()
        ChangementDavid_1_13_24()
    End Sub

    Private Sub ChangementDavid_1_13_24()
        ' Both memo columns are nullable and hold up to 1000 characters, one per invoice language.
        G_DBConnection.AddColumnToTable("Succursales", "MemoFR",
                                        "ALTER TABLE `Succursales` 
ADD COLUMN `MemoFR` VARCHAR(1000) CHARSET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Memo à afficher sur les factures de client FR' AFTER `NotesEN`, 
ADD COLUMN `MemoEN` VARCHAR(1000) CHARSET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Memo à afficher sur les factures de client EN' AFTER `MemoFR`;", True, "DATABASE()")
    End Sub

    Private Sub ChangementMaxime_1_13_24()
        ' The UPDATEs after the ALTER map status to flags: status 3 sets Concilier, status 2 sets
        ' ConcilErreur, and any other status keeps both at their default 0.
        G_DBConnection.AddColumnToTable("Operation", "ConcilErreur", "ALTER TABLE `Operation`
ADD COLUMN `ConcilErreur` TINYINT(1) DEFAULT 0 NULL ,
ADD COLUMN `Concilier` TINYINT(1) DEFAULT 0 NULL AFTER `ConcilErreur`,
ADD COLUMN `ConsilDesc` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Concilier`;
UPDATE Operation SET Concilier = TRUE WHERE `FKLstCommissionPaye` = 3;
UPDATE Operation SET ConcilErreur = TRUE WHERE `FKLstCommissionPaye` = 2;", True, "DATABASE()")

        ' Each CHANGE repeats the column's own name, so only the type and nullability change.
        G_DBConnection.AlterColumnToTable("B2B2C", "StartTime", "DATETIME", "ALTER TABLE `B2B2C`
  CHANGE `StartTime` `StartTime` DATETIME NULL,
  CHANGE `AnswerTime` `AnswerTime` DATETIME NULL;", False)

        ' The insert unions two groupings of B2B2C. The first takes calls with a nonempty
        ' CalledExtension sharing StartTime and CallerId; the second takes calls sharing a
        ' nonempty UniqueID. A group is kept only when it has more than one row, and it stores its
        ' latest times, its row count and its highest PKB2B2C. For example, three rows with
        ' UniqueID 'X' give one row with NbAppel 3.
        G_DBConnection.CreateTableWhitSql("B2B2CTransfert", "CREATE TABLE `B2B2CTransfert` (
  `PKB2B2CTransfert` int(11) NOT NULL AUTO_INCREMENT,
  `UniqueID` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `CallerID` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `StartTime` datetime DEFAULT NULL,
  `AnswerTime` datetime DEFAULT NULL,
  `NbAppel` smallint(4) DEFAULT NULL,
  `MaxPKB2B2C` int(11) DEFAULT NULL,
  PRIMARY KEY (`PKB2B2CTransfert`),
  KEY `CallerID` (`CallerID`,`StartTime`),
  KEY `UniqueID` (`UniqueID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;
INSERT INTO `B2B2CTransfert` (`UniqueID`,`CallerID`,`StartTime`,`AnswerTime`,`NbAppel`, MaxPKB2B2C)
(SELECT * FROM (SELECT B.UniqueID, B.CallerID, MAX(B.StartTime) AS StartTime, MAX(B.`AnswerTime`) AS LastCall, COUNT(*) AS NbAppel, MAX(B.PKB2B2C)
FROM B2B2C AS B
WHERE B.`CalledExtension` <> ''
GROUP BY StartTime, CallerId
HAVING NbAppel > 1
UNION
SELECT B.UniqueID, B.CallerID, MAX(B.StartTime) AS StartTime, MAX(B.AnswerTime),COUNT(*) AS NbCopy, MAX(B.PKB2B2C)
FROM B2B2C AS B
WHERE IFNULL(B.UniqueID,'') <> ''
GROUP BY UniqueID
HAVING NbCopy > 1) AS Ins);", "0", "DATABASE()")

        G_DBConnection.AddColumnToTable("TacheAutomatique", "MessageErreur", "ALTER TABLE `TacheAutomatique`   
ADD COLUMN `MessageErreur` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL;", True, "DATABASE()")

        ' MontantInteret is DECIMAL(5,2), so it holds at most 999.99. NbTransaction receives the
        ' count of VersementsDetails rows per Versements row. The inner join skips rows with no
        ' details, which keep NbTransaction NULL.
        G_DBConnection.AddColumnToTable("Versements", "MontantInteret", "ALTER TABLE `Versements` ADD COLUMN `MontantInteret` DECIMAL(5,2) DEFAULT 0.00 NULL  AFTER `TauxInterest`,
ADD COLUMN `NbTransaction` SMALLINT(4) NULL AFTER `MontantInteret`;
UPDATE Versements AS V
JOIN (SELECT COUNT(*) AS NbVersement, FKVersement
FROM VersementsDetails AS VD
GROUP BY FKVersement) AS VD
  ON VD.FKVersement = V.`PKVersements`
SET V.NbTransaction = VD.NbVersement;", True, "DATABASE()")

        ' Each statement excludes the rows it has already changed, so a second run alters nothing.
        ' The status 1 to 3 move comes last, after rows with a CommissionPaidDate get Concilier,
        ' so every row it moves already has Concilier set as status 3 expects.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET Concilier = TRUE WHERE `FKLstCommissionPaye` = 3 AND NOT Concilier;
UPDATE Operation SET ConcilErreur = TRUE WHERE `FKLstCommissionPaye` = 2 AND NOT ConcilErreur;
UPDATE Operation
SET Concilier = TRUE
WHERE CommissionPaidDate IS NOT NULL 
  AND NOT Concilier;
UPDATE Operation SET FKLstCommissionPaye = 3 WHERE CommissionPaidDate IS NOT NULL AND FKLstCommissionPaye = 1;")

        ' SetText holds the SQL SET fragment for each status. Status 1 clears both flags, status 2
        ' sets only ConcilErreur, as the backfill above does, and status 3 sets only Concilier.
        G_DBConnection.AddColumnToTable("LstCommissionPaye", "SetText", "ALTER TABLE `LstCommissionPaye`
  ADD COLUMN `SetText` VARCHAR(40) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Comptabilite`,
  CHARSET=utf8, COLLATE=utf8_unicode_ci;
UPDATE LstCommissionPaye SET SetText = 'ConcilErreur = FALSE, Concilier = FALSE' WHERE PKlstCommissionPaye = 1;
UPDATE LstCommissionPaye SET SetText = 'ConcilErreur = TRUE, Concilier = FALSE' WHERE PKlstCommissionPaye = 2;
UPDATE LstCommissionPaye SET SetText = 'ConcilErreur = FALSE, Concilier = TRUE' WHERE PKlstCommissionPaye = 3;", True, "DATABASE()")

        ' The report row carries no SelectColumns, Tables or Where text. Its filter fields name O
        ' columns such as FKSuccursale, DateEff, DateOp and FKCie, UI offers Date, DateEff and
        ' Assureur, and SpecialVisualize is ConcilBancaire.
        G_DBConnection.addRapport("ConcilBankAssu",
                             "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','ConcilBankAssu','Consiliation Assureur(nouveau)','Consiliation Assureur(New)','Consiliation Assureur(nouveau)','Consiliation Assureur(New)',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff,Assureur','ChampDateEffName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','ConcilBancaire','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-01-27 14:35:35');")
    End Sub
End Module
