' Applies two sets of database migration steps, 1.10.93 and 1.10.97, through the shared
' G_DBConnection and UpdateRapportTable. The 1.10.93 step rewrites the stored 'Activite' report
' query when its text differs, creates and seeds a pay-frequency lookup table, and reshapes
' GLOperation. The 1.10.97 step runs its Zenmelia part and then its Ixmelix part. The steps depend
' on order: the 1.10.97 FKGLPayeType column on GLEmployer is typed INT(11) to match
' GLPayeType.PKGLPayeType, which 1.10.93 creates. The new FicheClientOpenLog indexes cover columns
' that the 'Activite' query filters and reads.
Partial Public Module Changement_1_10


#Region "Version 1.10.93"
    ''' <summary>
    ''' Runs four steps in this order: sync the Activite report text, create and seed GLPayeType,
    ''' drop a GLOperation column, then add the GLOperation consolidation columns. None of the later
    ''' steps reads what an earlier one wrote.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_93()
        ' The stored text is compared as an exact string with the literal below, and the update
        ' runs only when they differ, so a rerun after a successful write does nothing. Any
        ' difference, even in whitespace or line endings, counts as a mismatch and rewrites the
        ' row. The text starts with "(" and ends with a join, so it is a FROM fragment rather than
        ' a full query. It is a UNION of nine sources: Taches, FicheClientOpenLog, NoteAttentions,
        ' FilesSansPapier, AutoProp, Recu, HabiProp, LogUsers and Operation. {0} follows each
        ' employer column, so one substituted condition filters every branch.
        If G_DBConnection.GetDataScalar("SELECT `Tables` FROM Rapports WHERE Ident = 'Activite'") <> "(/* Tache */
	SELECT 'Taches' AS Source, m.FKFicheClient, CAST(m.FKPolice AS SIGNED INTEGER) AS 'FKPolice', m.DatePour AS DateEff, m.DateHeureCreation AS DateOp, DATE_FORMAT(m.DateHeureCreation,'%T') AS TimeOp, CONCAT(ms.NomTypeFR, ' - ', st.NomSousTypeFR , IFNULL(CONCAT(' - ', m.FkConcernat),'')) AS Sujet, REPLACE(REPLACE(REPLACE(m.Contenu, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, ArchiveTache <= 0 AS Actif, e.PkEmployer AS EmployerID
	FROM Taches AS m LEFT JOIN FicheClient AS f ON f.PKFicheClient = m.FKFicheClient 
	LEFT JOIN Clients AS c 
	  ON c.PKClient = f.FKClient 
	LEFT JOIN TachesType AS ms 
	  ON ms.PkType = m.FkType 
	LEFT JOIN TachesSousType AS st 
	  ON st.PkSousType = m.FkSousType 
	LEFT JOIN Employers AS e 
	  ON e.PkEmployer = m.FkEmployerDeQui 
	LEFT JOIN TachesAQui AS ma 
	  ON ma.FkTache = m.PkTache 
	LEFT JOIN TachesPriorite AS tp 
	  ON tp.PKPriorite = m.FKPriorite 
	LEFT JOIN Polices P 
	  ON P.FKFicheClient = m.FKFicheClient 
	  AND P.PoliceNum = m.FKPolice 
	LEFT JOIN Classes C 
	  ON C.PKClasse = P.FKClasse
	WHERE ((ArchiveTache >= 0 AND CodeType <> 'log') 
	  OR (CodeType = 'log' AND ArchiveTache >= 0)) 
	  AND e.PkEmployer {0}
	UNION  
	/* Ouverture fiche client */  
	SELECT 'OuvertureFC' AS Source, FkFicheClientID AS FKFicheClient, 0 AS FKPolice, `FicheClientOpenLog`.`Date` AS DateEff,`FicheClientOpenLog`.`Date` AS DateOp, DATE_FORMAT(`FicheClientOpenLog`.`Date`,'%T') AS TimeOp, 'Ouverture fiche client' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(Prenom, ' ', Nom, ' a ouvert la fiche client')), '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, -1 AS Actif, FKEmployerID AS EmployerID 
	FROM `FicheClientOpenLog` 
	LEFT JOIN Employers 
	  ON FKEmployerID = PKEmployer 
	WHERE FKEmployerID {0}
	UNION  
	/* Note Attention */
	SELECT 'NoteAttentions' AS Source, FKFicheClient, FKPolice AS FKPolice, DateCreation AS DateEff,DateCreation AS DateOp, DATE_FORMAT(DateCreation,'%T') AS TimeOp, IF(FKTypeNoteAttention = 0, 'Note', 'Attention') AS Sujet, REPLACE(REPLACE(REPLACE(Texte, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Actif, FKEmployer AS EmployerID 
	FROM NoteAttentions 
	WHERE FKEmployer {0}
	UNION  
	/* Scan */  
	SELECT  'FilesSansPapier' AS Source, FKFicheClient, CAST(FKPolice AS SIGNED INTEGER), Created AS DateEff, Created AS DateOp, DATE_FORMAT(Created,'%T') AS TimeOp,FileName AS Sujet, REPLACE(REPLACE(REPLACE(`Desc`, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Deleted = 0 AS Actif, Uploader AS EmployerID 
	FROM FilesSansPapier 
	WHERE Uploader {0}
	  AND Deleted = 0
	UNION  
	/* AutoProp */  
	SELECT 'Auto Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r',' '), '\n', ' '), '\t', ' ') AS Contenu,actif <> 'N' AS Actif, CreatedBy AS EmployerID 
	FROM AutoProp 
	WHERE CreatedBy {0}
	UNION  
	/* Impression de Recu */
	SELECT 'Reçu' AS Source, FKFicheClient AS FKFicheClient, 0 AS FKPolice, R.DateEffective AS DateEff, R.DateDemande AS DateOp, DATE_FORMAT(R.DateDemande,'%T') AS TimeOp, 'Demande de reçu' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(E.Prenom, ' ', E.Nom, ' à demandé le reçu ',R.FKNumOperation,' de ', FORMAT(R.Montant,2),'$' )), '\r',' '),'\n',' '),'\t', ' ') AS Texte, -1 AS Actif, R.FKEmployer AS EmployerID
	FROM Recu AS R
	LEFT JOIN Employers AS E
	  ON R.FKEmployer = E.PKEmployer
	WHERE R.FKEmployer {0}
	UNION
	/* HabiProp */
	SELECT 'Habi Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte,actif <> 'N' AS Actif, CreatedBy AS EmployerID
	FROM HabiProp
	WHERE CreatedBy {0}
	UNION
	/*LogEmployer*/
	SELECT 'Action de l''usagé' AS Source, FKFiche AS FKFicheClient, FKPolice AS NoPolice, TimeLog AS DateEff, TimeLog AS DateOp, DATE_FORMAT(TimeLog,'%T') AS TimeOp, DescFR AS Sujet, REPLACE(REPLACE(REPLACE(Description, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, 1 AS Actif, FKUser AS EmployerID
	FROM LogUsers
	JOIN LogType
	  ON LogUsers.FKType = LogType.PKLogType
	WHERE FKUser {0}
        UNION
	/* Operation */
        SELECT 'Operation' AS Source, O.FKClient AS FKFicheClient, CAST(O.FkPolice AS SIGNED INTEGER) AS FKPolice, `O`.`DateEff`, `O`.`DateOp`, DATE_FORMAT(O.DateOp,'%T') AS TimeOp,`LCS`.`DescFR` AS Sujet,CONCAT(CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) , ' - ', `O`.`NoIARD`, ' - ', `O`.`MontantBrut`+`O`.`MontantTaxe`+`O`.`Honoraire`+`O`.`FDMontant`, ' $') AS Texte, 1 AS Actif, O.PkUser AS EmployerID
	FROM `Operation` `O` 
	LEFT JOIN `Genres` `G` 
	  ON `O`.`FKGenre` = `G`.`PKGenre` 
	LEFT JOIN `Classes` `C` 
	  ON `O`.`FKClasse` = `C`.`PKClasse`
	LEFT JOIN `LstCodeSousCodes` `LCS` 
	  ON `O`.`Code` = `LCS`.`Code` 
	  AND `O`.`SousCode` = `LCS`.`SousCode`
	WHERE O.PkUser {0}
	GROUP BY `O`.`NumOperation`,`O`.`RenversementNumOper`,`O`.`NoIARD`, `O`.`FkPolice`,DateEff, `O`.`FKCodeSousCode`
	ORDER BY DateEff DESC
        ) AS `Data`
LEFT JOIN Employers E 
  ON E.PKEmployer = Data.EmployerID" Then
            ' Writes the same literal that was compared above, so the check and the stored value
            ' stay identical. By SQL UNION rules, the result columns take the first branch's names
            ' (Source … EmployerID). The AutoProp alias Contenu and the LogUsers alias NoPolice
            ' therefore still land in Texte and FKPolice. UNION, rather than UNION ALL, also drops
            ' fully duplicate rows. Each Texte has CR, LF and tab replaced with spaces, so every
            ' row stays on one line.
            G_DBConnection.Update("Rapports",
                                  New Dictionary(Of String, String)() From
                                  {
                                      {"Tables", "(/* Tache */
	SELECT 'Taches' AS Source, m.FKFicheClient, CAST(m.FKPolice AS SIGNED INTEGER) AS 'FKPolice', m.DatePour AS DateEff, m.DateHeureCreation AS DateOp, DATE_FORMAT(m.DateHeureCreation,'%T') AS TimeOp, CONCAT(ms.NomTypeFR, ' - ', st.NomSousTypeFR , IFNULL(CONCAT(' - ', m.FkConcernat),'')) AS Sujet, REPLACE(REPLACE(REPLACE(m.Contenu, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, ArchiveTache <= 0 AS Actif, e.PkEmployer AS EmployerID
	FROM Taches AS m LEFT JOIN FicheClient AS f ON f.PKFicheClient = m.FKFicheClient 
	LEFT JOIN Clients AS c 
	  ON c.PKClient = f.FKClient 
	LEFT JOIN TachesType AS ms 
	  ON ms.PkType = m.FkType 
	LEFT JOIN TachesSousType AS st 
	  ON st.PkSousType = m.FkSousType 
	LEFT JOIN Employers AS e 
	  ON e.PkEmployer = m.FkEmployerDeQui 
	LEFT JOIN TachesAQui AS ma 
	  ON ma.FkTache = m.PkTache 
	LEFT JOIN TachesPriorite AS tp 
	  ON tp.PKPriorite = m.FKPriorite 
	LEFT JOIN Polices P 
	  ON P.FKFicheClient = m.FKFicheClient 
	  AND P.PoliceNum = m.FKPolice 
	LEFT JOIN Classes C 
	  ON C.PKClasse = P.FKClasse
	WHERE ((ArchiveTache >= 0 AND CodeType <> 'log') 
	  OR (CodeType = 'log' AND ArchiveTache >= 0)) 
	  AND e.PkEmployer {0}
	UNION  
	/* Ouverture fiche client */  
	SELECT 'OuvertureFC' AS Source, FkFicheClientID AS FKFicheClient, 0 AS FKPolice, `FicheClientOpenLog`.`Date` AS DateEff,`FicheClientOpenLog`.`Date` AS DateOp, DATE_FORMAT(`FicheClientOpenLog`.`Date`,'%T') AS TimeOp, 'Ouverture fiche client' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(Prenom, ' ', Nom, ' a ouvert la fiche client')), '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, -1 AS Actif, FKEmployerID AS EmployerID 
	FROM `FicheClientOpenLog` 
	LEFT JOIN Employers 
	  ON FKEmployerID = PKEmployer 
	WHERE FKEmployerID {0}
	UNION  
	/* Note Attention */
	SELECT 'NoteAttentions' AS Source, FKFicheClient, FKPolice AS FKPolice, DateCreation AS DateEff,DateCreation AS DateOp, DATE_FORMAT(DateCreation,'%T') AS TimeOp, IF(FKTypeNoteAttention = 0, 'Note', 'Attention') AS Sujet, REPLACE(REPLACE(REPLACE(Texte, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Actif, FKEmployer AS EmployerID 
	FROM NoteAttentions 
	WHERE FKEmployer {0}
	UNION  
	/* Scan */  
	SELECT  'FilesSansPapier' AS Source, FKFicheClient, CAST(FKPolice AS SIGNED INTEGER), Created AS DateEff, Created AS DateOp, DATE_FORMAT(Created,'%T') AS TimeOp,FileName AS Sujet, REPLACE(REPLACE(REPLACE(`Desc`, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Deleted = 0 AS Actif, Uploader AS EmployerID 
	FROM FilesSansPapier 
	WHERE Uploader {0}
	  AND Deleted = 0
	UNION  
	/* AutoProp */  
	SELECT 'Auto Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r',' '), '\n', ' '), '\t', ' ') AS Contenu,actif <> 'N' AS Actif, CreatedBy AS EmployerID 
	FROM AutoProp 
	WHERE CreatedBy {0}
	UNION  
	/* Impression de Recu */
	SELECT 'Reçu' AS Source, FKFicheClient AS FKFicheClient, 0 AS FKPolice, R.DateEffective AS DateEff, R.DateDemande AS DateOp, DATE_FORMAT(R.DateDemande,'%T') AS TimeOp, 'Demande de reçu' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(E.Prenom, ' ', E.Nom, ' à demandé le reçu ',R.FKNumOperation,' de ', FORMAT(R.Montant,2),'$' )), '\r',' '),'\n',' '),'\t', ' ') AS Texte, -1 AS Actif, R.FKEmployer AS EmployerID
	FROM Recu AS R
	LEFT JOIN Employers AS E
	  ON R.FKEmployer = E.PKEmployer
	WHERE R.FKEmployer {0}
	UNION
	/* HabiProp */
	SELECT 'Habi Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte,actif <> 'N' AS Actif, CreatedBy AS EmployerID
	FROM HabiProp
	WHERE CreatedBy {0}
	UNION
	/*LogEmployer*/
	SELECT 'Action de l''usagé' AS Source, FKFiche AS FKFicheClient, FKPolice AS NoPolice, TimeLog AS DateEff, TimeLog AS DateOp, DATE_FORMAT(TimeLog,'%T') AS TimeOp, DescFR AS Sujet, REPLACE(REPLACE(REPLACE(Description, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, 1 AS Actif, FKUser AS EmployerID
	FROM LogUsers
	JOIN LogType
	  ON LogUsers.FKType = LogType.PKLogType
	WHERE FKUser {0}
        UNION
	/* Operation */
        SELECT 'Operation' AS Source, O.FKClient AS FKFicheClient, CAST(O.FkPolice AS SIGNED INTEGER) AS FKPolice, `O`.`DateEff`, `O`.`DateOp`, DATE_FORMAT(O.DateOp,'%T') AS TimeOp,`LCS`.`DescFR` AS Sujet,CONCAT(CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) , ' - ', `O`.`NoIARD`, ' - ', `O`.`MontantBrut`+`O`.`MontantTaxe`+`O`.`Honoraire`+`O`.`FDMontant`, ' $') AS Texte, 1 AS Actif, O.PkUser AS EmployerID
	FROM `Operation` `O` 
	LEFT JOIN `Genres` `G` 
	  ON `O`.`FKGenre` = `G`.`PKGenre` 
	LEFT JOIN `Classes` `C` 
	  ON `O`.`FKClasse` = `C`.`PKClasse`
	LEFT JOIN `LstCodeSousCodes` `LCS` 
	  ON `O`.`Code` = `LCS`.`Code` 
	  AND `O`.`SousCode` = `LCS`.`SousCode`
	WHERE O.PkUser {0}
	GROUP BY `O`.`NumOperation`,`O`.`RenversementNumOper`,`O`.`NoIARD`, `O`.`FkPolice`,DateEff, `O`.`FKCodeSousCode`
	ORDER BY DateEff DESC
        ) AS `Data`
LEFT JOIN Employers E 
  ON E.PKEmployer = Data.EmployerID"}
                                  },
                                  "Ident = 'Activite'",
                                  False)
        End If

        ' The insert gives only DescFR, so DescEN stays NULL for all five rows. On a freshly
        ' created table the auto-increment keys follow insert order: 1 is weekly (52 periods), 2
        ' is every two weeks (26), 3 is semi-monthly (24), 4 is monthly (12) and 5 is yearly (1).
        G_DBConnection.CreateTableWhitSql("GLPayeType", "CREATE TABLE `GLPayeType`(`PKGLPayeType` INT(11) NOT NULL AUTO_INCREMENT,`DescFR` VARCHAR(250),`DescEN` VARCHAR(250),PRIMARY KEY (`PKGLPayeType`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci; INSERT INTO GLPayeType(`DescFR`) VALUES ('Hebdomadaire (52 périodes de paie par année)'), ('Aux 2 semaine (26 périodes de paie par année)'), ('Bi-mensuel (24 périodes de paie par année)'), ('Mensuel (12 périodes de paie par année)'), ('Annuel (1 période de paie par année)');", "0", "DATABASE()")

        ' Passes the table and column names together with the ALTER statement that drops
        ' FKLstCommissionPaye from GLOperation.
        G_DBConnection.DropColumnFromTable("GLOperation",
                                           "FKLstCommissionPaye",
                                           "ALTER TABLE `GLOperation` DROP COLUMN `FKLstCommissionPaye`;")

        ' One ALTER adds both columns. The second clause places ConsolidatedDate AFTER
        ' HisConsolidated, which exists only because the first clause of the same statement has
        ' just added it. Only HisConsolidated is passed as the column name. HisConsolidated
        ' defaults to 0, so existing GLOperation rows start as not consolidated, and their
        ' ConsolidatedDate starts as NULL.
        G_DBConnection.AddColumnToTable("GLOperation",
                                        "HisConsolidated",
                                        "ALTER TABLE `GLOperation` ADD COLUMN `HisConsolidated` TINYINT(1) DEFAULT 0 NULL  COMMENT 'Si Consolide' AFTER `FKGLInvoicePay`, ADD COLUMN `ConsolidatedDate` DATE NULL  COMMENT 'Date De la ocnsolidation' AFTER `HisConsolidated`;")
    End Sub
#End Region

#Region "Version 1.10.97"
    ''' <summary>
    ''' The Zenmelia steps run before the Ixmelix steps.
    ''' </summary>
    Private Sub Changement_1_10_97()
        ChangementZenmelia_1_10_97()
        ' The Ixmelix part touches only FicheClientOpenLog indexes and the conciliationAPaye
        ' report. It reads nothing that the Zenmelia part writes.
        ChangementIxmelix_1_10_97()
    End Sub

    ''' <summary>
    ''' Adds two single-column indexes and replaces the WHERE part of one report.
    ''' </summary>
    Private Sub ChangementIxmelix_1_10_97()
        ' FKFicheClientID is the client column that the Activite query's FicheClientOpenLog branch
        ' returns as FKFicheClient.
        G_DBConnection.AddIndexToTable("FicheClientOpenLog", "FKFicheClientID", "FKFicheClientID")
        ' FKEmployerID is both the column filtered by {0} in the Activite FicheClientOpenLog
        ' branch and its join key to Employers.
        G_DBConnection.AddIndexToTable("FicheClientOpenLog", "FKEmployerID", "FKEmployerID")
        ' The condition uses the aliases LCSC, O and LCP without defining them, so the report's
        ' stored FROM text must supply them. The date bound is relative to when the report runs,
        ' and NOW() includes the time of day. For example, a run at 14:00 on 10 March includes
        ' periods up to 14:00 on 10 April. Rows whose O.Code is 'DIV' or whose LCP.Code is 'P' are
        ' excluded.
        UpdateRapportTable.UpdateTable("conciliationAPaye", "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND LCP.Code <> 'P' AND O.DatePeriode<=ADDDATE(NOW(), INTERVAL 1 MONTH)", UpdateRapportCol.Where)
    End Sub

    ''' <summary>
    ''' Adds the salary columns, refreshes the select columns of two reports, then applies three
    ''' more table changes that do not depend on each other.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_97()
        ' DECIMAL(12,2) keeps two decimal places and up to ten integer digits, so the largest
        ' value is 9999999999.99. FKGLPayeType has no foreign key constraint in this statement.
        ' Its link to GLPayeType rests only on the matching INT(11) type.
        G_DBConnection.AddColumnToTable("GLEmployer", "Salaire", "ALTER TABLE `GLEmployer` ADD COLUMN `Salaire` DECIMAL(12,2) NULL AFTER `NombreHeure`, ADD COLUMN `FKGLPayeType` INT(11) NULL AFTER `Salaire`;")

        ' Same call as the next line with the same empty text argument, applied to the report
        ' identified as Tache. What that argument yields is decided inside UpdateTable.
        UpdateRapportTable.UpdateTable("Tache", "", UpdateRapportCol.SelectColumns)
        UpdateRapportTable.UpdateTable("log", "", UpdateRapportCol.SelectColumns)

        ' NomSalut is placed right after Salutation and is declared with utf8 and utf8_unicode_ci,
        ' the same charset and collation GLPayeType uses.
        G_DBConnection.AddColumnToTable("EtiquettePrint", "NomSalut", "ALTER TABLE `EtiquettePrint` ADD COLUMN `NomSalut` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Salutation`;")
        ' The column name passed is NoBank, the name after the change. The statement itself adds
        ' nothing. It renames InfoBank, InfoSucc and InfoCompte to NoBank, NoSucc and NoCompte,
        ' keeping each as VARBINARY(128) NULL.
        G_DBConnection.AddColumnToTable("InfoBancaire", "NoBank", "ALTER TABLE `InfoBancaire` CHANGE `InfoBank` `NoBank` VARBINARY(128) NULL, CHANGE `InfoSucc` `NoSucc` VARBINARY(128) NULL, CHANGE `InfoCompte` `NoCompte` VARBINARY(128) NULL;")
        ' DECIMAL(3,2) holds values from -9.99 to 9.99 with two decimals. Because the column has a
        ' default, MySQL fills it with 1.10 for rows that already exist when it is added.
        G_DBConnection.AddColumnToTable("Licences", "FinishedUpdateFor", "ALTER TABLE `Licences` ADD COLUMN `FinishedUpdateFor` DECIMAL(3,2) DEFAULT 1.10 NULL AFTER `AccesBrovada`;")
    End Sub
#End Region

End Module
