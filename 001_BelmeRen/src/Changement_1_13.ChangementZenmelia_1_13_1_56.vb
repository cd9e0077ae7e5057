Partial Public Module Changement_1_13

    ''' <summary>
    ''' The steps run in order. Later ALTERs on PolicesMovement and FicheClientMovement depend on
    ''' the CREATE calls before them.
    ''' </summary>
    Private Sub ChangementZenmelia_1_13_1_56()
        ' lstFKPolice is TEXT, so one row carries a whole list of policy keys. UpdateDate fills
        ' itself on insert.
        G_DBConnection.CreateTableWhitSql("PolicesMovement", "CREATE TABLE `PolicesMovement`(  
  `PKPolicesMovement` INT(11) NOT NULL AUTO_INCREMENT,
  `lstFKPolice` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  `FKSuccursaleOri` INT(11),
  `FKRegroupementDeCiesOri` INT(11),
  `FKSuccursaleVers` INT(11),
  `FKRegroupementDeCiesVers` INT(11),
  `FKEmployer` INT(11),
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKPolicesMovement`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' DEFAULT 1 is applied to existing rows when the column is added, so every branch already
        ' present stays Actif.
        G_DBConnection.AddColumnToTable("Succursales", "Actif", "ALTER TABLE `Succursales` ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL", True, "DATABASE()")
        ' The later CHANGE step refers to FKSuccOri and FKSuccNew exactly as they are spelled
        ' here, so these two columns must keep these names in this CREATE, or that rename has no
        ' columns to act on. LstFKFicheClient, like lstFKPolice in PolicesMovement, holds a whole
        ' list of client-file keys in one TEXT row, and since it is not NOT NULL it may be left
        ' NULL. The timestamp column here is DateUpdate, not UpdateDate as in the other new
        ' tables, so queries over both movement tables must use each table's own column name.
        G_DBConnection.CreateTableWhitSql("FicheClientMovement", "CREATE TABLE `FicheClientMovement`(  
  `PKFicheClientMovement` INT(11) NOT NULL AUTO_INCREMENT,
  `LstFKFicheClient` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  `FKSuccOri` INT(11),
  `FKSuccNew` INT(11),
  `FKEmployer` INT(11),
  `DateUpdate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKFicheClientMovement`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' DECIMAL(5,2) limits TauxCommission to -999.99 through 999.99. New rows start Actif.
        G_DBConnection.CreateTableWhitSql("SurchargeTauxProd", "CREATE TABLE `SurchargeTauxProd`(  
  `PKSurchargeTauxProd` INT(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT(11),
  `FKRegroupementDeCies` INT(11),
  `FKModule` INT(11),
  `FKType` INT(11),
  `TauxCommission` DECIMAL(5,2),
  `Actif` TINYINT(1) DEFAULT 1,
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKSurchargeTauxProd`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' This must stay after the CREATE of PolicesMovement. The ENUM accepts only 'Polices' or
        ' 'FicheClient', and rows written before it stay NULL.
        G_DBConnection.AddColumnToTable("PolicesMovement", "Type", "ALTER TABLE `PolicesMovement` ADD COLUMN `Type` ENUM('Polices','FicheClient') NULL AFTER `FKEmployer`;", True, "DATABASE()")
        ' The default of 0 leaves existing administrators without this right until it is granted.
        ' The double hyphen in the name means it must be backquoted in every query.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--UtilitaireAdmin", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--UtilitaireAdmin` TINYINT(1) DEFAULT 0 NULL AFTER `UpdateDate`;", True, "DATABASE()")
        ' This renames FKSuccOri and FKSuccNew to FKSuccursaleOri and FKSuccursaleVers, matching
        ' the column names of PolicesMovement. It has to run after the CREATE of
        ' FicheClientMovement above. The second argument is the new name, not a column being
        ' added.
        G_DBConnection.AddColumnToTable("FicheClientMovement", "FKSuccursaleOri", "ALTER TABLE `FicheClientMovement`   
  CHANGE `FKSuccOri` `FKSuccursaleOri` INT(11) NULL,
  CHANGE `FKSuccNew` `FKSuccursaleVers` INT(11) NULL;", True, "DATABASE()")
        ' The RechercheSurCreation column must already exist for AFTER. Existing Cabinets rows
        ' start at 0.
        G_DBConnection.AddColumnToTable("Cabinets", "LoggerNoteAttentionPopup", "ALTER TABLE `Cabinets` ADD COLUMN `LoggerNoteAttentionPopup` TINYINT(1) DEFAULT 0 NULL AFTER `RechercheSurCreation`;", True, "DATABASE()")
        ' A value of 0, not NULL, marks a note that has not been moved to the tasks, so existing
        ' notes read as not transferred.
        G_DBConnection.AddColumnToTable("NoteAttentions", "FKTache", "ALTER TABLE `NoteAttentions` ADD COLUMN `FKTache` INT(11) DEFAULT 0 NULL COMMENT 'Savoir si transfere dans les taches';", True, "DATABASE()")


        'NePasCorriger
        G_DBConnection.AddColumnToTable("Factures", "NePasCorriger", "ALTER TABLE `Factures` ADD COLUMN `NePasCorriger` TINYINT(1) DEFAULT 0 NULL; UPDATE Factures SET NePasCorriger = TRUE;", True, "DATABASE()")
        ' One Routine value carries the stored procedure defined below: it is reset with Nothing,
        ' each field is then set in turn, and the finished value is handed to AddToDictio under
        ' the name SP_V_FactureInfo.
        Dim Routine As Routine

        '----------------------------------------
        'SP_V_FactureInfo
        '----------------------------------------
        Routine = Nothing
        Routine.ChangeTab = False
        ' StoredProc is the kind that fits this body because it builds its query text at run time
        ' and runs it with PREPARE and EXECUTE, which MySQL accepts in a stored procedure but not
        ' in a stored function, and because it returns a row set to the caller rather than a
        ' single value.
        Routine.RoutineType = e_RoutineType.StoredProc
        ' These four TEXT parameters are the only inputs the body reads.
        Routine.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' The query is built from the column list, the FROM clause with its LEFT JOINs, then
        ' pWhere, pGroup and pOrder added as they are, with single spaces between, so callers pass
        ' whole clauses with their keywords, such as 'WHERE ...', or an empty string. When pChamps
        ' trims to an empty string, the default list in pChampsDefault is used. CONCAT returns
        ' NULL if any part is NULL, so each parameter needs a string, not NULL. Credit and debit
        ' columns follow the sign of SUM(Montant): a Montant of 90 with RabaisPourcent 10 gives
        ' FA_MontantDebit 100.00 $ and FA_RabaisDebit -10.00 $.
        Routine.RoutineDefinition = "BEGIN
  DECLARE pRequete TEXT ;
  DECLARE pChampsDefault TEXT ;
  SET pChampsDefault = ""
  `Factures`.`PKFacture`              AS `FA_PKFacture`,
  `Factures`.`FKCabinet`              AS `FA_FKCabinet`,
  `Factures`.`FKSucc`                 AS `FA_FKSucc`,
  `Factures`.`NoFacture`              AS `FA_NoFacture`,
  `Factures`.`NoPolice`               AS `FA_NoPolice`,
  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`,
  `Factures`.`PKUser`                 AS `FA_PKUser`,
  `Factures`.`FKProducteur`           AS `FA_FKProducteur`,
  `Factures`.`PKPolice`               AS `FA_PKPolice`,
  `Factures`.`FKGenre`                AS `FA_FKGenre`,
  `Factures`.`CodeImp`                AS `FA_CodeImp`,
  `Factures`.`Module`                 AS `FA_Module`,
  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`,
  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`,
  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`,
  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`,
  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`,
  `Factures`.`TypePol`                AS `FA_TypePol`,
  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`,
  `Factures`.`DateEff`                As `FA_DateEff`,
  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`,
  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`,
  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`,
  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`,
  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`,
  `Factures`.`Code`                   AS `FA_Code`,
  `Factures`.`SousCode`               AS `FA_SousCode`,
  `CO`.`DescFR`                       AS `CO_Desc_FR`,
  `CO`.`DescEN`                       AS `CO_Desc_EN`,
  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`,
  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`,
  `CO`.`NotesFR`                      AS `CO_Notes_FR`,
  `CO`.`NotesEN`                      AS `CO_Notes_EN`,
  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`,
  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`,
  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`,
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'%')) AS `RabaisText_FR`,
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'%')) AS `RabaisText_EN`,  
  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisCredit`,
  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisDebit`,  
  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`,
  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`,
  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`,
  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`,
  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`,
  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`,
  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`,
  SUM(`Factures`.`Total`) AS `FA_TotalDec`,
  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`,
  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`,
  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`,
  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`,
  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`,
  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`,
  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`,
  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`,
  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`,
  CAST(CONCAT(SUM(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`,
  CAST(CONCAT(SUM(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`,
  `Factures`.`IntM`                   AS `FA_IntM`,
  `Factures`.`IntA`                   AS `FA_IntA`,
  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`,
  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`,
  `Factures`.`OptionHon`              AS `FA_OptionHon`,
  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`,
  `Factures`.`Commentaire`            AS `FA_Commentaire`,
  `Factures`.`Notes`                  AS `FA_Notes`,
  `Factures`.`Memo`                   AS `FA_Memo`,
  `Factures`.`NomCourtier`            AS `FA_NomCourtier`,
  `Factures`.`RueCourtier`            AS `FA_RueCourtier`,
  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`,
  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`,
  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`,
  `Factures`.`TelCourtier`            AS `FA_TelCourtier`,
  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`,
  IFNULL(`Factures`.`NePasCorriger`,FALSE)	AS `FA_NePasCorriger`,
  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`,
  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`,
  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`,
  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`,
  TRIM(`Factures`.`Province`)               AS `FA_Province`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`,
  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`,
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, 
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')))),
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme, 
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme, 
  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`,
  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`,
  ''                                  AS `Logo_Facture`,
  ''				                   AS `Logo2_Facture`,
  ''                                  AS `InfoVersementBloc`,
  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`,
  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`,
  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`,
  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`,
  `Succursales`.`Adresse1`            AS `SU_Adresse1`,
  `Succursales`.`Adresse2`            AS `SU_Adresse2`,
  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`,
  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`,
  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`,
  `Succursales`.`TelFax`              AS `SU_TelFax`,
  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`,
  `Succursales`.`Courriel`            AS `SU_Courriel`,
  `Succursales`.`Website`             AS `SU_Website`,
  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`,
  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`,
  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`,
  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`,
  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`,
  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`,
  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`,
  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`,
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`,
  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`,
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`,
  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`,
  'Police No:' AS str_PolNo_FR,
  'Policy No:' AS str_PolNo_EN,
  'TPA' AS str_TPA_FR,
  'TPA' AS str_TPA_EN,
  'Taxable' AS str_Taxable_FR,
  'Taxable' AS str_Taxable_EN,
  'Annuel' AS str_Annuel_FR,
  'Annual' AS str_Annuel_EN,
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR,
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN,
  C.FactNotifFR AS str_Notice_FR,
  C.FactNotifEN AS str_Notice_EN,
  C.OptionVersement_FR,
  C.OptionVersement_EN,
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`,
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`,
  Employe.Nom AS EmployerNom,
  Employe.Prenom AS EmployerPrenom,
  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom,
  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom,
  Producteur.Nom AS ProducteurNom,
  Producteur.Prenom AS ProducteurPrenom,
  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom,
  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom,
  'Acompte' AS str_Acompte_FR,
  'down payment' AS str_Acompte_EN,  'Code Bancaire' AS str_CodeBank_FR,  'Bank Code' AS str_CodeBank_EN"" ;
  
  SET pRequete = 'FROM `Factures`
        LEFT JOIN `Succursales`
               ON `Factures`.`FKSucc` = `Succursales`.`ID`
        LEFT JOIN `Genres` `G`
               ON `Factures`.`FKGenre` = `G`.`PKGenre`
        LEFT JOIN `DroitProducteurs` `DP`
               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`
        LEFT JOIN `LstMode` `TP`
               ON `Factures`.`TypePol` = `TP`.`CodeFR`
               OR `Factures`.`TypePol` = `TP`.`PKMode`
        LEFT JOIN `Modules` `MD`
               ON `Factures`.`Module` = `MD`.`PkModule`
        LEFT JOIN `LstCodeSousCodes` `CO`
               ON `Factures`.`Code` = `CO`.`Code`
              AND `Factures`.`SousCode` = `CO`.`SousCode`
        LEFT JOIN Polices AS Pol 
               ON Factures.FkFicheClient = Pol.FKFicheClient
               AND Factures.PKPolice = Pol.PoliceNum
        LEFT JOIN CieDetails AS Cie 
               ON Pol.FKCie = Cie.PKCieDetail
        LEFT JOIN Cabinets AS C
               ON C.ID = Factures.FKCabinet
        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser
        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur' ;
  IF TRIM(pChamps) = """" 
  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;
  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;
  END IF ;
  PREPARE stmt FROM @pRequete ;
  EXECUTE stmt ;
END"
        ' The body above holds no parameter list; the parameters come from RoutineVariables.
        AddToDictio("SP_V_FactureInfo", Routine)

        ' Each client file gets one row counting its policies by FKStatusPolice: 2, 3 or 4
        ' together, 5 and 6. HAVING keeps files with no policy in status 3 or 4. The inner joins
        ' drop files with no policy at all, and files whose FKEmploye has no Employers row.
        G_DBConnection.addRapport("NoActivePolice", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)
values('0','NoActivePolice','Aucune Police Active','Aucune Police Active','Aucune Police Active','Aucune Police Active','PKFicheClient,NomClient,NomProd,NbAnnul,NbActif,NbCote,NbProp,DerniereDateFinfContrat','PKFicheClient,NomClient,NomProd,NbAnnul,NbActif,NbCote,NbProp,DerniereDateFinfContrat','FC.`PKFicheClient`,\r\nTRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,\'\')),\' \',TRIM(IFNULL(C.`Nom`,\'\')))) AS NomClient,\r\nTRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')),\' \',TRIM(IFNULL(E.`Nom`,\'\')))) AS NomProd,\r\nSUM(IF(P.`FKStatusPolice` = 2,1,0)) AS NbAnnul,\r\nSUM(IF(P.`FKStatusPolice` IN (3,4),1,0)) AS NbActif,\r\nSUM(IF(P.`FKStatusPolice` = 5,1,0)) AS NbCote,\r\nSUM(IF(P.`FKStatusPolice` = 6,1,0)) AS NbProp,\r\nMAX(P.`DateEcheance`) AS DerniereDateFinfContrat','FicheClient AS FC\r\nJOIN Polices AS P\r\n  ON P.`FKFicheClient` = FC.`PKFicheClient`\r\nJOIN Clients AS C\r\n  ON C.`PKClient` = FC.`FKClient`\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = FC.`FKEmploye`',NULL,'GROUP BY FC.`PKFicheClient`','HAVING NbActif = 0',NULL,NULL,NULL,NULL,NULL,'Producteur','ChampDateEffName','Evroren',NULL,'FC.FKSucc','FC.FKModule','P.DateEffective',NULL,NULL,NULL,'FC.FKEmploye',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-04-18 13:43:21');")
        ' The first-year window runs from the day of a non-reversed operation with Code 'N' up to
        ' 12 months later, with that end day excluded. Each such 'N' operation of a policy opens
        ' its own window, and an operation falling in several windows is summed once per window.
        ' Only code/subcode rows with GroupFacture set are counted, and DateNouvel is the earliest
        ' operation date inside the window.
        G_DBConnection.addRapport("FirstYear", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','FirstYear','Montant premiere annee','Montant premiere annee','Montant premiere annee','Montant premiere annee',NULL,NULL,'O.`FKClient`,\r\nO.`FkPolice`,\r\nSUM(O.MontantBrut) AS Prime,\r\nSUM(O.`MontantTaxe`) AS Taxe,\r\nSUM(O.`Honoraire`) AS Honoraire,\r\nSUM(O.`FDMontant`) AS Frais,\r\nSUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS Total,\r\nMIN(O.`DateEff`) AS DateNouvel','Operation AS O\r\nJOIN (SELECT DateEff, FKClient, FkPolice\r\n	FROM Operation\r\n	WHERE `Code` = \'N\'\r\n	AND NOT Renverse) AS OO\r\n  ON OO.FKClient = O.`FKClient`\r\n  AND OO.FkPolice = O.`FkPolice`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.`FKCodeSousCode`','LCSC.GroupFacture\r\n  AND O.`DateEff` >= DATE(OO.DateEff)\r\n  AND O.`DateEff` < ADDDATE(DATE(OO.DateEff), INTERVAL 12 MONTH)','GROUP BY O.`FKClient`, O.`FkPolice`',NULL,'ORDER BY O.`FKClient`, O.`FkPolice`',NULL,NULL,NULL,NULL,'Producteur,Assureur,Module,Succursale',NULL,'Evroren',NULL,'O.FKSuccursale','O.FKModule',NULL,NULL,NULL,NULL,'O.PkProducteur',NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-04-18 15:57:12');")
        ' End Rapport 
        G_DBConnection.AddColumnToTable("Taches", "InformWhenCompleted", "ALTER TABLE `Taches` ADD COLUMN `InformWhenCompleted` INT(11) DEFAULT 0 NULL COMMENT 'FKEmployer de l\'employer qui genere la tache et demande de ce faire informer un coup la tache complete.' AFTER `IsQuestionnaire`;", True, "DATABASE()")
        ' The insert runs only when no subtype with CodeType 'InformMe' exists, so repeating this
        ' step adds no duplicate. It goes with the InformWhenCompleted column above, which holds
        ' the FKEmployer to notify and uses 0 for none.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TachesSousType WHERE CodeType = 'InformMe'") = 0 Then
            ' CodeType 'InformMe' is the value the COUNT above looks for, so it must stay the same
            ' in both places, or each run would insert another row. UpdateDate gets a fixed value
            ' rather than the time of the insert, and the FR and EN names give the subtype a label
            ' in each language.
            G_DBConnection.ExecuteNonQueryDistant("insert into `TachesSousType` (`NomSousTypeFR`, `FkType`, `NomSousTypeEN`, `CodeType`, `Actif`, `UpdateDate`) 
values('Complété','4','Completed','InformMe','1','1900-01-01 00:00:00');")
        End If
    End Sub


End Module
