' Applies database upgrade steps for versions 1.9.17 through 1.9.21 to the MySQL schema, working
' through the shared G_DBConnection object. Each Changements_1_9_xx sub runs its own sub-steps in
' a fixed order. The sub-steps insert reference rows behind COUNT(*) guards, rewrite stored report
' text, and add or alter tables and columns through connection helpers that are given the table,
' the column and the full DDL. Stored-procedure bodies are not run here: each is assembled as a
' Routine and passed to AddToDictio under its procedure name. Version 1.9.20 backfills the
' HabiAvenants.OrderBy column that 1.9.19 creates, so 1.9.19 has to run before it.
Partial Public Module Changement_1_09
    Private Sub ChangementStoredProc_1_9_16()

    End Sub

#Region "Changements 1.9.17"
    ''' <summary>
    ''' Runs the 1.9.17 steps in order: first the code row and the MergeLog table, then the report
    ''' footer rewrite.
    ''' </summary>
    Private Sub Changements_1_9_17()
        ChangementMaxime_1_9_17()
        ChangementDavid_1_9_17()
    End Sub

    ''' <summary>
    ''' Seeds transaction code key 60 and creates the MergeLog table.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_17()
        ' Checks for the row by its fixed primary key, so running this step again does not try a
        ' second insert that would collide on key 60.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstCodeSousCodes WHERE PKCodeSOusCode = 60") = 0 Then
            ' Every column is listed explicitly, and the key is hard-coded to 60 so that it
            ' matches the guard above. Nullable foreign keys such as FKPoliceType are inserted as
            ' NULL.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `Actif`, `AfficherDanslistingTypeTransaction`, `CodeRemplace`, `SousCodeRemplace`, `CodeMettreFraisDivers`, `AfficherDansDepotJournalier`, `DebitCredit`, `FKPoliceType`, `GroupForResultat`, `GroupFacture`, `GroupEncaisser`, `FKTypeCommission`, `ChangeState`, `UpdateDate`) VALUES ('60','I','N','Integ','Integ','Intégration','Integration','It','It','Intégration','Integration','Integ','Integ','1','1',NULL,NULL,'0','0','1',NULL,'0','0','0','0','0','2014-04-17 00:00:00');")
        End If

        ' MergeLog gets an auto-increment PKMergeLog key on InnoDB, and its text columns use
        ' utf8_unicode_ci. AffectedFK is TEXT with no length cap. The old and new text and code
        ' columns are capped at 150 and 40 characters, so longer values would not fit.
        G_DBConnection.CreateTableWhitSql("MergeLog", "CREATE TABLE `MergeLog`(`PKMergeLog` INT(11) NOT NULL AUTO_INCREMENT, `FKEmployer` INT(11), `MergeDate` DATETIME, `MergeType` VARCHAR(60) CHARSET utf8 COLLATE utf8_unicode_ci, `AffectedFK` TEXT CHARSET utf8 COLLATE utf8_unicode_ci, `AffectedColumn` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci, `AffectedTable` VARCHAR(60) CHARSET utf8 COLLATE utf8_unicode_ci, `OldTexte` VARCHAR(150) CHARSET utf8 COLLATE utf8_unicode_ci, `NewTexte` VARCHAR(150) CHARSET utf8 COLLATE utf8_unicode_ci, `OldCode` VARCHAR(40) CHARSET utf8 COLLATE utf8_unicode_ci, `NewCode` VARCHAR(40) CHARSET utf8 COLLATE utf8_unicode_ci, PRIMARY KEY (`PKMergeLog`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
    End Sub

    ''' <summary>
    ''' Rewrites the stored footer SQL of one report in place.
    ''' </summary>
    Private Sub ChangementDavid_1_9_17()
        ' In the stored FooterSum of the report with Ident 'Taxe_encais_calcule', the computed
        ' tax-rate aggregate is replaced by an empty-string literal. The doubled quotes in the
        ' third argument make MySQL store the text '' AS TauxTaxeReel, so the footer keeps a
        ' TauxTaxeReel column that is blank. REPLACE matches the exact text only. If the
        ' expression is absent, for example after a second run, the value is left unchanged.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET `FooterSum` = REPLACE(`FooterSum`,'SUM(ROUND(IF((O.MontantBrut - O.NonTaxable) = 0, 0, (O.MontantTaxe / (O.MontantBrut - O.NonTaxable)) * 100), 2)) AS TauxTaxeReel',''''' AS TauxTaxeReel') WHERE Ident='Taxe_encais_calcule';")
    End Sub
#End Region

#Region "Changements 1.9.18"
    ''' <summary>
    ''' Runs the 1.9.18 steps: the admin-rights column first, then the two stored-procedure
    ''' definitions.
    ''' </summary>
    Private Sub Changements_1_9_18()
        ChangementMaxime_1_9_18()
        ChangementStoredProc_1_9_18()
    End Sub

    Private Sub ChangementMaxime_1_9_18()
        ' The column name holds hyphens, so it must stay backtick-quoted. Because it is DEFAULT 0,
        ' rows already in the table get 0 when the column is added. It is placed right after
        ' D_Gestion--LogEmployer.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--Merge", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--Merge` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--LogEmployer`;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Builds two dynamic-SQL stored procedures over Polices and registers each under its name. One
    ''' is per policy with colour flags for one client; the other returns aggregated rows.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_18()
        Dim newroutine As Routine

        ' Each procedure gets its own Routine instance, so setting the second one's fields cannot
        ' alter the object already passed to AddToDictio.
        newroutine = New Routine
        newroutine.RoutineType = e_RoutineType.StoredProc
        ' pWhere, pOrder and pGroup are pasted verbatim into the final SELECT, so callers pass
        ' whole clauses with their keywords, such as "WHERE P.FKCabinet = 3". An empty string
        ' drops that clause. pChamps replaces the default column list unless it trims to empty.
        ' pFicheClient is spliced into the property and claim subqueries, so it must be a non-null
        ' number.
        newroutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT, pFicheClient INT)"
        ' Pieces are joined with vbTab, which MySQL treats as whitespace. The body declares
        ' locals, builds the default column list and the FROM clause as strings, then chooses
        ' pChamps or the default and runs the result through PREPARE and EXECUTE on the user
        ' variable @pRequete. pFicheClient also comes out as a constant column
        ' SubRequestFicheClient. GenreForeColor picks the first of its two fixed strings when the
        ' client has any AutoProp or HabiProp row for that policy number, or a non-empty PWLien.
        ' LigneForeColor does the same when any Sinistres row matches. The Financiers join uses
        ' FKFinancier when FKMode = 1 and PaymentMethod otherwise.
        newroutine.RoutineDefinition = "BEGIN " & vbTab & _
                                       "DECLARE pRequete TEXT; " & vbTab & _
                                       "DECLARE pChampsDefault TEXT; " & vbTab & _
                                       " " & vbTab & _
                                       "SET pChampsDefault = CONCAT(""" & vbTab & _
                                       "`P`.`PKPolice`           AS `PKPolice`,   " & vbTab & _
                                       "`P`.`PoliceNum`          AS `PoliceNumOrder`,   " & vbTab & _
                                       "CAST(`P`.`PoliceNum` AS CHAR CHARSET utf8) AS `PoliceNum`,   " & vbTab & _
                                       "`P`.`FKMode`             AS `FKMode`,   " & vbTab & _
                                       "`P`.`FKCabinet`          AS `FKCabinet`,   " & vbTab & _
                                       "`P`.`FKSuccursales`      AS `FKSuccursales`,   " & vbTab & _
                                       "`P`.`FKFicheClient`      AS `FKFicheClient`,   " & vbTab & _
                                       "`P`.`FKAssure`           AS `FKAssure`,   " & vbTab & _
                                       "`P`.`FKEmployer`         AS `FKEmployer`,   " & vbTab & _
                                       "`P`.`FKCie`              AS `FKCie`,   " & vbTab & _
                                       "`P`.`FKFinancier`        AS `FKFinancier`,   " & vbTab & _
                                       "`P`.`FKClasse`           AS `FKClasse`," & vbTab & _
                                       "`P`.`IsMaster`           AS `IsMaster`," & vbTab & _
                                       "IFNULL(`P`.`NoContractFinancement`,'') AS `F_NoContract`," & vbTab & _
                                       "CAST(`P`.`DateEffective` AS DATE) AS `DateEffective`,   " & vbTab & _
                                       "CAST(`P`.`DateEcheance` AS DATE) AS `DateEcheance`,   " & vbTab & _
                                       "DateDlk(CAST(`P`.`DateEcheance` AS DATE), 1) AS `DateEcheanceDlkEn`,   " & vbTab & _
                                       "DateDlk(CAST(`P`.`DateEcheance` AS DATE), 0) AS `DateEcheanceDlkFR`,   " & vbTab & _
                                       "CAST(`P`.`DateCreation` AS DATE) AS `DateCreation`,   " & vbTab & _
                                       "`P`.`Montant`            AS `Montant`,   " & vbTab & _
                                       "`P`.`PrimeTotal`         AS `PrimeTotal`,   " & vbTab & _
                                       "`P`.`PrimeAnnuel`        AS `PrimeAnnuel`,   " & vbTab & _
                                       "`P`.`SoldePrime`         AS `SoldePrime`,   " & vbTab & _
                                       "`P`.`SoldeNonTax`        AS `SoldeNonTax`,   " & vbTab & _
                                       "`P`.`SoldeTax`           AS `SoldeTax`,   " & vbTab & _
                                       "`P`.`SoldeHon`           AS `SoldeHon`,   " & vbTab & _
                                       "`P`.`Solde`              AS `Solde`,   " & vbTab & _
                                       "`P`.`SoldeAcompte`       AS `SoldeAcompte`," & vbTab & _
                                       "`P`.`Taxe`               AS `Taxe`,   " & vbTab & _
                                       "`P`.`Honoraire`          AS `Honoraire`,   " & vbTab & _
                                       "`P`.`CommissionPourcent` AS `CommissionPourcent`,   " & vbTab & _
                                       "`P`.`CommissionMontant`  AS `CommissionMontant`,   " & vbTab & _
                                       "`P`.`Notes`              AS `Notes`,   " & vbTab & _
                                       "`P`.`Groupe`             AS `Groupe`,   " & vbTab & _
                                       "`P`.`NoPolice`           AS `NoPolice`,   " & vbTab & _
                                       "`P`.`TaskDate`           AS `TaskDate`,   " & vbTab & _
                                       "`SP`.`NomCourtFR`        AS `SP_NomCourtFR`,   " & vbTab & _
                                       "`SP`.`NomCourtEN`        AS `SP_NomCourtEN`,   " & vbTab & _
                                       "`SP`.`NomLongFR`         AS `SP_NomLongFR`,   " & vbTab & _
                                       "`SP`.`NomLongEN`         AS `SP_NomLongEN`,   " & vbTab & _
                                       "`SP`.`Code`              AS `SP_Code`,   " & vbTab & _
                                       "`CL`.`DescCourtFR`       AS `CL_DescCourtFR`,  " & vbTab & _
                                       "`CL`.`DescCourtEN`       AS `CL_DescCourtEN`,   " & vbTab & _
                                       "`CL`.`DescLongFR`        AS `CL_DescLongFR`,  " & vbTab & _
                                       "`CL`.`DescLongEN`        AS `CL_DescLongEN`,  " & vbTab & _
                                       "`CL`.`Classe`            AS `CL_Classe`,   " & vbTab & _
                                       "`CI`.`NomCourtFR`        AS `CI_NomCourtFR`,   " & vbTab & _
                                       "`CI`.`NomCourtEN`        AS `CI_NomCourtEN`,   " & vbTab & _
                                       "`CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,   " & vbTab & _
                                       "`CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,   " & vbTab & _
                                       "`CI`.`NomLongFR`         AS `CI_NomLongFR`,   " & vbTab & _
                                       "`CI`.`NomLongEN`         AS `CI_NomLongEN`,   " & vbTab & _
                                       "`G`.`DescCourtFR`        AS `G_DescCourtFR`,  " & vbTab & _
                                       "`G`.`DescCourtEN`        AS `G_DescCourtEN`,  " & vbTab & _
                                       "`G`.`DescLongFR`         AS `G_DescLongFR`,   " & vbTab & _
                                       "`G`.`DescLongEN`         AS `G_DescLongEN`,   " & vbTab & _
                                       "`M`.`TextFR`             AS `M_TextFR`,   " & vbTab & _
                                       "`M`.`TextEN`             AS `M_TextEN`,   " & vbTab & _
                                       "`M`.`CodeFR`             AS `M_CodeFR`,   " & vbTab & _
                                       "`M`.`CodeEN`             AS `M_CodeEN`,  " & vbTab & _
                                       "IFNULL(`F`.`ShortCode`,'')  AS `F_ShortCode`,   " & vbTab & _
                                       "IF((`NP`.`NbProp` > 0) OR (`P`.`PWLien` IS NOT NULL AND `P`.`PWLien` <> ''),_utf8'0,0,200,0,1',_utf8'0,0,0,0,0') AS `GenreForeColor`,   " & vbTab & _
                                       "IF((`NS`.`NbSin` > 0),_utf8'0,180,0,0,1',_utf8'0,0,0,0,0') AS `LigneForeColor`,   " & vbTab & _
                                       "`P`.`PWLien`," & vbTab & _
                                       "  IF(P.HasScans,_utf8'255,255,255,0',_utf8'0') AS `ImageBackColor`," & vbTab & _
                                       "    "", pFicheClient, "" AS SubRequestFicheClient"");" & vbTab & _
                                       "SET pRequete = CONCAT(""FROM (((((`Polices` `P`        " & vbTab & _
                                       "          LEFT JOIN `lstStatusPolice` `SP`          ON ((`P`.`FKStatusPolice` = `SP`.`PKStatusPolice`)))       " & vbTab & _
                                       "          LEFT JOIN `Classes` `CL`         ON ((`P`.`FKClasse` = `CL`.`PKClasse`)))      " & vbTab & _
                                       "          LEFT JOIN `CieDetails` `CI`        ON ((`P`.`FKCie` = `CI`.`PKCieDetail`)))     " & vbTab & _
                                       "          LEFT JOIN `Genres` `G`       ON ((`P`.`FKGenre` = `G`.`PKGenre`)))       " & vbTab & _
                                       "          LEFT JOIN Financiers AS F        ON F.PKFInancier = IF(P.FKMode = 1,P.FKFinancier,P.PaymentMethod)    " & vbTab & _
                                       "          LEFT JOIN `LstMode` `M`      ON ((`P`.`FKMode` = `M`.`PKMode`)))       " & vbTab & _
                                       "          LEFT JOIN (" & vbTab & _
                                       "                      SELECT `AutoHabitProps`.`FKFicheClient` AS `FKFicheClient`," & vbTab & _
                                       "                      `AutoHabitProps`.`NoPolice`      AS `NoPolice`," & vbTab & _
                                       "                      COUNT(`AutoHabitProps`.`FKFicheClient`) AS `NbProp`" & vbTab & _
                                       "                      FROM ((SELECT `AutoProp`.`FKFicheClient` AS `FKFicheClient`,`AutoProp`.`NoPolice` AS `NoPolice` FROM `AutoProp` WHERE AutoProp.FKFicheClient = "", pFicheClient, "") UNION " & vbTab & _
                                       "                            (SELECT `HabiProp`.`FKFicheClient` AS `FKFicheClient`,`HabiProp`.`NoPolice` AS `NoPolice` FROM `HabiProp` WHERE HabiProp.FKFicheClient = "", pFicheClient, "")) AS AutoHabitProps" & vbTab & _
                                       "                      GROUP BY `AutoHabitProps`.`FKFicheClient`,`AutoHabitProps`.`NoPolice`) AS `NP`          ON  `P`.`FKFicheClient` = `NP`.`FKFicheClient`AND  `P`.`PoliceNum` = `NP`.`NoPolice`      " & vbTab & _
                                       "          LEFT JOIN (SELECT `Sinistres`.`FKFicheClient` AS `FKFicheClient`, " & vbTab & _
                                       "                            `Sinistres`.`NoPolice`      AS `NoPolice`, " & vbTab & _
                                       "                            COUNT(`Sinistres`.`FKFicheClient`) AS `NbSin` " & vbTab & _
                                       "                      FROM `Sinistres` WHERE Sinistres.FKFicheClient = "", pFicheClient, """ & vbTab & _
                                       "                      GROUP BY `Sinistres`.`FKFicheClient`,`Sinistres`.`NoPolice`) AS `NS` ON (((`P`.`FKFicheClient` = `NS`.`FKFicheClient`)        AND (`P`.`PoliceNum` = `NS`.`NoPolice`)))"");                        " & vbTab & _
                                       "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere, ""  "",pGroup,"" "",pOrder);         ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere, ""  "",pGroup,"" "",pOrder);        END IF;                    " & vbTab & _
                                       "PREPARE stmt FROM @pRequete; " & vbTab & _
                                       "  EXECUTE stmt;     " & vbTab & _
                                       "  END"

        ' ChangeTab is set to True on both routines defined in this step.
        newroutine.ChangeTab = True

        ' The key is the procedure name that the Routine definition is stored under.
        AddToDictio("SP_V_DetailsPolicesAvecCouleurs", newroutine)

        ' The second routine has no pFicheClient parameter, so its joins are not filtered by
        ' client and it has no colour columns.
        newroutine = New Routine
        newroutine.RoutineType = e_RoutineType.StoredProc
        ' The parameters follow the same rules as the first procedure. Without a GROUP BY in
        ' pGroup, the SUM, MAX and GROUP_CONCAT columns in the default list fold the whole
        ' filtered result into a single row.
        newroutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The default list merges the policies of each group. PoliceNum becomes the numbers in
        ' ascending order joined by '-', so policies 3 and 5 give '3-5'. FKMode is joined by '-'.
        ' Amount and balance columns are summed, and the three dates take their MAX. Lookup texts
        ' are de-duplicated and joined by ' / ', with insurer names ordered by policy number.
        ' PoliceNumOrder is the constant 0. Unlike the first procedure, Financiers is always
        ' joined on FKFinancier. The body is otherwise built and run the same way, through
        ' @pRequete.
        newroutine.RoutineDefinition = "BEGIN" & vbTab & _
                                       "          " & vbTab & _
                                       "    DECLARE pRequete TEXT;" & vbTab & _
                                       "    DECLARE pChampsDefault TEXT;" & vbTab & _
                                       "SET pChampsDefault =""`P`.`PKPolice`           AS `PKPolice` ," & vbTab & _
                                       "0                        AS `PoliceNumOrder`," & vbTab & _
                                       "  CAST(GROUP_CONCAT(CAST(`P`.`PoliceNum` AS CHAR CHARSET utf8) ORDER BY `P`.`PoliceNum` ASC SEPARATOR '-') AS CHAR CHARSET utf8) AS `PoliceNum`," & vbTab & _
                                       "  GROUP_CONCAT(`P`.`FKMode` SEPARATOR '-') AS `FKMode`," & vbTab & _
                                       "  `P`.`FKCabinet`          AS `FKCabinet`," & vbTab & _
                                       "  `P`.`FKSuccursales`      AS `FKSuccursales`," & vbTab & _
                                       "  `P`.`FKFicheClient`      AS `FKFicheClient`," & vbTab & _
                                       "  `P`.`FKAssure`           AS `FKAssure`," & vbTab & _
                                       "  `P`.`FKEmployer`         AS `FKEmployer`," & vbTab & _
                                       "  `P`.`FKCie`              AS `FKCie`," & vbTab & _
                                       "  `P`.`FKFinancier`        AS `FKFinancier`," & vbTab & _
                                       "  `P`.`FKClasse`           AS `FKClasse`," & vbTab & _
                                       "  CAST(MAX(`P`.`DateEffective`) AS DATE) AS `DateEffective`," & vbTab & _
                                       "  CAST(MAX(`P`.`DateEcheance`) AS DATE) AS `DateEcheance`," & vbTab & _
                                       "  CAST(MAX(`P`.`DateCreation`) AS DATE) AS `DateCreation`," & vbTab & _
                                       "  DateDlk(CAST(MAX(`P`.`DateEcheance`) AS DATE), 1) AS `DateEcheanceDlkEn`," & vbTab & _
                                       "  DateDlk(CAST(MAX(`P`.`DateEcheance`) AS DATE), 0) AS `DateEcheanceDlkFR`," & vbTab & _
                                       "  SUM(`P`.`Montant`)       AS `Montant`," & vbTab & _
                                       "  SUM(`P`.`PrimeTotal`)    AS `PrimeTotal`," & vbTab & _
                                       "  SUM(`P`.`PrimeAnnuel`)   AS `PrimeAnnuel`," & vbTab & _
                                       "  SUM(`P`.`Solde`)         AS `Solde`," & vbTab & _
                                       "  SUM(`P`.`Taxe`)          AS `Taxe`," & vbTab & _
                                       "  SUM(`P`.`Honoraire`)     AS `Honoraire`," & vbTab & _
                                       "  " & vbTab & _
                                       "  SUM(`P`.`SoldeAcompte`)  AS `SoldeAcompte`," & vbTab & _
                                       "  SUM(`P`.`SoldePrime`)    AS `SoldePrime`," & vbTab & _
                                       "  SUM(`P`.`SoldeNonTax`)   AS `SoldeNonTax`," & vbTab & _
                                       "  SUM(`P`.`SoldeTax`)      AS `SoldeTax`,  " & vbTab & _
                                       "  SUM(`P`.`SoldeHon`)      AS `SoldeHon`,  " & vbTab & _
                                       "  " & vbTab & _
                                       "  `P`.`CommissionPourcent` AS `CommissionPourcent`," & vbTab & _
                                       "  `P`.`CommissionMontant`  AS `CommissionMontant`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `P`.`Notes` SEPARATOR ' / ') AS `Notes`," & vbTab & _
                                       "  `P`.`Groupe`             AS `Groupe`," & vbTab & _
                                       "  `P`.`NoPolice`           AS `NoPolice`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `P`.`NoContractFinancement` ORDER BY `P`.`NoContractFinancement` ASC SEPARATOR ' / ') AS `F_NoContract`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `F`.`ShortCode` ORDER BY `F`.`ShortCode` ASC SEPARATOR ' / ') AS `F_ShortCode`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `SP`.`NomCourtFR` ORDER BY `SP`.`NomCourtFR` ASC SEPARATOR ' / ') AS `SP_NomCourtFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `SP`.`NomCourtEN` ORDER BY `SP`.`NomCourtEN` ASC SEPARATOR ' / ') AS `SP_NomCourtEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `SP`.`NomLongFR` ORDER BY `SP`.`NomLongFR` ASC SEPARATOR ' / ') AS `SP_NomLongFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `SP`.`NomLongEN` ORDER BY `SP`.`NomLongEN` ASC SEPARATOR ' / ') AS `SP_NomLongEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `SP`.`Code` ORDER BY `SP`.`Code` ASC SEPARATOR ' / ') AS `SP_Code`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CL`.`DescCourtFR` ORDER BY `CL`.`DescCourtFR` ASC SEPARATOR ' / ') AS `CL_DescCourtFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CL`.`DescCourtEN` ORDER BY `CL`.`DescCourtEN` ASC SEPARATOR ' / ') AS `CL_DescCourtEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CL`.`DescLongFR` ORDER BY `CL`.`DescLongFR` ASC SEPARATOR ' / ') AS `CL_DescLongFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CL`.`DescLongEN` ORDER BY `CL`.`DescLongEN` ASC SEPARATOR ' / ') AS `CL_DescLongEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CL`.`Classe` ORDER BY `CL`.`Classe` ASC SEPARATOR ' / ') AS `CL_Classe`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CI`.`NomCourtFR` ORDER BY `P`.`PoliceNum` ASC SEPARATOR ' / ') AS `CI_NomCourtFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CI`.`NomCourtEN` ORDER BY `P`.`PoliceNum` ASC SEPARATOR ' / ') AS `CI_NomCourtEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CI`.`NomMoyenFR` ORDER BY `P`.`PoliceNum` ASC SEPARATOR ' / ') AS `CI_NomMoyenFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CI`.`NomMoyenEN` ORDER BY `P`.`PoliceNum` ASC SEPARATOR ' / ') AS `CI_NomMoyenEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CI`.`NomLongFR` ORDER BY `P`.`PoliceNum` ASC SEPARATOR ' / ') AS `CI_NomLongFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `CI`.`NomLongEN` ORDER BY `P`.`PoliceNum` ASC SEPARATOR ' / ') AS `CI_NomLongEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourtFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourtEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLongFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLongEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `M`.`TextFR` ORDER BY `M`.`TextFR` ASC SEPARATOR ' / ') AS `M_TextFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `M`.`TextEN` ORDER BY `M`.`TextEN` ASC SEPARATOR ' / ') AS `M_TextEN`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `M`.`CodeFR` ORDER BY `M`.`CodeFR` ASC SEPARATOR ' / ') AS `M_CodeFR`," & vbTab & _
                                       "  GROUP_CONCAT(DISTINCT `M`.`CodeEN` ORDER BY `M`.`CodeEN` ASC SEPARATOR ' / ') AS `M_CodeEN`"";" & vbTab & _
                                       "  " & vbTab & _
                                       "SET pRequete = ""FROM (((((`Polices` `P`" & vbTab & _
                                       "       LEFT JOIN `lstStatusPolice` `SP`" & vbTab & _
                                       "         ON ((`P`.`FKStatusPolice` = `SP`.`PKStatusPolice`)))" & vbTab & _
                                       "      LEFT JOIN `Classes` `CL`" & vbTab & _
                                       "        ON ((`P`.`FKClasse` = `CL`.`PKClasse`)))" & vbTab & _
                                       "     LEFT JOIN `CieDetails` `CI`" & vbTab & _
                                       "       ON ((`P`.`FKCie` = `CI`.`PKCieDetail`)))" & vbTab & _
                                       "    LEFT JOIN `Genres` `G`" & vbTab & _
                                       "      ON ((`P`.`FKGenre` = `G`.`PKGenre`)))" & vbTab & _
                                       "   LEFT JOIN `LstMode` `M`" & vbTab & _
                                       "     ON ((`P`.`FKMode` = `M`.`PKMode`)))" & vbTab & _
                                       "   LEFT JOIN Financiers F ON F.PKFinancier = P.FKFinancier "";" & vbTab & _
                                       "          " & vbTab & _
                                       "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbTab & _
                                       "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbTab & _
                                       "        END IF;" & vbTab & _
                                       "          PREPARE stmt FROM @pRequete;" & vbTab & _
                                       "  EXECUTE stmt;" & vbTab & _
                                       "    END"

        ' Set the same way as on the first routine, before registering.
        newroutine.ChangeTab = True

        ' Registered under its own name, separate from SP_V_DetailsPolicesAvecCouleurs.
        AddToDictio("SP_V_DetailsPolicesGroupeFiltrer", newroutine)
    End Sub
#End Region

#Region "Changements 1.9.19"

    ''' <summary>
    ''' Runs the 1.9.19 step, which adds two columns to HabiAvenants.
    ''' </summary>
    Private Sub Changements_1_9_19()
        ChangementKevin_1_9_19()
    End Sub

    Private Sub ChangementKevin_1_9_19()

        ' The DDL string also carries an UPDATE that copies each row's PkHabiAvenants into
        ' OrderBy. Existing rows therefore get distinct OrderBy values in key order instead of all
        ' sharing the default 0.
        G_DBConnection.AddColumnToTable("HabiAvenants", "OrderBy", "ALTER TABLE `HabiAvenants` ADD COLUMN `OrderBy` INT(11) DEFAULT 0 NULL AFTER `CreatedBy`;UPDATE `HabiAvenants` SET `OrderBy` = `PkHabiAvenants`;", True, "DATABASE()")

        ' Pourcentage is a nullable integer placed after Prime with a NULL default, so existing
        ' rows read NULL rather than 0.
        G_DBConnection.AddColumnToTable("HabiAvenants", "Pourcentage", "ALTER TABLE `HabiAvenants`  ADD COLUMN `Pourcentage` INT(32) DEFAULT  NULL AFTER `Prime`;", True, "DATABASE()")

    End Sub

#End Region

#Region "Changement 1.9.20"

    ''' <summary>
    ''' Runs the 1.9.20 step. It relies on the OrderBy column created by the 1.9.19 step.
    ''' </summary>
    Private Sub Changements_1_9_20()
        ChangementKevin_1_9_20()
    End Sub

    Private Sub ChangementKevin_1_9_20()
        ' Rows inserted without an OrderBy value get the column default 0, and NULL is also
        ' possible. This counts both cases so the backfill below runs only when there is something
        ' to fix.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM `HabiAvenants` WHERE OrderBy = 0 OR OrderBy IS NULL;", 0) > 0 Then
            ' Gives every unordered row its own key as its position. For example, a row with
            ' PkHabiAvenants 42 and OrderBy 0 gets OrderBy 42. Rows already numbered are left
            ' unchanged by the WHERE clause.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE `HabiAvenants` SET `OrderBy` = `PkHabiAvenants` WHERE OrderBy = 0 OR OrderBy IS NULL;")
        End If

        ' The column is NOT NULL with DEFAULT 0, so every existing Cabinets row gets 0. It is
        ' placed after PositionBoutonNoteAttention.
        G_DBConnection.AddColumnToTable("Cabinets", "ModeNoteAttention", "ALTER TABLE `Cabinets`   ADD COLUMN `ModeNoteAttention` TINYINT(4) DEFAULT 0  NOT NULL AFTER `PositionBoutonNoteAttention`;", True, "DATABASE()")

    End Sub

#End Region

#Region "Changement 1.9.21"

    ''' <summary>
    ''' Runs the four 1.9.21 sub-steps one after another in the listed order.
    ''' </summary>
    Private Sub Changements_1_9_21()
        ChangementMaxime_1_9_21()
        ChangementSeldador_1_9_21()
        ChangementDavid_1_9_21()
        ChangementStoredProc_1_9_21()
    End Sub

    ''' <summary>
    ''' Sets HabiBateaux.DescrType to a nullable utf8_unicode_ci VARCHAR(200).
    ''' </summary>
    Private Sub ChangementDavid_1_9_21()
        ' CHANGE repeats the same column name, so only the type, charset, collation and
        ' nullability change. The helper also receives the table, the column and the target type
        ' "VARCHAR(200)".
        G_DBConnection.AlterColumnToTable("HabiBateaux", "DescrType", "VARCHAR(200)", "ALTER TABLE `HabiBateaux` CHANGE `DescrType` `DescrType` VARCHAR(200) CHARACTER SET utf8 COLLATE utf8_unicode_ci NULL", False)
    End Sub
    ''' <summary>
    ''' Seeds the 'Baniere' report definition and adds the DateDepuisLe column to Clients.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_21()
        ' The report is keyed by its Ident, so once a 'Baniere' row exists, later runs skip the
        ' insert.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'Baniere'") = 0 Then
            ' FKCabinet 0 stores the report against cabinet value 0. SelectColumns reads from
            ' SP_V_OperationDetail and groups by the insurer grouping key. It sums MontantBrut by
            ' class (1, 2 or 3) and by code (N, R/DEP, X), with X and GroupEncaisser amounts
            ' sign-flipped. Retention is the R+DEP+X total over the R+DEP total, times 100. With
            ' R+DEP at 1000 and X at -150, that gives 850/1000*100 = 85. A zero denominator gives
            ' NULL, which IFNULL turns into 0. FooterSum repeats the expressions with a blank
            ' NomCourtFR for the totals row. MySQL's backslash escapes store \r\n as line breaks
            ' and \' as quotes. The Order value LIMIT 18446744073709551615 is the 64-bit unsigned
            ' maximum, so no row cap applies.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`,`Ident`,`DescFR`,`DescEN`,`DescTxtFR`,`DescTxtEN`,`ChampsVisibleDefault`,`ChampsTotalDispo`,`SelectColumns`,`Tables`,`Where`,`GroupBy`,`Having`,`Order`,`FooterSum`,`FooterResumeFR`,`FooterResumeEN`,`UI`,`DateDefault`,`TypeRapport`,`ChampSuccName`,`ChampModuleName`,`ChampDateEffName`,`ChampDateEchName`,`ChampDateOpName`,`ChampDatePerName`,`ChampFKProdName`,`ChampFKUserName`,`ChampFKStatusPoliceName`,`ChampFKCIeName`,`ChampFKGenreName`,`ChampFKCodeSousCodeName`,`ChampChoixAgenceDirect`,`ChampFKLstCommissionPaye`,`ShowInRapportWindow`,`SpecialVisualize`,`ShowRowLine`,`TypeDeRapport`,`WhereFinDeMois`,`Comptabilite`,`ChartLstColName`,`ChartLstName`,`ChartDisplay`,`ChartLstNameEN`,`ChartDisplayEN`,`Actif`,`Updatedate`) VALUES (0,'Baniere','Rapport bannière','Branch','resume des entre sortie par assureur','resume des entre sortie par assureur','NomCourtFR,PrEcrit,ComEcrit,PrAcquise,PrAuto,PrComm,PrHabi,Renou,Ann,Retention,Nouvelle',NULL,'Ci.NomCourtFR,\r\nSUM(IF(LCSC.GroupFacture<>0,O.`MontantBrut`,0)) AS PrEcrit,\r\nSUM(IF(LCSC.GroupFacture<>0,O.`MontantComiComp`,0)) AS ComEcrit,\r\n-SUM(IF(LCSC.`GroupEncaisser`<>0,O.`MontantBrut`,0)) AS PrAcquise,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.`FKClasse`=1,O.`MontantBrut`,0)) AS PrAuto,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.`FKClasse`=2,O.`MontantBrut`,0)) AS PrComm,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.`FKClasse`=3,O.`MontantBrut`,0)) AS PrHabi,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'N\'),O.`MontantBrut`,0)) AS Nouvelle,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'R\',\'DEP\'),O.`MontantBrut`,0)) AS Renou,\r\n-SUM(IF(LCSC.GroupFacture<>0 AND O.Code=\'X\',O.`MontantBrut`,0)) AS Ann,\r\nIFNULL(SUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'R\',\'DEP\',\'X\'),O.`MontantBrut`,0))/SUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'R\',\'DEP\'),O.`MontantBrut`,0)),0)*100 AS Retention','SP_V_OperationDetail',NULL,'GROUP BY Ci.`FKRegroupementDeCies`',NULL,'LIMIT 18446744073709551615','\'\' AS NomCourtFR,\r\nSUM(IF(LCSC.GroupFacture<>0,O.`MontantBrut`,0)) AS PrEcrit,\r\nSUM(IF(LCSC.GroupFacture<>0,O.`MontantComiComp`,0)) AS ComEcrit,\r\n-SUM(IF(LCSC.`GroupEncaisser`<>0,O.`MontantBrut`,0)) AS PrAcquise,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.`FKClasse`=1,O.`MontantBrut`,0)) AS PrAuto,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.`FKClasse`=2,O.`MontantBrut`,0)) AS PrComm,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.`FKClasse`=3,O.`MontantBrut`,0)) AS PrHabi,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'N\'),O.`MontantBrut`,0)) AS Nouvelle,\r\nSUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'R\',\'DEP\'),O.`MontantBrut`,0)) AS Renou,\r\n-SUM(IF(LCSC.GroupFacture<>0 AND O.Code=\'X\',O.`MontantBrut`,0)) AS Ann,\r\nIFNULL(SUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'R\',\'DEP\',\'X\'),O.`MontantBrut`,0))/SUM(IF(LCSC.GroupFacture<>0 AND O.Code IN (\'R\',\'DEP\'),O.`MontantBrut`,0)),0)*100 AS Retention',NULL,NULL,'Date,DatePer,Assureur','ChampDatePerName','Evroren','O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,1,'Normal',0,'Producteur',NULL,0,NULL,NULL,NULL,NULL,NULL,1,'2014-04-25 09:28:29');")
        End If

        ' DateDepuisLe is a nullable DATE with a column comment, placed after DateNaissance.
        ' Existing clients get NULL until a date is entered.
        G_DBConnection.AddColumnToTable("Clients", "DateDepuisLe", "ALTER TABLE `Clients` ADD COLUMN `DateDepuisLe` DATE NULL COMMENT 'Client depuis le.' AFTER `DateNaissance`;", True, "DATABASE()")

    End Sub

#End Region

End Module
