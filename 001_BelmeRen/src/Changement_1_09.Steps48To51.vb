Partial Public Module Changement_1_09

    ''' <summary>
    ''' Builds the SP_V_FactureInfo procedure that returns invoice data for printing, registered at
    ''' the end under that name.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_48()

        ' Nothing here touches the database: the method only fills one Routine with the parameter
        ' list and the procedure body as MySQL text, then hands it to AddToDictio. Errors inside
        ' the body text therefore surface on the MySQL side, not when this VB compiles. Inside the
        ' body, the default column list is a double-quoted SQL literal because it contains
        ' single-quoted text. The finished statement is built in the user variable @pRequete
        ' because PREPARE takes its text only from a literal or a user variable, not from a
        ' DECLAREd local.
        Dim R As Routine
        ' The procedure concatenates its parts in the fixed order WHERE, GROUP BY, ORDER BY, which
        ' is the order SQL requires. A HAVING clause therefore has to go at the end of pGroup, and
        ' a LIMIT at the end of pOrder. Example: pChamps '', pWhere 'WHERE Factures.PKFacture =
        ' 12', pGroup 'GROUP BY Factures.PKFacture' and pOrder '' build 'Select <default list>
        ' FROM `Factures` ... WHERE Factures.PKFacture = 12 GROUP BY Factures.PKFacture ' with
        ' trailing spaces, which MySQL ignores.
        R = New Routine()
        ' The LstMode join matches TypePol against either CodeFR or PKMode, and the Polices join
        ' can match more than one row, so joined text is gathered with GROUP_CONCAT(DISTINCT ...)
        ' using ' / ' as the separator. Company names list the master policy's company first
        ' through Pol.IsMaster DESC. Without a GROUP BY in pGroup, the SUM and GROUP_CONCAT
        ' columns fold every matching invoice into a single result row.
        R.RoutineType = e_RoutineType.StoredProc
        ' pChamps replaces the whole default column list when it is not blank after TRIM. A NULL
        ' pChamps is not caught by the blank test, because comparing NULL gives NULL. It therefore
        ' takes the ELSE branch, where CONCAT then yields NULL as well.
        R.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' The procedure joins pWhere, pGroup and pOrder to the query with single spaces only. Each
        ' one must therefore carry its own WHERE, GROUP BY or ORDER BY keyword. An unused part
        ' must be an empty string, because CONCAT returns NULL when any argument is NULL, and a
        ' NULL text cannot be prepared.
        R.RoutineDefinition =
            "BEGIN" &
            "	  DECLARE pRequete TEXT ;" &
            "	  DECLARE pChampsDefault TEXT ;" &
            "	  SET pChampsDefault = """ &
            "	  `Factures`.`PKFacture`              AS `FA_PKFacture`," &
            "	  `Factures`.`FKCabinet`              AS `FA_FKCabinet`," &
            "	  `Factures`.`FKSucc`                 AS `FA_FKSucc`," &
            "	  `Factures`.`NoFacture`              AS `FA_NoFacture`," &
            "	  `Factures`.`NoPolice`               AS `FA_NoPolice`," &
            "	  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`," &
            "	  `Factures`.`PKUser`                 AS `FA_PKUser`," &
            "	  `Factures`.`FKProducteur`           AS `FA_FKProducteur`," &
            "	  `Factures`.`PKPolice`               AS `FA_PKPolice`," &
            "	  `Factures`.`FKGenre`                AS `FA_FKGenre`," &
            "	  `Factures`.`CodeImp`                AS `FA_CodeImp`," &
            "	  `Factures`.`Module`                 AS `FA_Module`," &
            "	  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`," &
            "	  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`," &
            "	  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`," &
            "	  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`," &
            "	  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`," &
            "	  `Factures`.`TypePol`                AS `FA_TypePol`," &
            "	  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`," &
            "	  `Factures`.`DateEff`                As `FA_DateEff`," &
            "	  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`," &
            "	  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`," &
            "	  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`," &
            "	  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`," &
            "	  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`," &
            "	  `Factures`.`Code`                   AS `FA_Code`," &
            "	  `Factures`.`SousCode`               AS `FA_SousCode`," &
            "	  `CO`.`DescFR`                       AS `CO_Desc_FR`," &
            "	  `CO`.`DescEN`                       AS `CO_Desc_EN`," &
            "	  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`," &
            "	  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`," &
            "	  `CO`.`NotesFR`                      AS `CO_Notes_FR`," &
            "	  `CO`.`NotesEN`                      AS `CO_Notes_EN`," &
            "	  CAST(CONCAT(SUM(`Factures`.`Acompte`),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`," &
            "	  CAST(CONCAT(SUM(`Factures`.`Montant`),' $') AS CHAR CHARSET utf8) AS `FA_Montant`," &
            "	  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`," &
            "	  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`," &
            "	  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`," &
            "	  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`," &
            "	  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`," &
            "	  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`," &
            "	  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`," &
            "	  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`," &
            "	  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`," &
            "	  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`," &
            "	  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + `Factures`.`Acompte`),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`," &
            "	  SUM(`Factures`.`Total`) AS `FA_TotalDec`," &
            "	  CAST(CONCAT(FORMAT(SUM(`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`," &
            "	  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`," &
            "	  CAST(IF(SUM(`Factures`.`TaxableTotal`)<>SUM(`Factures`.`MontantTotal`), CONCAT(FORMAT(SUM(`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`," &
            "	  IF(SUM(`Factures`.`TaxableTotal`) < 0, CAST(IF(SUM(`Factures`.`TaxableTotal`)<>SUM(`Factures`.`MontantTotal`), CONCAT(FORMAT(SUM(`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`," &
            "	  IF(SUM(`Factures`.`TaxableTotal`) > 0, CAST(IF(SUM(`Factures`.`TaxableTotal`)<>SUM(`Factures`.`MontantTotal`), CONCAT(FORMAT(SUM(`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`," &
            "	  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`," &
            "	  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`," &
            "	  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`," &
            "	  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`," &
            "	  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`," &
            "	  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`," &
            "	  CAST(CONCAT(SUM(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`," &
            "	  CAST(CONCAT(SUM(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`," &
            "	  `Factures`.`IntM`                   AS `FA_IntM`," &
            "	  `Factures`.`IntA`                   AS `FA_IntA`," &
            "	  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`," &
            "	  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`," &
            "	  `Factures`.`OptionHon`              AS `FA_OptionHon`," &
            "	  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`," &
            "	  `Factures`.`Commentaire`            AS `FA_Commentaire`," &
            "	  `Factures`.`Notes`                  AS `FA_Notes`," &
            "	  `Factures`.`Memo`                   AS `FA_Memo`," &
            "	  `Factures`.`NomCourtier`            AS `FA_NomCourtier`," &
            "	  `Factures`.`RueCourtier`            AS `FA_RueCourtier`," &
            "	  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`," &
            "	  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`," &
            "	  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`," &
            "	  `Factures`.`TelCourtier`            AS `FA_TelCourtier`," &
            "	  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`," &
            "	  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`," &
            "	  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`," &
            "	  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`," &
            "	  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`," &
            "	  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`," &
            "	  TRIM(`Factures`.`Province`)               AS `FA_Province`," &
            "	  TRIM(CONCAT(IFNULL(`Factures`.`Ville`,''),',',IFNULL(`Factures`.`Province`,''))) AS `FA_VilleProv`," &
            "	  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`," &
            "	  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`," &
            "	  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`," &
            "	  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`," &
            "	  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`," &
            "	  ''                                  AS `Logo_Facture`," &
            "	  ''                                  AS `InfoVersementBloc`," &
            "	  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`," &
            "	  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`," &
            "	  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`," &
            "	  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`," &
            "	  `Succursales`.`Adresse1`            AS `SU_Adresse1`," &
            "	  `Succursales`.`Adresse2`            AS `SU_Adresse2`," &
            "	  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`," &
            "	  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`," &
            "	  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`," &
            "	  `Succursales`.`TelFax`              AS `SU_TelFax`," &
            "	  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`," &
            "	  `Succursales`.`Courriel`            AS `SU_Courriel`," &
            "	  `Succursales`.`Website`             AS `SU_Website`," &
            "	  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`," &
            "	  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`," &
            "	  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`," &
            "	  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`," &
            "	  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`," &
            "	  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`," &
            "	  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`," &
            "	  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`," &
            "	  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`," &
            "	  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`," &
            "	  'Police No:' AS str_PolNo_FR," &
            "	  'Policy No:' AS str_PolNo_EN," &
            "	  'TPA' AS str_TPA_FR," &
            "	  'TPA' AS str_TPA_EN," &
            "	  'Taxable' AS str_Taxable_FR," &
            "	  'Taxable' AS str_Taxable_EN," &
            "	  'Annuel' AS str_Annuel_FR," &
            "	  'Annual' AS str_Annuel_EN," &
            "	  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR," &
            "	  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN," &
            "	  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR," &
            "	  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN," &
            "	  C.FactNotifFR AS str_Notice_FR," &
            "	  C.FactNotifEN AS str_Notice_EN," &
            "	  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`," &
            "	  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`," &
            "	  'Voir option de versement en annexe' AS OptionVersement_FR," &
            "	  'See attached payment option' AS OptionVersement_EN," &
            "	  Employe.Nom AS EmployerNom," &
            "	  Employe.Prenom AS EmployerPrenom," &
            "	  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom," &
            "	  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom," &
            "	  Producteur.Nom AS ProducteurNom," &
            "	  Producteur.Prenom AS ProducteurPrenom," &
            "	  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom," &
            "	  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom," &
            "	  'Acompte' AS str_Acompte_FR," &
            "	  'down payment' AS str_Acompte_EN," &
            "  'Code Bancaire' AS str_CodeBank_FR," &
            "  'Bank Code' AS str_CodeBank_EN"" ;" &
            "	  " &
            "	  SET pRequete = 'FROM `Factures`" &
            "	        LEFT JOIN `Succursales`" &
            "	               ON `Factures`.`FKSucc` = `Succursales`.`ID`" &
            "	        LEFT JOIN `Genres` `G`" &
            "	               ON `Factures`.`FKGenre` = `G`.`PKGenre`" &
            "	        LEFT JOIN `DroitProducteurs` `DP`" &
            "	               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`" &
            "	        LEFT JOIN `LstMode` `TP`" &
            "	               ON `Factures`.`TypePol` = `TP`.`CodeFR`" &
            "	               OR `Factures`.`TypePol` = `TP`.`PKMode`" &
            "	        LEFT JOIN `Modules` `MD`" &
            "	               ON `Factures`.`Module` = `MD`.`PkModule`" &
            "	        LEFT JOIN `LstCodeSousCodes` `CO`" &
            "	               ON `Factures`.`Code` = `CO`.`Code`" &
            "	              AND `Factures`.`SousCode` = `CO`.`SousCode`" &
            "	        LEFT JOIN Polices AS Pol " &
            "	               ON Factures.FkFicheClient = Pol.FKFicheClient AND Factures.PKPolice = Pol.PoliceNum" &
            "	        LEFT JOIN CieDetails AS Cie " &
            "	               ON Pol.FKCie = Cie.PKCieDetail" &
            "	        LEFT JOIN Cabinets AS C" &
            "	               ON C.ID = Factures.FKCabinet" &
            "	        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser" &
            "	        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur' ;" &
            "" &
            "	  IF TRIM(pChamps) = """" " &
            "	  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" &
            "	  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" &
            "	  END IF ;" &
            "	  PREPARE stmt FROM @pRequete ;" &
            "	  EXECUTE stmt ;" &
            "	END"


        ' Money totals in the default list are formatted with FORMAT(x,2) and a ' $' suffix, so a
        ' sum of 1234.5 prints as '1,234.50 $'. FA_Acompte and FA_Montant skip FORMAT and keep the
        ' raw decimal text. Each Credit and Debit or Dedit pair splits one total by sign: a
        ' Montant sum of -25.5 gives FA_MontantCredit '-25.50 $' and an empty FA_MontantDebit. The
        ' Taxe, Taxable, HonTotal and FDMontant pairs test strictly on both sides, so a zero total
        ' leaves both of their columns empty, while a zero Montant goes to Debit.
        R.ChangeTab = True
        ' Taxable totals print only when they differ from the matching Montant total, and HonTotal
        ' and FDMontant print only when non-zero. FDMontant is rounded to two places first, so a
        ' sum of 0.004 counts as zero and also empties str_Frais_FR and str_Frais_EN. Reference
        ' joins the client and policy keys, so client 42 and policy 7 give 'C42P7'. CodeBank_Cli
        ' pads the client key to five digits, giving '00042', and LPAD cuts a longer key to its
        ' first five characters. FA_NomAssureIfDiff is empty when the trimmed insured and client
        ' names are equal.
        AddToDictio("SP_V_FactureInfo", R)

    End Sub

    ''' <summary>
    ''' The column name is passed apart from the ALTER text, which repeats it, so both must name the
    ''' same column. Salutation is nullable and has no DEFAULT, so rows already in EtiquettePrint
    ''' get NULL in it.
    ''' </summary>
    Private Sub ChangementsKevin_1_9_48()
        ' AFTER PrenomNomAssure requires that column to exist in EtiquettePrint, or MySQL rejects
        ' the ALTER.
        G_DBConnection.AddColumnToTable("EtiquettePrint",
                                        "Salutation",
                                        "ALTER TABLE EtiquettePrint ADD Salutation VARCHAR(100) AFTER PrenomNomAssure;",
                                        True,
                                        "DATABASE()")
    End Sub

    ''' <summary>
    ''' Runs the two 1.9.50 steps. Maxime's step only alters Cabinets, while Kevin's touches
    ''' DroitAdministrateurs, LstStatut and Succursales, so neither step depends on what the other
    ''' adds.
    ''' </summary>
    Private Sub Changements_1_9_50()
        ChangementMaxime_1_9_50()
        ChangementKevin_1_9_50()
    End Sub

    ''' <summary>
    ''' TINYINT(2) keeps the full TINYINT range of -128 to 127; the 2 is only a display width.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_50()
        ' Existing rows receive the default 0 when the column is added. ModeNoteAttention must
        ' already exist for the AFTER clause.
        G_DBConnection.AddColumnToTable("Cabinets",
                                        "NouvelPolPlusDunAnTousPareil",
                                        "ALTER TABLE `Cabinets` ADD COLUMN `NouvelPolPlusDunAnTousPareil` " &
                                            "TINYINT(2) DEFAULT 0 NULL AFTER `ModeNoteAttention`;",
                                        True,
                                        "DATABASE()")


    End Sub

    ''' <summary>
    ''' Four changes run in order here. The only dependency among them is that D_Gestion--EtatCivil
    ''' is placed after D_Gestion--Salutation; the LstStatut seeding and the Succursales column
    ''' stand on their own. Both DroitAdministrateurs columns are nullable with a 0 default, so
    ''' existing rows read 0 in them.
    ''' </summary>
    Private Sub ChangementKevin_1_9_50()
        ' Hyphens are not allowed in unquoted MySQL identifiers, so this column name must stay in
        ' backticks in every query.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs",
"D_Gestion--Salutation",
"ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--Salutation` " &
    "TINYINT(1) DEFAULT 0  NULL AFTER `D_Gestion--ModeDeFacturation`;",
True,
"DATABASE()")

        ' The status order is seeded only when no row has a CustomOrdre yet. The default order
        ' then follows PKStatut, and any order already set is left alone. On an empty table both
        ' counts are 0, the test passes and the UPDATE changes nothing.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LstStatut WHERE CustomOrdre IS NULL", 0) = _
           G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LstStatut", 0) Then
            ' Example: with five statuses whose CustomOrdre values are all NULL, both counts are
            ' 5, so each row gets its own PKStatut, and the row with PKStatut 3 gets 3. If even
            ' one row already has an order, the counts are 4 and 5, nothing is written, and the
            ' four NULL rows stay NULL.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE LstStatut SET CustomOrdre = PKStatut")
        End If

        ' Placed AFTER `D_Gestion--Salutation`, so it must run after that column is added above.
        ' MySQL rejects AFTER on a column that does not exist.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs",
"D_Gestion--EtatCivil",
"ALTER TABLE `DroitAdministrateurs` " &
    " ADD COLUMN `D_Gestion--EtatCivil` TINYINT(1) DEFAULT 0  NULL AFTER `D_Gestion--Salutation`;",
True,
"DATABASE()")

        ' The ALTER and the UPDATE are sent as one string, so both run only if the connection
        ' accepts several statements per command. The UPDATE sets every branch to 1, the same
        ' value as the column default.
        G_DBConnection.AddColumnToTable("Succursales",
"AfficherBoutonTelephoneFicheClient",
"ALTER TABLE `Succursales` " &
    "ADD COLUMN `AfficherBoutonTelephoneFicheClient` TINYINT(1) DEFAULT 1  NULL AFTER `OrdreNomPrenomReleveCompte`;" &
    " UPDATE Succursales SET AfficherBoutonTelephoneFicheClient = 1;",
True,
"DATABASE()")
    End Sub

    ''' <summary>
    ''' Runs the three 1.9.51 steps in this order. Maxime's step reads and writes only rows of
    ''' Rapports.
    ''' </summary>
    Private Sub Changements_1_9_51()
        ChangementMaxime_1_9_51()
        ChangementStoredProc_1_9_51()
        ChangementKevin_1_9_51()
    End Sub

    ''' <summary>
    ''' Makes two independent changes to Rapports: it adds the FraisDetaillie report when that
    ''' report is missing, then rewrites the SelectColumns text of Payable_Ass when it differs. The
    ''' inserted row names SP_V_FraisDetaillie in its Tables column and is stored with FKCabinet 0
    ''' and Actif 1. The French descriptions contain accented letters, so the connection's character
    ''' set must carry them for the text to be stored as written.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_51()
        ' The report is inserted only when no row with Ident FraisDetaillie exists, so rerunning
        ' this step adds no duplicate.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'FraisDetaillie'") = 0 Then
            ' Values are positional and must stay aligned with the column list. VB leaves \r\n
            ' untouched, so with MySQL's default backslash escaping, ChampSuccName is stored with
            ' two carriage return and line feed pairs after O.FKSuccursale.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` " &
                                                  "(`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, " &
                                                  "`ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, " &
                                                  "`DateDefault`, `TypeRapport`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, " &
                                                  "`ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " &
                                                  " VALUES " &
                                                  "('0','FraisDetaillie','Détail des frais','Detailed fees','Liste du détail des frais','Detailed fees list'," &
                                                  "'UserPrenomNom,ProdPrenomNom,PrenomNom,FKClient,FkPolice,DatePeriode,DateOp,DateEff,Montant,DescEN,DescFR',NULL,NULL,'SP_V_FraisDetaillie',NULL,NULL,NULL,'Limit 18446744073709551515',NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,User,Module,Succursale','ChampDatePerName','Evroren','O.FKSuccursale\r\n\r\n" &
                                                  "','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2014-06-16 15:29:15');")

        End If
        ' The stored text must match this literal exactly, including its line breaks and the
        ' trailing spaces after `O`.`DateEff`, and Ci.NomCourtFR,. Any difference triggers the
        ' rewrite below. If this literal and the value written below ever differ, the update
        ' repeats on every run.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'Payable_Ass'") <>
            "Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
O.`TauxComiComp` AS TauxComiComp,
`MontantComiComp`,
IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable,
Ci.NomCourtFR, 
Ci.NomCourtEN" Then
            ' Ceci vient corrigé l'ancien rapport 
            Dim values As New Dictionary(Of String, String)
            ' Must stay character for character equal to the comparison text above.
            values.Add("SelectColumns", "Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
O.`TauxComiComp` AS TauxComiComp,
`MontantComiComp`,
IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable,
Ci.NomCourtFR, 
Ci.NomCourtEN")
            ' Only SelectColumns is written, and the other columns of the Payable_Ass row keep
            ' their values. The WHERE text matches by Ident alone, so every row with that Ident
            ' receives the same text. Both literals sit in this file with the same layout, so
            ' their embedded line breaks match each other. A second run therefore finds the text
            ' equal and skips this update.
            G_DBConnection.Update("Rapports", values, "Ident = 'Payable_Ass'", False)
        End If

    End Sub

End Module
