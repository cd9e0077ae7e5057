Partial Public Module Changement_1_10

    ''' <summary>
    ''' Builds two MySQL stored procedure definitions, SP_V_FactureInfo and SP_V_FicheClientDetail,
    ''' as Routine objects and hands each one to AddToDictio under the procedure's name. For each
    ''' one it sets the routine type, the parameter list and the body text. Both bodies follow one
    ''' pattern: a large default column list, a fixed FROM clause built from LEFT JOINs, and a
    ''' SELECT assembled from four TEXT arguments and run with PREPARE and EXECUTE. The embedded SQL
    ''' is plain string content, so the VB compiler never checks it.
    ''' </summary>
    Private Sub ChangementStoredProc_1_10_67()

        ' SP_V_FactureInfo
        Dim varRoutine As New mEvroren.Routine
        ' ChangeTab is set explicitly to False here and again for the second routine below, so
        ' keep the two in step if either is changed.
        varRoutine.ChangeTab = False
        ' Declared as a stored procedure because the body builds SQL text and runs it with PREPARE
        ' and EXECUTE, which MySQL allows in procedures but not in stored functions or triggers.
        ' PREPARE ... FROM accepts only a string literal or a user variable, which is why the
        ' finished text goes into @pRequete rather than the local pRequete. As a session variable,
        ' @pRequete still holds the last query text after the call ends.
        varRoutine.RoutineType = e_RoutineType.StoredProc
        ' The parameters are declared in the order pWhere, pOrder, pChamps, pGroup, and callers
        ' pass arguments in that order. The body joins them in a different order: WHERE text, then
        ' GROUP text, then ORDER text. Each argument must therefore carry its own keyword, e.g.
        ' pWhere = 'WHERE Factures.NoFacture = 1001', pGroup = 'GROUP BY Factures.NoFacture',
        ' pOrder = ''. An unused clause must be an empty string, not NULL, because MySQL CONCAT
        ' returns NULL when any argument is NULL and PREPARE then gets no statement text.
        varRoutine.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' Each "" in the VB text becomes one " in SQL, so pChampsDefault is a double-quoted MySQL
        ' string and TRIM(pChamps) = "" tests for a blank list. Only a blank list uses the
        ' defaults; otherwise pChamps replaces them wholly but still runs against the fixed FROM
        ' and its aliases. Sums become text: SUM(Montant) = -1234.5 gives '-1,234.50 $' in
        ' FA_MontantCredit and '' in FA_MontantDebit. A zero sum lands in Debit via >=, while the
        ' TaxeMontan, Taxable, HonTotal and FDMontant pairs use strict < and >, so zero fills
        ' neither. LPAD turns FkFicheClient 42 into '00042' and cuts 123456 to '12345'.
        varRoutine.RoutineDefinition = "BEGIN
  DECLARE pRequete TEXT ;
  DECLARE pChampsDefault TEXT ;
  SET pChampsDefault = """ & "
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
  CAST(CONCAT(SUM(`Factures`.`Acompte`),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`,
  CAST(CONCAT(SUM(`Factures`.`Montant`),' $') AS CHAR CHARSET utf8) AS `FA_Montant`,
  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`,
  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`,
  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`,
  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`,
  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`,
  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`,
  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`,
  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + `Factures`.`Acompte`),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`,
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
  CAST(CONCAT(MAX(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`,
  CAST(CONCAT(MAX(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`,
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
  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`,
  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`,
  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`,
  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`,
  TRIM(`Factures`.`Province`)               AS `FA_Province`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`,
  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`,
  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`,
  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`,
  ''                                  AS `Logo_Facture`,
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
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`,
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`,
  'Voir option de versement en annexe' AS OptionVersement_FR,
  'See attached payment option' AS OptionVersement_EN,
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
               ON Factures.FkFicheClient = Pol.FKFicheClient AND Factures.PKPolice = Pol.PoliceNum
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
        ' RoutineDefinition holds only the BEGIN...END body and RoutineVariables only the
        ' parameter list, so this key string is the only code in the block that carries the
        ' procedure name. Called under that name with ('WHERE Factures.FkFicheClient = 42', '',
        ' '', 'GROUP BY Factures.NoFacture'), the defaults give one row per invoice number. With
        ' pGroup empty, the SUM and GROUP_CONCAT columns fold every matched row into a single row.
        AddToDictio("SP_V_FactureInfo", varRoutine)

        ' SP_V_FicheClientDetail
        varRoutine = New mEvroren.Routine
        ' A new Routine is created for the second procedure, and ChangeTab is set to False again
        ' to match the first.
        varRoutine.ChangeTab = False
        ' This is a stored procedure for the same reason as the first: its body ends by running
        ' the assembled @pRequete through PREPARE and EXECUTE.
        varRoutine.RoutineType = e_RoutineType.StoredProc
        ' Takes the same four parameters in the same order as SP_V_FactureInfo, so callers can
        ' pass identical argument shapes to either procedure; the missing spaces after the commas
        ' make no difference to MySQL. Column names in pWhere, pGroup and pOrder must use this
        ' body's aliases: FC for FicheClient, C for the Clients row joined by FKClient, A for the
        ' one joined by FKAssure, and so on. The Factures names used by the first procedure will
        ' not work here.
        varRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' As above, "" becomes " in SQL and a blank pChamps picks the defaults. The CodeNonCSIO
        ' lookups are scalar subqueries: with no matching Groupe and Code they give NULL, and with
        ' more than one match the query fails. An FKEmployerOuvertPar of -15 joins Owner 15
        ' through ABS and adds the literal suffix to Owner_Name, while 15 gives the plain name.
        ' Suc_Adresse1 falls back to S.Adresse1 only when Rue and APP are both NULL or blank, and
        ' Suc_Adresse2 does the same with Ville, Province and CodePostal. ASS_NomCompletSiDiff is
        ' '' when FKClient equals FKAssure or either is NULL.
        varRoutine.RoutineDefinition = "BEGIN
 DECLARE pRequete TEXT;
 DECLARE pChampsDefault TEXT;
 
 SET pChampsDefault =""`FC`.`PKFicheClient`                                                                     AS `FC_PKFicheClient`,
       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`,
       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`,
       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`,
       `FC`.`FKModule`                                                                                         AS `FC_FKModule`,
       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`,
       `FC`.`FKClient`                                                                                         AS `FC_FKClient`,
       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`,
       `FC`.`Reference`                                                                                        AS `FC_Reference`,
       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`,
       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`,
       `FC`.`Interet`                                                                                          AS `FC_Interet`,
       `FC`.`HonProf`                                                                                          AS `FC_HonProf`,
       `FC`.`TPA`                                                                                              AS `FC_TPA`,
       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`,
       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`,
       `C`.`PKClient`                                                                                          AS `Cli_PKClient`,
       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`,
       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`,
       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`,
       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`,
       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`,
       `C`.`Nom`                                                                                               AS `Cli_Nom`,
       `C`.`Prenom`                                                                                            AS `Cli_Prenom`,
       CAST(CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS CHAR)                                                      AS `Cli_NomComplet`,
       `C`.`TelCell`                                                                                           AS `Cli_TelCell`,
       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`,
       `C`.`Telephone`                                                                                         AS `Cli_Telephone`,
       `C`.`Sexe`                                                                                              AS `Cli_Sexe`,
       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`,
       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`,
       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`,
       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`,
       LOWER(CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinF`,
       LOWER(CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinA`,
       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`,
       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`,
       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`,
       LOWER(`datedlk`(`C`.`DateNaissance`, 0))                                                                AS `Cli_DateNaissanceMinFR`,
       LOWER(`datedlk`(`C`.`DateNaissance`, 1))                                                                AS `Cli_DateNaissanceMinEN`,
       `C`.`Occupation`                                                                                        AS `Cli_Occupation`,
       `C`.`Employeur`                                                                                         AS `Cli_Employeur`,
       `C`.`Adresse`                                                                                           AS `Cli_Adresse`,
       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                              
       AS `Cli_Rue`,
       `C`.`App`                                                                                               AS `Cli_App`,
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`,
       `C`.`Ville`                                                                                             AS `Cli_Ville`,
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`,
       `C`.`Province`                                                                                          AS `Cli_Province`,
       `C`.`Pays`                                                                                              AS `Cli_Pays`,
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`,
       `C`.`Courriel`                                                                                          AS `Cli_Courriel`,
       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`,
       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`,
       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`,
       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`,
       `C`.`Contrat`                                                                                           AS `Cli_Contrat`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`,
       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`,
       `C`.`Annule`                                                                                            AS `Cli_Annule`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`,
       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`,
       `C`.`Consentement`                                                                                      AS `Cli_Consentement`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`,
       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`,
       `C`.`AttDe`                                                                                             AS `Cli_AttDe`,
       `C`.`ProprioActio`                                                                                      AS `Cli_ProActio`,
       `C`.`Remarque`                                                                                          AS `Cli_Remarque`,
       `A`.`PKClient`                                                                                          AS `ASS_PKClient`,
       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`,
       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`,
       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`,
       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`,
       `A`.`Nom`                                                                                               AS `ASS_Nom`,       
       `A`.`Prenom`                                                                                            AS `ASS_Prenom`,
       `A`.`TelCell`                                                                                           AS `ASS_TelCell`,
       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`,
       `A`.`Telephone`                                                                                         AS `ASS_Telephone`,
       `A`.`Sexe`                                                                                              AS `ASS_Sexe`,
       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`,
       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`,
       `A`.`Occupation`                                                                                        AS `ASS_Occupation`,
       `A`.`Employeur`                                                                                         AS `ASS_Employeur`,
       `A`.`Adresse`                                                                                           AS `ASS_Adresse`,
       `A`.`Rue`                                                                                               AS `ASS_Rue`,
       `A`.`App`                                                                                               AS `ASS_App`,
       `A`.`Ville`                                                                                             AS `ASS_Ville`,
       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`,
       `A`.`Province`                                                                                          AS `ASS_Province`,
       `A`.`Pays`                                                                                              AS `ASS_Pays`,
       `A`.`Courriel`                                                                                          AS `ASS_Courriel`,
       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`,
       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`,
       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`,
       `A`.`Contrat`                                                                                           AS `ASS_Contrat`,
       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`,
       `A`.`Annule`                                                                                            AS `ASS_Annule`,
       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`,
       `A`.`Consentement`                                                                                      AS `ASS_Consentement`,
       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`,
       `A`.`AttDe`                                                                                             AS `ASS_AttDe`,
       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`,
       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`,
       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`,
       `E`.`Prenom`                                                                                            AS `E_Prenom`,
       `E`.`Nom`                                                                                               AS `E_Nom`,
       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`,
       `E`.`Image`                                                                                             AS `E_Image`,
       `E`.`Langue`                                                                                            AS `E_Langue`,
       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`,
       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`,
       `E`.`Email`                                                                                             AS `E_Email`,
       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`,
       `M`.`PkModule`                                                                                          AS `M_PkModule`,
       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`,
       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`,
       `M`.`CodeModule`                                                                                        AS `M_CodeModule`,
       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`,
       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`,
       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`,
       `S`.`ID`                                                                                                AS `Suc_ID`,
       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`,
       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`,
       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`,
       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`,
       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`,
       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,  
       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,  
       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`,
       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`,
       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`,
       `S`.`TelFax`                                                                                            AS `Suc_TelFax`,
       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`,
       `S`.`Courriel`                                                                                          AS `Suc_Courriel`,
       `S`.`Website`                                                                                           AS `Suc_Website`,
       `S`.`Code`                                                                                              AS `Suc_Code`,
       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`,
       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`,
       `Cab`.`ID`                                                                                              AS `Cab_ID`,
       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`,
       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`,
       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`,
       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`,
       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`,
       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`,
       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`,
       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`,
       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`,
       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`,
       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`,
       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`,
       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`,
       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`,
       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`,
       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`,
       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`,
       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`,
       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`,
       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`,
       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`,
       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`,
       `Cat`.`Code`                                                                                            AS `Cat_Code`,
       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`,
       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`,
       `Cat`.`System`                                                                                          AS `Cat_System`,
       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`,
       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`,
       `Cat`.`Active`                                                                                          AS `Cat_Active`,
       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`,
       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`,
       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`,
       `Profil`.`Code`                                                                                         AS `Profil_Code`,
       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`,
       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`,
       `Profil`.`System`                                                                                       AS `Profil_System`,
       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`,
       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`,
       `Profil`.`Active`                                                                                       AS `Profil_Active`,
       `Langue`.`Code`                                                                                         AS `Langue_Code`,
       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR,
       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN,
       (SELECT COUNT(0) AS `COUNT(*)`
        FROM   `FilesSansPapier` `FSP`
        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )
                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )
                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )
                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`,
       IF(( (SELECT COUNT(0) AS `COUNT(*)`
             FROM   `FilesSansPapier` `FSP`
             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )
                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )
                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )
                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`,
       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint`
        FROM   `Clients` `Rel`
        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` )
                 AND ( `Rel`.`FKRelIndividu` = 3 ) )
        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`"";
        
        SET pRequete = ""FROM   `FicheClient` `FC`
                        LEFT JOIN `Clients` `C`
                          ON `FC`.`FKClient` = `C`.`PKClient`
						LEFT JOIN `Clients` `A`
						  ON `FC`.`FKAssure` = `A`.`PKClient`
						LEFT JOIN `Employers` `E`
						  ON `E`.`PKEmployer` = `FC`.`FKEmploye`
						LEFT JOIN `Modules` `M`
						  ON `M`.`PkModule` = `FC`.`FKModule`
						LEFT JOIN `Succursales` `S`
						  ON `S`.`ID` = `FC`.`FKSucc`
						LEFT JOIN `Cabinets` `Cab`
						  ON `Cab`.`ID` = `FC`.`FKCabinet`
						LEFT JOIN `LstProffession` `P_Cli`
						  ON `P_Cli`.`PKProfession` = `C`.`Occupation`
						LEFT JOIN `LstSalutation` `Sa_Cli`
						  ON `Sa_Cli`.`Code` = `C`.`CodeSalut`
						LEFT JOIN `LstStatut` `St_Cli`
						  ON `St_Cli`.`Code` = `C`.`CodeStatut`
						LEFT JOIN `Langues` `Langue`
						  ON `FC`.`FKLangue` = `Langue`.`PKLangue`
						LEFT JOIN `Employers` `Owner`
						  ON `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`)
						LEFT JOIN `Categories` `Cat`
						  ON `Cat`.`PKCategorie` = `FC`.`FKCategorie`
						LEFT JOIN `Profils` `Profil`
						  ON `Profil`.`PKProfil` = `FC`.`FKProfil`
						LEFT JOIN `Solicitation` Sol
						  ON Sol.PKSolicitation = FC.`Solicitation`"";
                   
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        END IF;
          
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"
        ' This key names the second definition, and as with the first, the body text carries no
        ' name itself. Called with pWhere = 'WHERE FC.PKFicheClient = 42' and the other arguments
        ' empty, it returns rows without outer aggregation. NbImages counts FilesSansPapier rows
        ' for fiche 42 that match its FKCabinet and FKSucc and have Assigned = 'FKFicheClient'.
        ' ImageBackColor repeats that count and picks its first string when the count is above
        ' zero. Cli_Conjoint lists, comma-separated, the Clients of that fiche whose FKRelIndividu
        ' equals 3. Sol_DescFR falls back to the raw Solicitation value when no Solicitation row
        ' matches.
        AddToDictio("SP_V_FicheClientDetail", varRoutine)

    End Sub


End Module
