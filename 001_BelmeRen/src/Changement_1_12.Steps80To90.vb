Partial Public Module Changement_1_12

    ''' <summary>
    ''' Schema and routine changes for 1.12.80. The report updates depend on the Rapports ALTER
    ''' coming first.
    ''' </summary>
    Private Sub ChangementMaxime_1_12_80()
        ' The path column is TEXT with no default, so every existing preference row holds NULL
        ' until a path is stored, and code that reads it must handle NULL. As in the calls below,
        ' the second argument repeats the name of the column that the ALTER adds, and the full
        ' statement is passed as text, so renaming the column means changing both the name
        ' argument and the SQL together.
        G_DBConnection.AddColumnToTable("EmployesPreference", "PathSignatureEmail", "ALTER TABLE `EmployesPreference` ADD COLUMN `PathSignatureEmail` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL;", True, "DATABASE()")
        ' The default of 0 leaves existing licences without this access until it is set.
        G_DBConnection.AddColumnToTable("Licences", "AccesEmailCustomizer", "ALTER TABLE `Licences` ADD COLUMN `AccesEmailCustomizer` TINYINT(1) DEFAULT 0  NULL;", True, "DATABASE()")
        ' Both columns are added in one statement keyed on NoDossierGCR. The AFTER clause can name
        ' NoDossierGCR because it is created earlier in the same ALTER. NoDossierGCR holds at most
        ' 5 characters, and the deposit holds up to 9,999,999,999.99.
        G_DBConnection.AddColumnToTable("CommProp", "NoDossierGCR", "ALTER TABLE `CommProp`  ADD COLUMN `NoDossierGCR` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL, ADD COLUMN `MontantCautionGCR` DECIMAL(12,2) NULL AFTER `NoDossierGCR`;", True, "DATABASE()")
        ' No engine or charset is given, so the table takes server defaults. Only Message and
        ' ErrorMessage are forced to utf8. StatusEnvoyer has no default and stays NULL until
        ' written, while IsInError starts at 0.
        G_DBConnection.CreateTableWhitSql("LogEmail", "CREATE TABLE `LogEmail`(  " & vbCrLf &
                                                        "  `PKLogEmail` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                                                        "  `FKEmployer` INT(11)," & vbCrLf &
                                                        "  `FKFilesSansPapier` INT(11)," & vbCrLf &
                                                        "  `Sujet` VARCHAR(255)," & vbCrLf &
                                                        "  `Message` TEXT CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                                        "  `StatusEnvoyer` TINYINT(1)," & vbCrLf &
                                                        "  `IsInError` TINYINT(1) DEFAULT 0," & vbCrLf &
                                                        "  `ErrorMessage` TEXT CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                                        "  `DateInsertion` DATETIME," & vbCrLf &
                                                        "  PRIMARY KEY (`PKLogEmail`));", "0", "DATABASE()")
        ' The UI SET is restated in full with CategorieClient appended last. Any later change must
        ' keep every existing member in the same order, or stored report settings lose or change
        ' values. The SET change shares one statement with the ChampFKCategorieClient column, so
        ' they are applied together.
        G_DBConnection.AddColumnToTable("Rapports", "ChampFKCategorieClient", "ALTER TABLE `Rapports` ADD COLUMN `ChampFKCategorieClient` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Num du champ FKCategorie' AFTER `ChampFKUserName`, CHANGE `UI` `UI` SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode','Emetteur','CategorieClient') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL  COMMENT 'les element UI de selection a voir, si aucun n\'est selectionner le UI ne saffichera pas';", True, "DATABASE()")
        ' Every name in this list must be a member of the UI SET. CategorieClient is valid only
        ' after the Rapports ALTER above, so this call must stay after it.
        UpdateRapportTable.UpdateTable("echeance", "Date,DateEch,Producteur,Sous-Agent,TypePol,Assureur,Module,Succursale,CategorieClient", UpdateRapportCol.UI)
        ' The value is a column expression using the alias FC. It only resolves in a report query
        ' that joins a table under that alias.
        UpdateRapportTable.UpdateTable("echeance", "FC.FKCategorie", UpdateRapportCol.ChampFKCategorieClient)

        ' The index serves lookups by gestion and month. It is not unique, so the table does not
        ' stop two rows for the same gestion and month.
        G_DBConnection.CreateTableWhitSql("GLFinDeMoisTransfert", "CREATE TABLE `GLFinDeMoisTransfert`(  " & vbCrLf &
                                                                    "  `PKGLFinDeMoisTransfert` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                                                                    "  `FKGLGestion` INT(11)," & vbCrLf &
                                                                    "  `MoisAnnee` DATE," & vbCrLf &
                                                                    "  `FKEmployer` INT(11)," & vbCrLf &
                                                                    "  PRIMARY KEY (`PKGLFinDeMoisTransfert`)," & vbCrLf &
                                                                    "  INDEX (`FKGLGestion`, `MoisAnnee`)" & vbCrLf &
                                                                    ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' Existing Cabinets rows receive the default texts when the columns are added. The
        ' defaults fit within the 80-character limit, as must any custom text.
        G_DBConnection.AddColumnToTable("Cabinets", "OptionVersement_FR", "ALTER TABLE `Cabinets`" & vbCrLf &
                                                                        "ADD COLUMN `OptionVersement_FR` VARCHAR(80) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'Voir option de versement en annexe'  NULL  COMMENT 'Texte francais des option de versement' AFTER `FactIntFinActif`," & vbCrLf &
                                                                        "ADD COLUMN `OptionVersement_EN` VARCHAR(80) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'See payment option as attachement'  NULL  COMMENT 'Texte anglais des options de versement' AFTER `OptionVersement_FR`;", True, "DATABASE()")

        ' Every argument is pasted verbatim into the statement, so pWhere, pGroup and pOrder must
        ' carry their own keywords (WHERE, GROUP BY, ORDER BY) or be empty strings. None may be
        ' NULL, because CONCAT returns NULL if any part is NULL and the prepared statement would
        ' then be NULL.
        AddToDictio("SP_V_FactureInfo", New Routine With {.ChangeTab = False,
                                                 .RoutineType = e_RoutineType.StoredProc,
                                                 .RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)",
                                                 .RoutineDefinition = "BEGIN" & vbCrLf &
  "  DECLARE pRequete TEXT ;" & vbCrLf &
  "  DECLARE pChampsDefault TEXT ;" & vbCrLf &
  "  SET pChampsDefault = """ & vbCrLf &
  "  `Factures`.`PKFacture`              AS `FA_PKFacture`," & vbCrLf &
  "  `Factures`.`FKCabinet`              AS `FA_FKCabinet`," & vbCrLf &
  "  `Factures`.`FKSucc`                 AS `FA_FKSucc`," & vbCrLf &
  "  `Factures`.`NoFacture`              AS `FA_NoFacture`," & vbCrLf &
  "  `Factures`.`NoPolice`               AS `FA_NoPolice`," & vbCrLf &
  "  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`," & vbCrLf &
  "  `Factures`.`PKUser`                 AS `FA_PKUser`," & vbCrLf &
  "  `Factures`.`FKProducteur`           AS `FA_FKProducteur`," & vbCrLf &
  "  `Factures`.`PKPolice`               AS `FA_PKPolice`," & vbCrLf &
  "  `Factures`.`FKGenre`                AS `FA_FKGenre`," & vbCrLf &
  "  `Factures`.`CodeImp`                AS `FA_CodeImp`," & vbCrLf &
  "  `Factures`.`Module`                 AS `FA_Module`," & vbCrLf &
  "  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`," & vbCrLf &
  "  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`," & vbCrLf &
  "  `Factures`.`TypePol`                AS `FA_TypePol`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`," & vbCrLf &
  "  `Factures`.`DateEff`                As `FA_DateEff`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`," & vbCrLf &
  "  `Factures`.`Code`                   AS `FA_Code`," & vbCrLf &
  "  `Factures`.`SousCode`               AS `FA_SousCode`," & vbCrLf &
  "  `CO`.`DescFR`                       AS `CO_Desc_FR`," & vbCrLf &
  "  `CO`.`DescEN`                       AS `CO_Desc_EN`," & vbCrLf &
  "  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`," & vbCrLf &
  "  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`," & vbCrLf &
  "  `CO`.`NotesFR`                      AS `CO_Notes_FR`," & vbCrLf &
  "  `CO`.`NotesEN`                      AS `CO_Notes_EN`," & vbCrLf &
  "  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`," & vbCrLf &
  "  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`," & vbCrLf &
  "  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`," & vbCrLf &
  "  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`," & vbCrLf &
  "  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`," & vbCrLf &
  "  SUM(`Factures`.`Total`) AS `FA_TotalDec`," & vbCrLf &
  "  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`," & vbCrLf &
  "  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`," & vbCrLf &
  "  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`," & vbCrLf &
  "  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`," & vbCrLf &
  "  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`," & vbCrLf &
  "  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`," & vbCrLf &
  "  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`," & vbCrLf &
  "  CAST(CONCAT(SUM(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`," & vbCrLf &
  "  CAST(CONCAT(SUM(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`," & vbCrLf &
  "  `Factures`.`IntM`                   AS `FA_IntM`," & vbCrLf &
  "  `Factures`.`IntA`                   AS `FA_IntA`," & vbCrLf &
  "  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`," & vbCrLf &
  "  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`," & vbCrLf &
  "  `Factures`.`OptionHon`              AS `FA_OptionHon`," & vbCrLf &
  "  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`," & vbCrLf &
  "  `Factures`.`Commentaire`            AS `FA_Commentaire`," & vbCrLf &
  "  `Factures`.`Notes`                  AS `FA_Notes`," & vbCrLf &
  "  `Factures`.`Memo`                   AS `FA_Memo`," & vbCrLf &
  "  `Factures`.`NomCourtier`            AS `FA_NomCourtier`," & vbCrLf &
  "  `Factures`.`RueCourtier`            AS `FA_RueCourtier`," & vbCrLf &
  "  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`," & vbCrLf &
  "  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`," & vbCrLf &
  "  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`," & vbCrLf &
  "  `Factures`.`TelCourtier`            AS `FA_TelCourtier`," & vbCrLf &
  "  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`," & vbCrLf &
  "  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`," & vbCrLf &
  "  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`," & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`," & vbCrLf &
  "  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`," & vbCrLf &
  "  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`," & vbCrLf &
  "  TRIM(`Factures`.`Province`)               AS `FA_Province`," & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`," & vbCrLf &
  "  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`," & vbCrLf &
  "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, " & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,''))))," & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme, " & vbCrLf &
  "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme, " & vbCrLf &
  "  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`," & vbCrLf &
  "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`," & vbCrLf &
  "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`," & vbCrLf &
  "  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`," & vbCrLf &
  "  ''                                  AS `Logo_Facture`," & vbCrLf &
  "  ''" & vbTab & vbTab & vbTab & vbTab & "      AS `Logo2_Facture`," & vbCrLf &
  "  ''                                  AS `InfoVersementBloc`," & vbCrLf &
  "  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`," & vbCrLf &
  "  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`," & vbCrLf &
  "  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`," & vbCrLf &
  "  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`," & vbCrLf &
  "  `Succursales`.`Adresse1`            AS `SU_Adresse1`," & vbCrLf &
  "  `Succursales`.`Adresse2`            AS `SU_Adresse2`," & vbCrLf &
  "  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`," & vbCrLf &
  "  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`," & vbCrLf &
  "  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`," & vbCrLf &
  "  `Succursales`.`TelFax`              AS `SU_TelFax`," & vbCrLf &
  "  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`," & vbCrLf &
  "  `Succursales`.`Courriel`            AS `SU_Courriel`," & vbCrLf &
  "  `Succursales`.`Website`             AS `SU_Website`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`," & vbCrLf &
  "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`," & vbCrLf &
  "  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`," & vbCrLf &
  "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`," & vbCrLf &
  "  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`," & vbCrLf &
  "  'Police No:' AS str_PolNo_FR," & vbCrLf &
  "  'Policy No:' AS str_PolNo_EN," & vbCrLf &
  "  'TPA' AS str_TPA_FR," & vbCrLf &
  "  'TPA' AS str_TPA_EN," & vbCrLf &
  "  'Taxable' AS str_Taxable_FR," & vbCrLf &
  "  'Taxable' AS str_Taxable_EN," & vbCrLf &
  "  'Annuel' AS str_Annuel_FR," & vbCrLf &
  "  'Annual' AS str_Annuel_EN," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN," & vbCrLf &
  "  C.FactNotifFR AS str_Notice_FR," & vbCrLf &
  "  C.FactNotifEN AS str_Notice_EN," & vbCrLf &
  "  C.OptionVersement_FR," & vbCrLf &
  "  C.OptionVersement_EN," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`," & vbCrLf &
  "  Employe.Nom AS EmployerNom," & vbCrLf &
  "  Employe.Prenom AS EmployerPrenom," & vbCrLf &
  "  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom," & vbCrLf &
  "  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom," & vbCrLf &
  "  Producteur.Nom AS ProducteurNom," & vbCrLf &
  "  Producteur.Prenom AS ProducteurPrenom," & vbCrLf &
  "  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom," & vbCrLf &
  "  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom," & vbCrLf &
  "  'Acompte' AS str_Acompte_FR," & vbCrLf &
  "  'down payment' AS str_Acompte_EN,  'Code Bancaire' AS str_CodeBank_FR,  'Bank Code' AS str_CodeBank_EN"" ;" & vbCrLf &
  "  " & vbCrLf &
  "  SET pRequete = 'FROM `Factures`" & vbCrLf &
  "        LEFT JOIN `Succursales`" & vbCrLf &
  "               ON `Factures`.`FKSucc` = `Succursales`.`ID`" & vbCrLf &
  "        LEFT JOIN `Genres` `G`" & vbCrLf &
  "               ON `Factures`.`FKGenre` = `G`.`PKGenre`" & vbCrLf &
  "        LEFT JOIN `DroitProducteurs` `DP`" & vbCrLf &
  "               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`" & vbCrLf &
  "        LEFT JOIN `LstMode` `TP`" & vbCrLf &
  "               ON `Factures`.`TypePol` = `TP`.`CodeFR`" & vbCrLf &
  "               OR `Factures`.`TypePol` = `TP`.`PKMode`" & vbCrLf &
  "        LEFT JOIN `Modules` `MD`" & vbCrLf &
  "               ON `Factures`.`Module` = `MD`.`PkModule`" & vbCrLf &
  "        LEFT JOIN `LstCodeSousCodes` `CO`" & vbCrLf &
  "               ON `Factures`.`Code` = `CO`.`Code`" & vbCrLf &
  "              AND `Factures`.`SousCode` = `CO`.`SousCode`" & vbCrLf &
  "        LEFT JOIN Polices AS Pol " & vbCrLf &
  "               ON Factures.FkFicheClient = Pol.FKFicheClient AND Factures.PKPolice = Pol.PoliceNum" & vbCrLf &
  "        LEFT JOIN CieDetails AS Cie " & vbCrLf &
  "               ON Pol.FKCie = Cie.PKCieDetail" & vbCrLf &
  "        LEFT JOIN Cabinets AS C" & vbCrLf &
  "               ON C.ID = Factures.FKCabinet" & vbCrLf &
  "        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser" & vbCrLf &
  "        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur' ;" & vbCrLf &
  "  IF TRIM(pChamps) = """" " & vbCrLf &
  "  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & vbCrLf &
  "  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & vbCrLf &
  "  END IF ;" & vbCrLf &
  "  PREPARE stmt FROM @pRequete ;" & vbCrLf &
  "  EXECUTE stmt ;" & vbCrLf &
  "END"})

        ' Both columns are added in one statement keyed on PopupFiltrer, and FiltrePopup is placed
        ' after it. Existing employees start with the filter off.
        G_DBConnection.AddColumnToTable("Employers", "PopupFiltrer", "ALTER TABLE `Employers` " & vbCrLf &
                                                                    "ADD COLUMN `PopupFiltrer` TINYINT(1) DEFAULT 0  NULL AFTER `PopUpTache`," & vbCrLf &
                                                                    "ADD COLUMN `FiltrePopup` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `PopupFiltrer`;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Runs the two 1.12.90 steps in this order.
    ''' </summary>
    Private Sub Changement_1_12_90()
        ' No Try block surrounds these calls, so an exception thrown by this step leaves the
        ' method at once and the second step does not run.
        ChangementMaxime_1_12_90()
        ' This step is reached only after the first one returns normally. Any change here that
        ' relies on schema or routines created by the first step must stay after it.
        ChangementDavid_1_12_90()
    End Sub

End Module
