Partial Module Changement_1_18

    ''' <summary>
    ''' Registers five stored procedure definitions by name, rewrites columns of existing Rapports
    ''' rows, and adds ten province flags to CommProp. It also creates the three promoter closing
    ''' reports, flags DownloadConfig rows, and seeds one LogType row and the AttachmentType codes.
    ''' Steps run top to bottom, and nothing here opens a transaction. The PromoCommClosing updates
    ''' act on rows created by addRapport just before them. Only the LogType and AttachmentType
    ''' inserts check for existing data here.
    ''' </summary>
    Private Sub ChangementIxmelix_1_18_10()

        '**********************************************
        'Modification du livret
        '**********************************************
        Dim vRoutine As mEvroren.Routine

        '***SP_V_FactureInfo***************************
        vRoutine = New mEvroren.Routine() With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc
        }
        ' Parameters bind by position in the order pWhere, pOrder, pChamps, pGroup, which is not
        ' the order the body uses them in (where, group, order). All four are TEXT holding SQL
        ' fragments that are spliced into the statement.
        vRoutine.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"

        ' The default list is a double-quoted SQL string, so it reads as text only while
        ' ANSI_QUOTES is off. It mixes SUM and GROUP_CONCAT with plain columns, so an empty pGroup
        ' folds every matching invoice into one row. Credit and debit columns split on the sign of
        ' SUM(Montant), and the amount is grossed up by the discount. Montant 90 with
        ' RabaisPourcent 10 gives 90 / 0.9 = 100.00 $, and FA_RabaisDebit gives 100 × 10 / 100 ×
        ' -1 = -10.00 $. VilProvCPNorme moves the postal code into CPNorme when city, province and
        ' code together exceed 40 characters. LPAD cuts a longer key, so client 123456 padded to 5
        ' reads 12345.
        vRoutine.RoutineDefinition = "BEGIN  " & vbCrLf &
"  DECLARE pRequete TEXT ;  " & vbCrLf &
"  DECLARE pChampsDefault TEXT ;  " & vbCrLf &
"  SET pChampsDefault = ""  " & vbCrLf &
"  `Factures`.`PKFacture`              AS `FA_PKFacture`,  " & vbCrLf &
"  `Factures`.`FKCabinet`              AS `FA_FKCabinet`,  " & vbCrLf &
"  `Factures`.`FKSucc`                 AS `FA_FKSucc`,  " & vbCrLf &
"  `Factures`.`NoFacture`              AS `FA_NoFacture`,  " & vbCrLf &
"  `Factures`.`NoPolice`               AS `FA_NoPolice`,  " & vbCrLf &
"  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`,  " & vbCrLf &
"  `Factures`.`PKUser`                 AS `FA_PKUser`,  " & vbCrLf &
"  `Factures`.`FKProducteur`           AS `FA_FKProducteur`,  " & vbCrLf &
"  `Factures`.`PKPolice`               AS `FA_PKPolice`,  " & vbCrLf &
"  `Factures`.`FKGenre`                AS `FA_FKGenre`,  " & vbCrLf &
"  `Factures`.`CodeImp`                AS `FA_CodeImp`,	  " & vbCrLf &
"  `Factures`.`Module`                 AS `FA_Module`,  " & vbCrLf &
"  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`,  " & vbCrLf &
"  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`,  " & vbCrLf &
"  `Factures`.`TypePol`                AS `FA_TypePol`,  " & vbCrLf &
"  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`,  " & vbCrLf &
"  `Factures`.`DateEff`                As `FA_DateEff`,  " & vbCrLf &
"  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`,  " & vbCrLf &
"  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`,  " & vbCrLf &
"  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`,  " & vbCrLf &
"  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`,  " & vbCrLf &
"  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`,  " & vbCrLf &
"  `Factures`.`Code`                   AS `FA_Code`,  " & vbCrLf &
"  `Factures`.`SousCode`               AS `FA_SousCode`,  " & vbCrLf &
"  `CO`.`DescFR`                       AS `CO_Desc_FR`,  " & vbCrLf &
"  `CO`.`DescEN`                       AS `CO_Desc_EN`,  " & vbCrLf &
"  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`,  " & vbCrLf &
"  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`,  " & vbCrLf &
"  `CO`.`NotesFR`                      AS `CO_Notes_FR`,  " & vbCrLf &
"  `CO`.`NotesEN`                      AS `CO_Notes_EN`,  " & vbCrLf &
"  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`,  " & vbCrLf &
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` + Factures.MontantNonComish),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`,  " & vbCrLf &
"  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`,  " & vbCrLf &
"  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`,  " & vbCrLf &
"  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'%')) AS `RabaisText_FR`,  " & vbCrLf &
"  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'%')) AS `RabaisText_EN`,    " & vbCrLf &
"  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisCredit`,  " & vbCrLf &
"  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisDebit`,    " & vbCrLf &
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`,  " & vbCrLf &
"  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`,  " & vbCrLf &
"  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT CONCAT(ROUND(`Factures`.`TaxeTaux`,2),' %') SEPARATOR ' / ') AS `FA_TaxeTaux`,  " & vbCrLf &
"  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`,  " & vbCrLf &
"  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`,  " & vbCrLf &
"  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`,  " & vbCrLf &
"  IF(Factures.SoldeAnterieur IS NULL, '', CONCAT(Factures.SoldeAnterieur, ' $')) AS SoldeAnterieur,  " & vbCrLf &
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`,  " & vbCrLf &
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalAnterieur`,    " & vbCrLf &
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`,  " & vbCrLf &
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompteAnterieur`,  " & vbCrLf &
"  SUM(`Factures`.`Total`) AS `FA_TotalDec`,  " & vbCrLf &
"  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`,  " & vbCrLf &
"  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`,  " & vbCrLf &
"  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`,  " & vbCrLf &
"  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`,  " & vbCrLf &
"  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`,  " & vbCrLf &
"  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`,  " & vbCrLf &
"  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`,  " & vbCrLf &
"  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`,  " & vbCrLf &
"  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`,  " & vbCrLf &
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`,  " & vbCrLf &
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`,  " & vbCrLf &
"  CAST(CONCAT((`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`,  " & vbCrLf &
"  CAST(CONCAT((`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`,  " & vbCrLf &
"  `Factures`.`IntM`                   AS `FA_IntM`,  " & vbCrLf &
"  `Factures`.`IntA`                   AS `FA_IntA`,  " & vbCrLf &
"  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`,  " & vbCrLf &
"  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`,  " & vbCrLf &
"  `Factures`.`OptionHon`              AS `FA_OptionHon`,  " & vbCrLf &
"  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`,  " & vbCrLf &
"  `Factures`.`Commentaire`            AS `FA_Commentaire`,  " & vbCrLf &
"  `Factures`.`Notes`                  AS `FA_Notes`,  " & vbCrLf &
"  `Factures`.`Memo`                   AS `FA_Memo`,  " & vbCrLf &
"  `Factures`.`NomCourtier`            AS `FA_NomCourtier`,  " & vbCrLf &
"  `Factures`.`RueCourtier`            AS `FA_RueCourtier`,  " & vbCrLf &
"  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`,  " & vbCrLf &
"  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`,  " & vbCrLf &
"  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`,  " & vbCrLf &
"  `Factures`.`TelCourtier`            AS `FA_TelCourtier`,  " & vbCrLf &
"  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`,  " & vbCrLf &
"  IFNULL(`Factures`.`NePasCorriger`,FALSE)	AS `FA_NePasCorriger`,  " & vbCrLf &
"  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`,  " & vbCrLf &
"  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`,  " & vbCrLf &
"  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`,  " & vbCrLf &
"  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`,  " & vbCrLf &
"  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`,  " & vbCrLf &
"  TRIM(`Factures`.`Province`)               AS `FA_Province`,  " & vbCrLf &
"  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`,  " & vbCrLf &
"  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`,  " & vbCrLf &
"  TRIM(Factures.RemarqueFact)		        AS `FA_RemarqueFact`,  " & vbCrLf &
"  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40,   " & vbCrLf &
"  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')))),  " & vbCrLf &
"  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme,   " & vbCrLf &
"  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme,   " & vbCrLf &
"  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`,  " & vbCrLf &
"  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`,  " & vbCrLf &
"  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`,  " & vbCrLf &
"  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`,  " & vbCrLf &
"  ''                                  AS `Logo_Facture`,  " & vbCrLf &
"  ''                                  AS `Logo2_Facture`,  " & vbCrLf &
"  ''                                  AS `SimplePIN`,  " & vbCrLf &
"  ''                                  AS `InfoVersementBloc`,  " & vbCrLf &
"  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`,  " & vbCrLf &
"  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`,  " & vbCrLf &
"  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`,  " & vbCrLf &
"  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`,  " & vbCrLf &
"  `Succursales`.`Adresse1`            AS `SU_Adresse1`,  " & vbCrLf &
"  `Succursales`.`Adresse2`            AS `SU_Adresse2`,  " & vbCrLf &
"  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`,  " & vbCrLf &
"  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`,  " & vbCrLf &
"  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`,  " & vbCrLf &
"  `Succursales`.`TelFax`              AS `SU_TelFax`,  " & vbCrLf &
"  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`,  " & vbCrLf &
"  `Succursales`.`Courriel`            AS `SU_Courriel`,  " & vbCrLf &
"  `Succursales`.`Website`             AS `SU_Website`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`,  " & vbCrLf &
"  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`,  " & vbCrLf &
"  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`,  " & vbCrLf &
"  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`,  " & vbCrLf &
"  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`,  " & vbCrLf &
"  'Police No:' AS str_PolNo_FR,  " & vbCrLf &
"  'Policy No:' AS str_PolNo_EN,  " & vbCrLf &
"  'TPA' AS str_TPA_FR,  " & vbCrLf &
"  'TPA' AS str_TPA_EN,  " & vbCrLf &
"  'Taxable' AS str_Taxable_FR,  " & vbCrLf &
"  'Taxable' AS str_Taxable_EN,  " & vbCrLf &
"  'Annuel' AS str_Annuel_FR,  " & vbCrLf &
"  'Annual' AS str_Annuel_EN,  " & vbCrLf &
"  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR,  " & vbCrLf &
"  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN,  " & vbCrLf &
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR,  " & vbCrLf &
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN,  " & vbCrLf &
"  C.FactNotifFR AS str_Notice_FR,  " & vbCrLf &
"  C.FactNotifEN AS str_Notice_EN,  " & vbCrLf &
"  C.OptionVersement_FR,  " & vbCrLf &
"  C.OptionVersement_EN,  " & vbCrLf &
"  C.SoldeAnterieurEN AS SoldeAnterieurTexte_EN,  " & vbCrLf &
"  C.SoldeAnterieurFR AS SoldeAnterieurTexte_FR,  " & vbCrLf &
"  C.NouveauSoldeEN AS NouveauSoldeTexte_EN,  " & vbCrLf &
"  C.NouveauSoldeFR AS NouveauSoldeTexte_FR,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`,  " & vbCrLf &
"  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`,  " & vbCrLf &
"  Employe.Nom AS EmployerNom,  " & vbCrLf &
"  Employe.Prenom AS EmployerPrenom,  " & vbCrLf &
"  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom,  " & vbCrLf &
"  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom,  " & vbCrLf &
"  Producteur.Nom AS ProducteurNom,  " & vbCrLf &
"  Producteur.Prenom AS ProducteurPrenom,  " & vbCrLf &
"  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom,  " & vbCrLf &
"  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom,  " & vbCrLf &
"  'Acompte' AS str_Acompte_FR,  " & vbCrLf &
"  'down payment' AS str_Acompte_EN,  'Code Bancaire' AS str_CodeBank_FR,  'Bank Code' AS str_CodeBank_EN"";  "

        ' The FROM text is a single-quoted SQL literal, so a single quote cannot be added inside
        ' it without escaping. The SUM columns of the default list assume each invoice row meets
        ' at most one row from every LEFT JOIN. Here LstMode is matched on either CodeFR or
        ' PKMode, Polices on client and PoliceNum, and Employers twice. A second match repeats the
        ' invoice row and counts its amounts again. The query is assembled as SELECT, fields, this
        ' FROM text, pWhere, pGroup and pOrder, with only a space between them, so each argument
        ' must carry its own keyword. MySQL's CONCAT returns NULL when any part is NULL, which
        ' leaves @pRequete NULL and makes PREPARE fail, so callers pass '' for unused parts. A
        ' NULL pChamps takes the ELSE branch and fails the same way; only '' selects the default
        ' list. @pRequete is a session variable, so its text stays on the connection after the
        ' call.
        vRoutine.RoutineDefinition &= vbCrLf &
"    " & vbCrLf &
"  SET pRequete = 'FROM `Factures`  " & vbCrLf &
"        LEFT JOIN `Succursales`  " & vbCrLf &
"               ON `Factures`.`FKSucc` = `Succursales`.`ID`  " & vbCrLf &
"        LEFT JOIN `Genres` `G`  " & vbCrLf &
"               ON `Factures`.`FKGenre` = `G`.`PKGenre`  " & vbCrLf &
"        LEFT JOIN `DroitProducteurs` `DP`  " & vbCrLf &
"               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`  " & vbCrLf &
"        LEFT JOIN `LstMode` `TP`  " & vbCrLf &
"               ON `Factures`.`TypePol` = `TP`.`CodeFR`  " & vbCrLf &
"               OR `Factures`.`TypePol` = `TP`.`PKMode`  " & vbCrLf &
"        LEFT JOIN `Modules` `MD`  " & vbCrLf &
"               ON `Factures`.`Module` = `MD`.`PkModule`  " & vbCrLf &
"        LEFT JOIN `LstCodeSousCodes` `CO`  " & vbCrLf &
"               ON `Factures`.`Code` = `CO`.`Code`  " & vbCrLf &
"              AND `Factures`.`SousCode` = `CO`.`SousCode`  " & vbCrLf &
"        LEFT JOIN Polices AS Pol   " & vbCrLf &
"               ON Factures.FkFicheClient = Pol.FKFicheClient  " & vbCrLf &
"               AND Factures.PKPolice = Pol.PoliceNum  " & vbCrLf &
"        LEFT JOIN CieDetails AS Cie   " & vbCrLf &
"               ON Pol.FKCie = Cie.PKCieDetail  " & vbCrLf &
"        LEFT JOIN Cabinets AS C  " & vbCrLf &
"               ON C.ID = Factures.FKCabinet  " & vbCrLf &
"        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser  " & vbCrLf &
"        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur';  " & vbCrLf &
"  IF TRIM(pChamps) = """"   " & vbCrLf &
"  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;  " & vbCrLf &
"  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;  " & vbCrLf &
"  END IF ;  " & vbCrLf &
"  PREPARE stmt FROM @pRequete ;  " & vbCrLf &
"  EXECUTE stmt ;  " & vbCrLf &
"END"

        ' Registered under the procedure's name. The next block assigns a New Routine to vRoutine
        ' instead of changing this instance, so this entry keeps the definition built above.
        ' Callers write pWhere, pGroup and pOrder against the aliases of the FROM text: Factures,
        ' Succursales, G, DP, TP, MD, CO, Pol, Cie, C, Employe and Producteur.
        AddToDictio("SP_V_FactureInfo", vRoutine)

        '***SP_V_PayableProducteur***************************
        vRoutine = New mEvroren.Routine() With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc
        }
        ' Arguments go in this order even though the body splices pGroup before pOrder. The FROM
        ' text ends inside the ON clause of the DP join. A pWhere that starts with AND instead of
        ' WHERE therefore narrows that join rather than filtering rows, and each operation keeps
        ' its row with NULL DP columns.
        vRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' PP picks one commission plan per operation. For codes whose LCSC.GroupEncaisser is 1,
        ' FKTypeCommission is 2 when the operation's DATE(DateEff) is on or after OFTN's date, the
        ' earliest among the 'R' operations on the same client and policy; otherwise it is 1. With
        ' no 'R' operation, the '3000-01-01' fallback keeps it at 1. Other codes use
        ' LCSC.FKTypeCommission. The plan also needs a non-NULL Debut and a DateOp between Debut
        ' and Fin inclusive. An operation with no matching plan still returns, with NULL PP, Prod
        ' and DP columns.
        vRoutine.RoutineDefinition = "BEGIN " & vbCrLf &
        "	DECLARE pRequete TEXT; " & vbCrLf &
        "	DECLARE pChampsDefault TEXT; " & vbCrLf &
        "		 " & vbCrLf &
        "	SET pChampsDefault = ""`O`.`PkOperation`     AS `O_PkOperation`, " & vbCrLf &
        "       `O`.`FKSuccursale`                       AS `O_FKSuccursale`, " & vbCrLf &
        "       `O`.`FKCabinet`                          AS `O_FKCabinet`, " & vbCrLf &
        "       `O`.`FKClient`                           AS `O_FKClient`, " & vbCrLf &
        "       `O`.`FKClasse`                           AS `O_FKClasse`, " & vbCrLf &
        "       `O`.`FKGenre`                            AS `O_FKGenre`, " & vbCrLf &
        "       `O`.`FKCie`                              AS `O_FKCie`, " & vbCrLf &
        "       `O`.`FkPolice`                           AS `O_FkPolice`, " & vbCrLf &
        "       `O`.`FKCodeSousCode`                     AS `O_FKCodeSousCode`, " & vbCrLf &
        "       `O`.`NumOperation`                       AS `O_NumOperation`, " & vbCrLf &
        "       `O`.`FKModule`                           AS `O_FKModule`, " & vbCrLf &
        "       `O`.`TypePol`                            AS `O_TypePol`, " & vbCrLf &
        "       `O`.`NoIARD`                             AS `O_NoIARD`, " & vbCrLf &
        "       `O`.`NoFacture`                          AS `O_NoFacture`, " & vbCrLf &
        "       `O`.`DateOp`                             AS `O_DateOp`, " & vbCrLf &
        "       `O`.`DateEff`                            AS `O_DateEff`, " & vbCrLf &
        "       `O`.`DatePeriode`                        AS `O_DatePeriode`, " & vbCrLf &
        "       `O`.`Code`                               AS `O_Code`, " & vbCrLf &
        "       `O`.`SousCode`                           AS `O_SousCode`, " & vbCrLf &
        "       `O`.`MontantBrut`                        AS `O_MontantBrut`, " & vbCrLf &
        "       `O`.`MontantComiComp`                    AS `O_MontantComiComp`, " & vbCrLf &
        "       `O`.`TauxComiComp`                       AS `O_TauxComiComp`, " & vbCrLf &
        "       `O`.`NonTaxable`                         AS `O_NonTaxable`, " & vbCrLf &
        "       `O`.`MontantTaxe`                        AS `O_MontantTaxe`, " & vbCrLf &
        "       `O`.`TauxTaxe`                           AS `O_TauxTaxe`, " & vbCrLf &
        "       `O`.`PkProducteur`                       AS `O_PkProducteur`, " & vbCrLf &
        "       `O`.`TauxComiProd`                       AS `O_TauxComiProd`, " & vbCrLf &
        "       `O`.`MontantComiProd`                    AS `O_MontantComiProd`, " & vbCrLf &
        "       `O`.`PKUser`                             AS `O_PKUser`, " & vbCrLf &
        "       `O`.`TauxComiUser`                       AS `O_TauxComiUser`, " & vbCrLf &
        "       `O`.`MontantComiUser`                    AS `O_MontantComiUser`, " & vbCrLf &
        "       `O`.`RaisonCode`                         AS `O_RaisonCode`, " & vbCrLf &
        "       `O`.`RaisonDesc`                         AS `O_RaisonDesc`, " & vbCrLf &
        "       `O`.`Honoraire`                          AS `O_Honoraire`, " & vbCrLf &
        "       `O`.`Hon1Type`                           AS `O_Hon1Type`, " & vbCrLf &
        "       `O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`, " & vbCrLf &
        "       `O`.`Hon1Montant`                        AS `O_Hon1Montant`, " & vbCrLf &
        "       `O`.`Hon2Type`                           AS `O_Hon2Type`, " & vbCrLf &
        "       `O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`, " & vbCrLf &
        "       `O`.`Hon2Montant`                        AS `O_Hon2Montant`, " & vbCrLf &
        "       `O`.`Hon3Type`                           AS `O_Hon3Type`, " & vbCrLf &
        "       `O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`, " & vbCrLf &
        "       `O`.`Hon3Montant`                        AS `O_Hon3Montant`, " & vbCrLf &
        "       `O`.`FDMontant`                          AS `O_FDMontant`, " & vbCrLf &
        "       `O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`, " & vbCrLf &
        "       `O`.`Reference`                          AS `O_Reference`, " & vbCrLf &
        "       `O`.`FkDownload`                         AS `O_FkDownload`, " & vbCrLf &
        "       `O`.`UpdateDate`                         AS `O_UpdateDate`, " & vbCrLf &
        "       `C`.`NomCourtFR`                         AS `C_NomCourtFR`, " & vbCrLf &
        "       `C`.`NomCourtEN`                         AS `C_NomCourtEN`, " & vbCrLf &
        "       `C`.`NomLongFR`                          AS `C_NomLongFR`, " & vbCrLf &
        "       `C`.`NomLongEN`                          AS `C_NomLongEN`, " & vbCrLf &
        "       `C`.`Adresse1`                           AS `C_Adresse1`, " & vbCrLf &
        "       `C`.`Adresse2`                           AS `C_Adresse2`, " & vbCrLf &
        "       `C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`, " & vbCrLf &
        "       `C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`, " & vbCrLf &
        "       `C`.`TelBurreau`                         AS `C_TelBurreau`, " & vbCrLf &
        "       `C`.`TelFax`                             AS `C_TelFax`, " & vbCrLf &
        "       `C`.`TelSansFrais`                       AS `C_TelSansFrais`, " & vbCrLf &
        "       `C`.`Courriel`                           AS `C_Courriel`, " & vbCrLf &
        "       `C`.`Website`                            AS `C_Website`, " & vbCrLf &
        "       `S`.`NomCourtFR`                         AS `S_NomCourtFR`, " & vbCrLf &
        "       `S`.`NomCourtEN`                         AS `S_NomCourtEN`, " & vbCrLf &
        "       `S`.`NomLongFR`                          AS `S_NomLongFR`, " & vbCrLf &
        "       `S`.`NomLongEN`                          AS `S_NomLongEN`, " & vbCrLf &
        "       `S`.`Adresse1`                           AS `S_Adresse1`, " & vbCrLf &
        "       `S`.`Adresse2`                           AS `S_Adresse2`, " & vbCrLf &
        "       `S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`, " & vbCrLf &
        "       `S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`, " & vbCrLf &
        "       `S`.`TelBurreau`                         AS `S_TelBurreau`, " & vbCrLf &
        "       `S`.`TelFax`                             AS `S_TelFax`, " & vbCrLf &
        "       `S`.`TelSansFrais`                       AS `S_TelSansFrais`, " & vbCrLf &
        "       `S`.`Courriel`                           AS `S_Courriel`, " & vbCrLf &
        "       `S`.`Website`                            AS `S_Website`, " & vbCrLf &
        "       `S`.`Code`                               AS `S_Code`, " & vbCrLf &
        "       `S`.`CodeGL`                             AS `S_CodeGL`, " & vbCrLf &
        "       `S`.`Proprietaire`                       AS `S_Proprietaire`, " & vbCrLf &
        "       `S`.`TauxInteret`                        AS `S_TauxInteret`, " & vbCrLf &
        "       `Cli`.`FKCategorie`                      AS `Cli_FKCategorie`, " & vbCrLf &
        "       `Cli`.`TypeClient`                       AS `Cli_TypeClient`, " & vbCrLf &
        "       `Cli`.`CodeSalut`                        AS `Cli_CodeSalut`, " & vbCrLf &
        "       `Cli`.`CodeStatut`                       AS `Cli_CodeStatut`, " & vbCrLf &
        "       `Cli`.`NomSalut`                         AS `Cli_NomSalut`, " & vbCrLf &
        "       `Cli`.`Nom`                              AS `Cli_Nom`, " & vbCrLf &
        "       `Cli`.`Prenom`                           AS `Cli_Prenom`, " & vbCrLf &
        "       CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`, " & vbCrLf &
        "       `Cli`.`TelCell`                          AS `Cli_TelCell`, " & vbCrLf &
        "       `Cli`.`TelTrav`                          AS `Cli_TelTrav`, " & vbCrLf &
        "       `Cli`.`Telephone`                        AS `Cli_Telephone`, " & vbCrLf &
        "       `Cli`.`Sexe`                             AS `Cli_Sexe`, " & vbCrLf &
        "       `Cli`.`PermisConduire`                   AS `Cli_PermisConduire`, " & vbCrLf &
        "       `Cli`.`DateNaissance`                    AS `Cli_DateNaissance`, " & vbCrLf &
        "       `Cli`.`Occupation`                       AS `Cli_Occupation`, " & vbCrLf &
        "       `Cli`.`Employeur`                        AS `Cli_Employeur`, " & vbCrLf &
        "       `Cli`.`Adresse`                          AS `Cli_Adresse`, " & vbCrLf &
        "       `Cli`.`Rue`                              AS `Cli_Rue`, " & vbCrLf &
        "       `Cli`.`App`                              AS `Cli_App`, " & vbCrLf &
        "       `Cli`.`Ville`                            AS `Cli_Ville`, " & vbCrLf &
        "       `Cli`.`CodePostal`                       AS `Cli_CodePostal`, " & vbCrLf &
        "       `Cli`.`Province`                         AS `Cli_Province`, " & vbCrLf &
        "       `Cli`.`Pays`                             AS `Cli_Pays`, " & vbCrLf &
        "       `Cli`.`Courriel`                         AS `Cli_Courriel`, " & vbCrLf &
        "       `Cli`.`Antecedents`                      AS `Cli_Antecedents`, " & vbCrLf &
        "       `Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`, " & vbCrLf &
        "       `Cli`.`Contrat`                          AS `Cli_Contrat`, " & vbCrLf &
        "       `Cli`.`ContratNote`                      AS `Cli_ContratNote`, " & vbCrLf &
        "       `Cli`.`Annule`                           AS `Cli_Annule`, " & vbCrLf &
        "       `Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`, " & vbCrLf &
        "       `Cli`.`Consentement`                     AS `Cli_Consentement`, " & vbCrLf &
        "       `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`, " & vbCrLf &
        "       `Cli`.`AttDe`                            AS `Cli_AttDe`, " & vbCrLf &
        "       `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`, " & vbCrLf &
        "       `Ass`.`TypeClient`                       AS `Ass_TypeClient`, " & vbCrLf &
        "       `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`, " & vbCrLf &
        "       `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`, " & vbCrLf &
        "       `Ass`.`NomSalut`                         AS `Ass_NomSalut`, " & vbCrLf &
        "       `Ass`.`Nom`                              AS `Ass_Nom`, " & vbCrLf &
        "       `Ass`.`Prenom`                           AS `Ass_Prenom`, " & vbCrLf &
        "       CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`, " & vbCrLf &
        "       `Ass`.`TelCell`                          AS `Ass_TelCell`, " & vbCrLf &
        "       `Ass`.`TelTrav`                          AS `Ass_TelTrav`, " & vbCrLf &
        "       `Ass`.`Telephone`                        AS `Ass_Telephone`, " & vbCrLf &
        "       `Ass`.`Sexe`                             AS `Ass_Sexe`, " & vbCrLf &
        "       `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`, " & vbCrLf &
        "       `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`, " & vbCrLf &
        "       `Ass`.`Occupation`                       AS `Ass_Occupation`, " & vbCrLf &
        "       `Ass`.`Employeur`                        AS `Ass_Employeur`, " & vbCrLf &
        "       `Ass`.`Adresse`                          AS `Ass_Adresse`, " & vbCrLf &
        "       `Ass`.`Rue`                              AS `Ass_Rue`, " & vbCrLf &
        "       `Ass`.`App`                              AS `Ass_App`, " & vbCrLf &
        "       `Ass`.`Ville`                            AS `Ass_Ville`, " & vbCrLf &
        "       `Ass`.`CodePostal`                       AS `Ass_CodePostal`, " & vbCrLf &
        "       `Ass`.`Province`                         AS `Ass_Province`, " & vbCrLf &
        "       `Ass`.`Pays`                             AS `Ass_Pays`, " & vbCrLf &
        "       `Ass`.`Courriel`                         AS `Ass_Courriel`, " & vbCrLf &
        "       `Ass`.`Antecedents`                      AS `Ass_Antecedents`, " & vbCrLf &
        "       `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`, " & vbCrLf &
        "       `Ass`.`Contrat`                          AS `Ass_Contrat`, " & vbCrLf &
        "       `Ass`.`ContratNote`                      AS `Ass_ContratNote`, " & vbCrLf &
        "       `Ass`.`Annule`                           AS `Ass_Annule`, " & vbCrLf &
        "       `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`, " & vbCrLf &
        "       `Ass`.`Consentement`                     AS `Ass_Consentement`, " & vbCrLf &
        "       `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`, " & vbCrLf &
        "       `Ass`.`AttDe`                            AS `Ass_AttDe`, " & vbCrLf &
        "       `Cl`.`Classe`                            AS `Cl_Classe`, " & vbCrLf &
        "       `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`, " & vbCrLf &
        "       `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`, " & vbCrLf &
        "       `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`, " & vbCrLf &
        "       `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`, " & vbCrLf &
        "       `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`, " & vbCrLf &
        "       `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`, " & vbCrLf &
        "       `G`.`Classe`                             AS `G_Classe`, " & vbCrLf &
        "       `G`.`Genre`                              AS `G_Genre`, " & vbCrLf &
        "       `G`.`DescCourtFR`                        AS `G_DescCourtFR`, " & vbCrLf &
        "       `G`.`DescCourtEN`                        AS `G_DescCourtEN`, " & vbCrLf &
        "       `G`.`DescLongFR`                         AS `G_DescLongFR`, " & vbCrLf &
        "       `G`.`DescLongEN`                         AS `G_DescLongEN`, " & vbCrLf &
        "       `G`.`Orphelin`                           AS `G_Orphelin`, " & vbCrLf &
        "       `G`.`CodeCSIO`                           AS `G_CodeCSIO`, " & vbCrLf &
        "       `G`.`CustomOrder`                        AS `G_CustomOrder`, " & vbCrLf &
        "       `G`.`TauxTaxe`                           AS `G_TauxTaxe`, " & vbCrLf &
        "       `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`, " & vbCrLf &
        "       `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`, " & vbCrLf &
        "       `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`, " & vbCrLf &
        "       `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`, " & vbCrLf &
        "       `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`, " & vbCrLf &
        "       `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`, " & vbCrLf &
        "       `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`, " & vbCrLf &
        "       `Ci`.`Code`                              AS `Ci_Code`, " & vbCrLf &
        "       `Ci`.`Rue`                               AS `Ci_Rue`, " & vbCrLf &
        "       `Ci`.`Ville`                             AS `Ci_Ville`, " & vbCrLf &
        "       `Ci`.`SinFax`                               AS `Ci_Fax`, " & vbCrLf &
        "       `Ci`.`Tel`                               AS `Ci_Tel`, " & vbCrLf &
        "       `Ci`.`SansFrais`                         AS `Ci_SansFrais`, " & vbCrLf &
        "       `Ci`.`UpdateDate`                        AS `Ci_UpdateDate`, " & vbCrLf &
        "       `Ci`.`CodeIBM`                           AS `Ci_CodeIBM`, " & vbCrLf &
        "       `M`.`CodeModule`                         AS `M_CodeModule`, " & vbCrLf &
        "       `M`.`ModuleStart`                        AS `M_ModuleStart`, " & vbCrLf &
        "       `M`.`ModuleEnd`                          AS `M_ModuleEnd`, " & vbCrLf &
        "       `DP`.`NoPermi`                           AS `DP_NoPermi`, " & vbCrLf &
        "       `DP`.`Code`                              AS `DP_Code`, " & vbCrLf &
        "       `DP`.`Nom`                               AS `DP_Nom`, " & vbCrLf &
        "       `E`.`PKEmployer`                         AS `E_PKEmployer`, " & vbCrLf &
        "       `E`.`Prenom`                             AS `E_Prenom`, " & vbCrLf &
        "       `E`.`Nom`                                AS `E_Nom`, " & vbCrLf &
        "       CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`, " & vbCrLf &
        "       `E`.`EstActif`                           AS `E_EstActif`, " & vbCrLf &
        "       `E`.`DroitAdmin`                         AS `E_DroitAdmin`, " & vbCrLf &
        "       `E`.`DroitProd`                          AS `E_DroitProd`, " & vbCrLf &
        "       `E`.`DroitUtil`                          AS `E_DroitUtil`, " & vbCrLf &
        "       `E`.`CodeUtil`                           AS `E_CodeUtil`, " & vbCrLf &
        "       `E`.`Password`                           AS `E_Password`, " & vbCrLf &
        "       `E`.`Image`                              AS `E_Image`, " & vbCrLf &
        "       `E`.`Langue`                             AS `E_Langue`, " & vbCrLf &
        "       `E`.`FKCabinet`                          AS `E_FKCabinet`, " & vbCrLf &
        "       `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`, " & vbCrLf &
        "       `E`.`Email`                              AS `E_Email`, " & vbCrLf &
        "       `E`.`Telephone`                          AS `E_Telephone`, " & vbCrLf &
        "       `E`.`TelBur`                             AS `E_TelBur`, " & vbCrLf &
        "       `E`.`TypeEmployer`                       AS `E_TypeEmployer`, " & vbCrLf &
        "       `E`.`UpdateDate`                         AS `E_UpdateDate`, " & vbCrLf &
        "       CONCAT(IFNULL(`Prod`.Prenom,''),' ',IFNULL(`Prod`.Nom,'')) AS Prod_NomPaye, " & vbCrLf &
        "       `P`.`PKPolice`                           AS `P_PKPolice`, " & vbCrLf &
        "       `P`.`PoliceNum`                          AS `P_PoliceNum`, " & vbCrLf &
        "       `P`.`FKCabinet`                          AS `P_FKCabinet`, " & vbCrLf &
        "       `P`.`FKSuccursales`                      AS `P_FKSuccursales`, " & vbCrLf &
        "       `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`, " & vbCrLf &
        "       `P`.`FKFicheClient`                      AS `P_FKFicheClient`, " & vbCrLf &
        "       `P`.`FKClasse`                           AS `P_FKClasse`, " & vbCrLf &
        "       `P`.`FKGenre`                            AS `P_FKGenre`, " & vbCrLf &
        "       `P`.`FKModule`                           AS `P_FKModule`, " & vbCrLf &
        "       `P`.`FKClient`                           AS `P_FKClient`, " & vbCrLf &
        "       `P`.`FKAssure`                           AS `P_FKAssure`, " & vbCrLf &
        "       `P`.`FKEmployer`                         AS `P_FKEmployer`, " & vbCrLf &
        "       `P`.`FKCie`                              AS `P_FKCie`, " & vbCrLf &
        "       `P`.`DateEffective`                      AS `P_DateEffective`, " & vbCrLf &
        "       `P`.`DateEcheance`                       AS `P_DateEcheance`, " & vbCrLf &
        "       `P`.`DateCreation`                       AS `P_DateCreation`, " & vbCrLf &
        "       `P`.`FKMode`                             AS `P_FKMode`, " & vbCrLf &
        "       `P`.`Montant`                            AS `P_Montant`, " & vbCrLf &
        "       `P`.`PrimeTotal`                         AS `P_PrimeTotal`, " & vbCrLf &
        "       `P`.`NonTaxable`                         AS `P_NonTaxable`, " & vbCrLf &
        "       `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`, " & vbCrLf &
        "       `P`.`Solde`                              AS `P_Solde`, " & vbCrLf &
        "       `P`.`Taxe`                               AS `P_Taxe`, " & vbCrLf &
        "       `P`.`TaxeTaux`                           AS `P_TaxeTaux`, " & vbCrLf &
        "       `P`.`Honoraire`                          AS `P_Honoraire`, " & vbCrLf &
        "       `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`, " & vbCrLf &
        "       `P`.`CommissionMontant`                  AS `P_CommissionMontant`, " & vbCrLf &
        "       `P`.`Notes`                              AS `P_Notes`, " & vbCrLf &
        "       `P`.`Groupe`                             AS `P_Groupe`, " & vbCrLf &
        "       `P`.`NoPolice`                           AS `P_NoPolice`, " & vbCrLf &
        "       `P`.`SoldeTax`                           AS `P_SoldeTax`, " & vbCrLf &
        "       `P`.`SoldeHon`                           AS `P_SoldeHon`, " & vbCrLf &
        "       `P`.`SoldePrime`                         AS `P_SoldePrime`, " & vbCrLf &
        "       `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`, " & vbCrLf &
        "       `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`, " & vbCrLf &
        "       `P`.`UpdateDate`                         AS `P_UpdateDate`, " & vbCrLf &
        "       `P`.`Hon1Type`                           AS `P_Hon1Type`, " & vbCrLf &
        "       `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`, " & vbCrLf &
        "       `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`, " & vbCrLf &
        "       `P`.`Hon1Montant`                        AS `P_Hon1Montant`, " & vbCrLf &
        "       `P`.`Hon2Type`                           AS `P_Hon2Type`, " & vbCrLf &
        "       `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`, " & vbCrLf &
        "       `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`, " & vbCrLf &
        "       `P`.`Hon2Montant`                        AS `P_Hon2Montant`, " & vbCrLf &
        "       `P`.`Hon3Type`                           AS `P_Hon3Type`, " & vbCrLf &
        "       `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`, " & vbCrLf &
        "       `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`, " & vbCrLf &
        "       `P`.`Hon3Montant`                        AS `P_Hon3Montant`, " & vbCrLf &
        "       `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`, " & vbCrLf &
        "       `LCSC`.`Code`                            AS `LCSC_Code`, " & vbCrLf &
        "       `LCSC`.`SousCode`                        AS `LCSC_SousCode`, " & vbCrLf &
        "       `LCSC`.`DescFR`                          AS `LCSC_DescFR`, " & vbCrLf &
        "       `LCSC`.`DescEN`                          AS `LCSC_DescEN`, " & vbCrLf &
        "       `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`, " & vbCrLf &
        "       `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`, " & vbCrLf &
        "       `LCSC`.`GroupeDescFR`			AS `LCSC_GroupeDescFR`, " & vbCrLf &
        "       `LCSC`.`GroupeDescEN`			AS `LCSC_GroupeDescEN`, " & vbCrLf &
        "       `LCSC`.`Actif`                           AS `LCSC_Actif`, " & vbCrLf &
        "       `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`, " & vbCrLf &
        "       `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`, " & vbCrLf &
        "       `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`, " & vbCrLf &
        "       `PP`.`PartPaye`				AS `PP_GroupTaux`, " & vbCrLf &
        "       `PP`.`TauxCom`				AS `PP_Commision_Taux`, " & vbCrLf &
        "       `PP`.`TypeProd`	  			AS `PP_TypeProducteur`, " & vbCrLf &
        "       `PP`.`TypeUser`				AS `PP_ProdOuUser`""; " & vbCrLf &
        "               " & vbCrLf &
        "	SET pRequete = "" FROM " & vbCrLf &
        "  `Operation` O " & vbCrLf &
        "LEFT JOIN `LstCodeSousCodes` LCSC  " & vbCrLf &
        "	ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`  " & vbCrLf &
        "LEFT JOIN ( `Frais` F  " & vbCrLf &
        "	      INNER JOIN `FraisDivers` FD  " & vbCrLf &
        "              ON F.`FKTypeFrais` = FD.`PKFraisDivers`  " & vbCrLf &
        "              AND FD.`FKType` = 2 ) " & vbCrLf &
        "	ON O.`PkOperation` = F.FKOper " & vbCrLf &
        "LEFT JOIN ( `Frais` FCA  " & vbCrLf &
        "	      INNER JOIN `FraisDivers` FDC  " & vbCrLf &
        "              ON FCA.`FKTypeFrais` = FDC.`PKFraisDivers`  " & vbCrLf &
        "              AND FDC.`FKType` = 1 ) " & vbCrLf &
        "	ON O.`PkOperation` = FCA.FKOper " & vbCrLf &
        "LEFT JOIN `Polices` `P` " & vbCrLf &
        "	ON `P`.`PoliceNum` = `O`.`FkPolice`  " & vbCrLf &
        "	AND  `P`.`FKFicheClient` = `O`.`FKClient` 	 " & vbCrLf &
        "LEFT JOIN `Clients` `Ass` " & vbCrLf &
        "        ON `Ass`.`PKClient` = `P`.`FKAssure`  " & vbCrLf &
        "LEFT JOIN `Employers` `E` " & vbCrLf &
        "        ON `E`.`PKEmployer` = `O`.`PKUser` " & vbCrLf &
        "LEFT JOIN (SELECT O.`FKClient`, O.`FkPolice`,MIN(DATE(O.`DateEff`)) AS DateFinNouv FROM Operation AS O WHERE O.code='R' GROUP BY O.`FKClient`, O.`FkPolice`) AS OFTN " & vbCrLf &
        "	ON O.`FKClient`=OFTN.`FKClient` " & vbCrLf &
        "	AND O.`FkPolice`=OFTN.`FkPolice` " & vbCrLf &
        "LEFT JOIN `CommissionPayableProducteurs` PP  " & vbCrLf &
        "	ON `O`.`FKSuccursale`  = PP.FKSuccursale  " & vbCrLf &
        "	AND `O`.`FKCabinet` =  PP.FKCabinet  " & vbCrLf &
        "	AND `O`.`FKModule`  = PP.FKModule  " & vbCrLf &
        "	AND `O`.`PkProducteur`  = PP.`FKProducteur`  " & vbCrLf &
        "	AND PP.`TypeUser` = 'Producteur' " & vbCrLf &
        "	AND PP.FKTypeCommission = IF(LCSC.GroupEncaisser = 1,IF(DATE(O.DateEff)>= IFNULL(OFTN.DateFinNouv,'3000-01-01'),2,1), LCSC.FKTypeCommission) " & vbCrLf &
        "	AND NOT `Debut` IS NULL " & vbCrLf &
        "	AND `O`.`DateOp` BETWEEN `Debut` AND `Fin` " & vbCrLf &
        "LEFT JOIN `Succursales` `S` " & vbCrLf &
        "	ON `S`.`ID` = `O`.`FKSuccursale` " & vbCrLf &
        "LEFT JOIN `Cabinets` `C` " & vbCrLf &
        "	ON `O`.`FKCabinet` = `C`.`ID`  " & vbCrLf &
        "LEFT JOIN `Clients` `Cli` " & vbCrLf &
        "	ON `Cli`.`PKClient` = `P`.`FKClient`  " & vbCrLf &
        "LEFT JOIN `Classes` `Cl` " & vbCrLf &
        "	ON `O`.`FKClasse` = `Cl`.`PKClasse`  " & vbCrLf &
        "LEFT JOIN `Genres` `G` " & vbCrLf &
        "	ON `O`.`FKGenre` = `G`.`PKGenre`  " & vbCrLf &
        "LEFT JOIN `CieDetails` `Ci` " & vbCrLf &
        "       ON `Ci`.`PKCieDetail` = `O`.`FKCie`  " & vbCrLf &
        "LEFT JOIN `Employers` Prod " & vbCrLf &
        "	ON Prod.PKEmployer = PP.FKEmployerPaye " & vbCrLf &
        "LEFT JOIN `Modules` `M` " & vbCrLf &
        "	ON `O`.`FKModule` = `M`.`PkModule`  " & vbCrLf &
        "LEFT JOIN `DroitProducteurs` `DP` " & vbCrLf &
        "	ON `DP`.`FKEmployer` = `PP`.`FKEmployerPaye`  " & vbCrLf &
        "		AND `DP`.`FKCabinet` = `O`.`FKCabinet`  " & vbCrLf &
        "		AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`  " & vbCrLf &
        "		AND `DP`.`FKModule` = `O`.`FKModule`""; " & vbCrLf &
        " " & vbCrLf &
        "                " & vbCrLf &
        "	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
        "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
        "          END IF; " & vbCrLf &
        "           " & vbCrLf &
        "          PREPARE stmt FROM @pRequete; " & vbCrLf &
        "	  EXECUTE stmt; " & vbCrLf &
        "  " & vbCrLf &
        "    END"

        ' pWhere for this procedure uses the aliases O, LCSC, F, FD, FCA, FDC, P, Ass, E, OFTN,
        ' PP, S, C, Cli, Cl, G, Ci, Prod, M and DP. A pChamps that replaces the default list must
        ' use the same aliases.
        AddToDictio("SP_V_PayableProducteur", vRoutine)

        '***SP_V_HistoriqueSomme************************
        vRoutine = New mEvroren.Routine() With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc
        }
        ' Unlike the other procedures here, the first parameter is the client key, not a WHERE
        ' text; the body builds 'WHERE O.FKClient = n' itself from this INT. A NULL key makes that
        ' text NULL, and with it the whole statement.
        vRoutine.RoutineVariables = "(pFicheClient INT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"

        ' TempFactureUnique is grouped on exactly the three keys F joins on, so each operation
        ' meets at most one F row and its sums are not repeated. A failure after the table is
        ' created exits before the final DROP, and the DROP at the start of the next call clears
        ' it. Debit and Credit share one total: Brut plus Taxe (zero for the listed codes), plus
        ' fees not paid by the company, plus FDMontant. Brut 100, Taxe 9, fee 10 and FD 5 give
        ' Debit 124.00 and Credit NULL. A total of -50 gives Debit NULL and Credit 50.00. Totals
        ' within 0.00000001 of zero, DUP, and the listed codes leave both NULL.
        vRoutine.RoutineDefinition = "BEGIN  " & vbCrLf &
"DECLARE pRequete TEXT;  " & vbCrLf &
"DECLARE pChampsDefault TEXT;  " & vbCrLf &
"DECLARE pWhere TEXT;  " & vbCrLf &
"  " & vbCrLf &
" DROP TEMPORARY TABLE IF EXISTS TempFactureUnique;  " & vbCrLf &
" CREATE TEMPORARY TABLE `TempFactureUnique` (  " & vbCrLf &
"	`FKFicheClient` INT (11),  " & vbCrLf &
"	`PKPolice` INT (11),  " & vbCrLf &
"	`NoFacture` VARCHAR (64) CHARSET utf8 COLLATE utf8_unicode_ci,  " & vbCrLf &
"	`CodeImp` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci,  " & vbCrLf &
"	INDEX (`FKFicheClient`,`PKPolice`,`NoFacture`)  " & vbCrLf &
" ) ENGINE = MEMORY CHARSET = utf8 COLLATE = utf8_unicode_ci;  " & vbCrLf &
"  " & vbCrLf &
" INSERT INTO TempFactureUnique   " & vbCrLf &
" (SELECT FKFicheClient, PKPolice, NoFacture, CodeImp  " & vbCrLf &
"  FROM Factures  " & vbCrLf &
"  WHERE FKFicheClient = pFicheClient  " & vbCrLf &
"  GROUP BY FKFicheClient, PKPolice, NoFacture);  " & vbCrLf &
"  " & vbCrLf &
" SET pChampsDefault = ""  " & vbCrLf &
"	`O`.`PkOperation`       AS `PkOperation`,  " & vbCrLf &
"	`O`.`FKClient`          AS `FKClient`,  " & vbCrLf &
"	CONCAT(IFNULL(`O`.RaisonDesc,''), IF(IFNULL(`O`.`Reference`,'') <> '' AND IFNULL(`O`.RaisonDesc,'')<>'',' - ',''), IFNULL(`O`.`Reference`,''))         AS `Reference`,  " & vbCrLf &
"	`O`.`FKCabinet`		  	AS `FKCabinet`,  " & vbCrLf &
"	`O`.`FKClasse`		  	AS `FKClasse`,  " & vbCrLf &
"	`O`.`FKGenre`		  	AS `FKGenre`,  " & vbCrLf &
"	`O`.`FKCie`		  		AS `FKCie`,  " & vbCrLf &
"	`O`.`FKFinancier`	  	AS `FKFinancier`,  " & vbCrLf &
"	`O`.`Periode`		  	AS `Periode`,  " & vbCrLf &
"	SUM(`O`.`MontantBrut`)  AS `MontantBrut`,  " & vbCrLf &
"	SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`,  " & vbCrLf &
"	`O`.`NumOperation`      AS `NumOperation`,  " & vbCrLf &
"	`O`.`PkProducteur`      AS `PkProducteur`,  " & vbCrLf &
"	`O`.`RenversementNumOper` AS `RenversementNumOper`,  " & vbCrLf &
"	`O`.`Renverse`          AS `Renverse`,  " & vbCrLf &
"	`O`.`Code`              AS `Code`,  " & vbCrLf &
"	`O`.`SousCode`          AS `SousCode`,  " & vbCrLf &
"	`O`.`FKTAF`             AS `FKTAF`,  " & vbCrLf &
"	`O`.`FKSuccursale`      AS `Succursale`,  " & vbCrLf &
"	`O`.`FKModule`          AS `Module`,  " & vbCrLf &
"	`O`.`RaisonCode`        AS `RaisonCode`,  " & vbCrLf &
"	`O`.`RaisonDesc`        AS `RaisonDesc`,  " & vbCrLf &
"	O.FKVersement		AS FKVersement,  " & vbCrLf &
"	GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed,  " & vbCrLf &
"	O.MontantComiComp       AS MontantCommission,  " & vbCrLf &
"	`LCS`.`DescFR`          AS `DescFR`,  " & vbCrLf &
"	`LCS`.`DescEN`          AS `DescEN`,  " & vbCrLf &
"	CAST(`O`.`DateEff` AS DATE) AS `DateEff`,  " & vbCrLf &
"	`O`.`NoFacture`         AS `Fact/Ojc`,  " & vbCrLf &
"	CAST(`O`.`DateOp` AS DATE) AS `DateOp`,  " & vbCrLf &
"	Pol.NoPolice			AS NoPolice,  " & vbCrLf &
"	`O`.`NoIARD`            AS `Police`,  " & vbCrLf &
"	`O`.`FkPolice`          AS `Num`,  " & vbCrLf &
"	F.CodeImp,  " & vbCrLf &
"	CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`,  " & vbCrLf &
"	CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`,  " & vbCrLf &
"	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`,  " & vbCrLf &
"	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`,  " & vbCrLf &
"	SUM(`O`.`NonTaxable`)   AS `NonTaxable`,  " & vbCrLf &
"	SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS `Honoraire`,  " & vbCrLf &
"	SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonoraireCie,  " & vbCrLf &
"	SUM(`O`.`FDMontant`)    AS `FDMontant`,  " & vbCrLf &
"	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`,  " & vbCrLf &
"	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`,  " & vbCrLf &
"	`O`.`TypePol`           AS `TypePol`,  " & vbCrLf &
"	E.CodeUtil  AS E_Code,  " & vbCrLf &
"	CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom,  " & vbCrLf &
"	P.CodeUtil  AS P_Code,  " & vbCrLf &
"	CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom,  " & vbCrLf &
"	IF(MAX(IFNULL(`O`.`FkDownload`,0))>0 OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` "";  " & vbCrLf &
"  " & vbCrLf &
" SET pRequete = ""  " & vbCrLf &
"	FROM `Operation` `O`  " & vbCrLf &
"	LEFT JOIN TempFactureUnique AS F  " & vbCrLf &
"	  ON F.FKFicheClient = O.FKClient  " & vbCrLf &
"	  AND F.NoFacture = O.NoFacture  " & vbCrLf &
"	  AND F.PKPolice = O.FkPolice  " & vbCrLf &
"	LEFT JOIN `Genres` `G`  " & vbCrLf &
"	  ON `O`.`FKGenre` = `G`.`PKGenre`  " & vbCrLf &
"	LEFT JOIN `Classes` `C`  " & vbCrLf &
"	  ON `O`.`FKClasse` = `C`.`PKClasse`  " & vbCrLf &
"	LEFT JOIN `LstCodeSousCodes` `LCS`  " & vbCrLf &
"	  ON `O`.`Code` = `LCS`.`Code`  " & vbCrLf &
"	  AND `O`.`SousCode` = `LCS`.`SousCode`  " & vbCrLf &
"	LEFT JOIN Employers AS E  " & vbCrLf &
"	  ON E.PKEmployer = O.PKUser  " & vbCrLf &
"	LEFT JOIN Employers AS P  " & vbCrLf &
"	  ON P.PKEmployer = O.PkProducteur  " & vbCrLf &
"	LEFT JOIN Polices AS Pol  " & vbCrLf &
"	  ON Pol.FKFicheClient = O.FKClient  " & vbCrLf &
"	  AND Pol.Policenum = O.FkPolice"";  " & vbCrLf &
"  " & vbCrLf &
"SET pWhere = CONCAT("" WHERE O.FKClient = "", pFicheClient);  " & vbCrLf &
"  " & vbCrLf &
" IF TRIM(pChamps) = """" THEN  " & vbCrLf &
"  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  " & vbCrLf &
" ELSE  " & vbCrLf &
"  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  " & vbCrLf &
" END IF;  " & vbCrLf &
"  " & vbCrLf &
" PREPARE stmt FROM @pRequete;  " & vbCrLf &
" EXECUTE stmt;  " & vbCrLf &
" DROP TEMPORARY TABLE IF EXISTS TempFactureUnique;  " & vbCrLf &
"END"

        ' pOrder and pGroup for this procedure are written against the aliases O, F, G, C, LCS, E,
        ' P and Pol. Here P is the producer's Employers row, not Polices as in the other
        ' procedures.
        AddToDictio("SP_V_HistoriqueSomme", vRoutine)

        '***sommaire_honnoraire_encaisse***************************
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_encaisse", "PKFicheClient, " & vbCrLf &
        "PoliceNum, " & vbCrLf &
        "NoPolice, " & vbCrLf &
        "PkOperation, " & vbCrLf &
        "PKClient, " & vbCrLf &
        "P.FKFicheClient, " & vbCrLf &
        "CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName, " & vbCrLf &
        "OperationSplited.NumOperation, " & vbCrLf &
        "OperationSplited.DatePeriode, " & vbCrLf &
        "OperationSplited.DateEff, " & vbCrLf &
        "OperationSplited.DateOp, " & vbCrLf &
        "OperationSplited.Montant, " & vbCrLf &
        "DescFR, " & vbCrLf &
        "DescEN, " & vbCrLf &
        "Type, " & vbCrLf &
        "if(Type=1,OperationSplited.Montant,0) as MontantCab, " & vbCrLf &
        "if(Type=2,OperationSplited.Montant,0) as MontantProd", UpdateRapportCol.SelectColumns)

        ' Footer row for the cashed fees summary. Aliases match the select list above, text
        ' columns are blank, and Montant is summed. MontantCab and MontantProd keep their Type 1
        ' and Type 2 split because the IF runs inside each SUM. Type itself is blank in the
        ' footer.
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_encaisse", "'' AS PKFicheClient,  " & vbCrLf &
        "'' AS PoliceNum,  " & vbCrLf &
        "'' AS NoPolice,  " & vbCrLf &
        "'' AS PkOperation, " & vbCrLf &
        "'' AS PKClient,  " & vbCrLf &
        "'' AS FKFicheClient,  " & vbCrLf &
        "'' AS NumOperation,  " & vbCrLf &
        "'' AS  ClientName,  " & vbCrLf &
        "'' AS DatePeriode,  " & vbCrLf &
        "'' AS DateEff,  " & vbCrLf &
        "'' AS DateOp,  " & vbCrLf &
        "SUM(OperationSplited.Montant) AS Montant,  " & vbCrLf &
        "'Total' AS DescFR,  " & vbCrLf &
        "'Total' AS DescEN,  " & vbCrLf &
        "'' AS Type, " & vbCrLf &
        "SUM(if(Type=1,OperationSplited.Montant,0)) as MontantCab, " & vbCrLf &
        "SUM(if(Type=2,OperationSplited.Montant,0)) as MontantProd", UpdateRapportCol.FooterSum)

        '***sommaire_honnoraire_facture***************************
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_facture", "PKFicheClient, " & vbCrLf &
        "PoliceNum, " & vbCrLf &
        "NoPolice, " & vbCrLf &
        "PkOperation, " & vbCrLf &
        "PKClient, " & vbCrLf &
        "P.FKFicheClient, " & vbCrLf &
        "CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName, " & vbCrLf &
        "OperationSplited.NumOperation, " & vbCrLf &
        "OperationSplited.DatePeriode, " & vbCrLf &
        "OperationSplited.DateEff, " & vbCrLf &
        "OperationSplited.DateOp, " & vbCrLf &
        "OperationSplited.Montant, " & vbCrLf &
        "DescFR, " & vbCrLf &
        "DescEN, " & vbCrLf &
        "Type, " & vbCrLf &
        "TF.Result AS HonPayedByCie, " & vbCrLf &
        "if(Type=1,OperationSplited.Montant,0) as MontantCab, " & vbCrLf &
        "if(Type=2,OperationSplited.Montant,0) as MontantProd", UpdateRapportCol.SelectColumns)

        ' Same footer for the invoiced fees summary, with HonPayedByCie blank; the select list
        ' reads that column from TF.Result.
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_facture", "'' AS PKFicheClient, " & vbCrLf &
        "'' AS PoliceNum, " & vbCrLf &
        "'' AS NoPolice, " & vbCrLf &
        "'' AS PkOperation, " & vbCrLf &
        "'' AS PKClient, " & vbCrLf &
        "'' AS FKFicheClient, " & vbCrLf &
        "'' AS  ClientName, " & vbCrLf &
        "'' AS NumOperation, " & vbCrLf &
        "'' AS DatePeriode, " & vbCrLf &
        "'' AS DateEff, " & vbCrLf &
        "'' AS DateOp, " & vbCrLf &
        "SUM(OperationSplited.Montant) AS Montant, " & vbCrLf &
        "'Total' AS DescFR, " & vbCrLf &
        "'Total' AS DescEN, " & vbCrLf &
        "'' AS Type, " & vbCrLf &
        "'' AS HonPayedByCie, " & vbCrLf &
        "SUM(if(Type=1,OperationSplited.Montant,0)) as MontantCab, " & vbCrLf &
        "SUM(if(Type=2,OperationSplited.Montant,0)) as MontantProd", UpdateRapportCol.FooterSum)

        '***Police*************************************
        UpdateRapportTable.UpdateTable("Police", "P.FKFicheClient, " & vbCrLf &
        "TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, " & vbCrLf &
        "TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert, " & vbCrLf &
        "CI.NomCourtFR  AS CI_NomCourtFR, " & vbCrLf &
        "CI.NomCourtEN  AS CI_NomCourtEN, " & vbCrLf &
        "M.CodeFR  AS M_CodeFR, " & vbCrLf &
        "M.CodeEN  AS M_CodeEN, " & vbCrLf &
        "P.PoliceNum, " & vbCrLf &
        "P.NoPolice, " & vbCrLf &
        "P.DateEffective, " & vbCrLf &
        "CL.DescCourtFR  AS CL_DescCourtFR, " & vbCrLf &
        "CL.DescCourtEN  AS CL_DescCourtEN, " & vbCrLf &
        "P.PrimeAnnuel, " & vbCrLf &
        "P.PrimeTotal AS Prime, " & vbCrLf &
        "Solde AS Solde, " & vbCrLf &
        "CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel, " & vbCrLf &
        "E.CodeUtil, " & vbCrLf &
        "CONCAT(E.Prenom,' ',E.Nom) AS E_Nom, " & vbCrLf &
        "MD.CodeModule AS Module", UpdateRapportCol.SelectColumns)

        ' Police footer: text columns are blank, and PrimeAnnuel, Prime and Solde are summed.
        ' Solde is not negated here, unlike in echeance, police_renouvelle and annulee.
        UpdateRapportTable.UpdateTable("Police", " '' AS FKFicheClient, " & vbCrLf &
        " '' AS Cli_Nom, " & vbCrLf &
        " '' AS Cli_NomInvert, " & vbCrLf &
        " ''  AS CI_NomCourtFR, " & vbCrLf &
        " ''  AS CI_NomCourtEN, " & vbCrLf &
        " ''  AS M_CodeFR, " & vbCrLf &
        " ''  AS M_CodeEN, " & vbCrLf &
        " '' AS NoPolice, " & vbCrLf &
        " '' AS PoliceNum, " & vbCrLf &
        " '' AS DateEffective, " & vbCrLf &
        " '' AS CL_DescCourtFR, " & vbCrLf &
        " ''  AS CL_DescCourtEN, " & vbCrLf &
        " SUM(P.PrimeAnnuel) AS PrimeAnnuel, " & vbCrLf &
        " SUM(P.PrimeTotal) AS Prime, " & vbCrLf &
        " SUM(P.Solde) AS Solde, " & vbCrLf &
        " '' AS Tel, " & vbCrLf &
        " '' AS CodeUtil, " & vbCrLf &
        " '' AS E_Nom, " & vbCrLf &
        "'' AS Module", UpdateRapportCol.FooterSum)

        '***echeance******************************
        UpdateRapportTable.UpdateTable("echeance", "P.FKFicheClient,    " & vbCrLf &
"TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,     " & vbCrLf &
"TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,    " & vbCrLf &
"if(ifnull(`FC`.FKLangue,0)=0,'FR','EN') as Lang,  " & vbCrLf &
" TRIM(CONCAT(C.Rue,' ',C.Ville,' ',C.CodePostal)) AS Cli_Addr,    " & vbCrLf &
"CI.NomCourtFR  AS CI_NomCourtFR,     " & vbCrLf &
"CI.NomCourtEN  AS CI_NomCourtEN,     " & vbCrLf &
"M.CodeFR  AS M_CodeFR,     " & vbCrLf &
"M.CodeEN  AS M_CodeEN,     " & vbCrLf &
"P.NoPolice,     " & vbCrLf &
"P.PoliceNum,     " & vbCrLf &
"P.DateEffective,     " & vbCrLf &
"P.DateEcheance,     " & vbCrLf &
"CL.DescCourtFR  AS CL_DescCourtFR,     " & vbCrLf &
"CL.DescCourtEN  AS CL_DescCourtEN,     " & vbCrLf &
"P.PrimeTotal AS Prime,     " & vbCrLf &
"P.PrimeAnnuel,     " & vbCrLf &
"P.PrimeAnnuel*P.Periode/12 as PrimeContrat,     " & vbCrLf &
"P.Solde*-1 AS Solde,     " & vbCrLf &
"CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel,     " & vbCrLf &
"E.CodeUtil,     " & vbCrLf &
"CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,    " & vbCrLf &
"CP.NoteInfoSup,   " & vbCrLf &
"P.FKEmployer as FKEmplProdPol, " & vbCrLf &
"MD.CodeModule AS Module", UpdateRapportCol.SelectColumns)

        ' Footer for echeance. It puts COUNT(*) in the FKFicheClient column, so the footer shows
        ' the number of policies there. PrimeContrat is PrimeAnnuel × Periode / 12, so 1200 with
        ' Periode 6 gives 600. Solde is negated in both the rows and the footer, so a balance of
        ' -250 shows as 250.
        UpdateRapportTable.UpdateTable("echeance", " COUNT(*) AS FKFicheClient,     " & vbCrLf &
 " '' AS Cli_Nom,     " & vbCrLf &
 " '' AS Cli_NomInvert,     " & vbCrLf &
 "'' as Lang,  " & vbCrLf &
 " '' AS Cli_Addr,     " & vbCrLf &
 " '' AS CI_NomCourtFR,     " & vbCrLf &
 " '' AS CI_NomCourtEN,     " & vbCrLf &
 " '' AS M_CodeFR,     " & vbCrLf &
 " '' AS M_CodeEN,     " & vbCrLf &
 " '' AS NoPolice,     " & vbCrLf &
 " '' AS PoliceNum,     " & vbCrLf &
 " '' AS DateEffective,     " & vbCrLf &
 " '' AS DateEcheance,     " & vbCrLf &
 " '' AS CL_DescCourtFR,     " & vbCrLf &
 " '' AS CL_DescCourtEN,     " & vbCrLf &
 " SUM(P.PrimeTotal) AS Prime,     " & vbCrLf &
 " SUM(P.PrimeAnnuel) AS PrimeAnnuel,     " & vbCrLf &
 " SUM(P.PrimeAnnuel*P.Periode/12) AS PrimeContrat,     " & vbCrLf &
 " SUM(P.Solde*-1) AS Solde,     " & vbCrLf &
 " '' AS Tel,     " & vbCrLf &
 " '' AS CodeUtil,     " & vbCrLf &
 " '' AS E_Nom,     " & vbCrLf &
 " '' AS NoteInfoSup,   " & vbCrLf &
"'' AS FKEmplProdPol,  " & vbCrLf &
"'' AS Module", UpdateRapportCol.FooterSum)

        '***police_renouvelle************************
        UpdateRapportTable.UpdateTable("police_renouvelle", " P.FKFicheClient, " & vbCrLf &
        " TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert, " & vbCrLf &
        " CI.NomCourtFR  AS CI_NomCourtFR, " & vbCrLf &
        " CI.NomCourtEN  AS CI_NomCourtEN, " & vbCrLf &
        " M.CodeFR  AS M_CodeFR, " & vbCrLf &
        " M.CodeEN  AS M_CodeEN, " & vbCrLf &
        " P.NoPolice, " & vbCrLf &
        " P.PoliceNum, " & vbCrLf &
        " P.DateEffective, " & vbCrLf &
        " P.DateEcheance, " & vbCrLf &
        " CL.DescCourtFR  AS CL_DescCourtFR, " & vbCrLf &
        " CL.DescCourtEN  AS CL_DescCourtEN, " & vbCrLf &
        " PrimeTotal AS Prime, " & vbCrLf &
        " Solde*-1 AS Solde, " & vbCrLf &
        " CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel, " & vbCrLf &
        " E.CodeUtil, " & vbCrLf &
        " CONCAT(E.Prenom,' ',E.Nom) AS E_Nom, " & vbCrLf &
        "MD.CodeModule AS Module", UpdateRapportCol.SelectColumns)

        ' police_renouvelle footer: Solde is negated on each row and then summed, matching the
        ' select list.
        UpdateRapportTable.UpdateTable("police_renouvelle", "'' AS FKFicheClient, " & vbCrLf &
        "'' AS Cli_Nom, " & vbCrLf &
        "'' AS Cli_NomInvert, " & vbCrLf &
        "'' AS CI_NomCourtFR, " & vbCrLf &
        "'' AS CI_NomCourtEN, " & vbCrLf &
        "'' AS M_CodeFR, " & vbCrLf &
        "'' AS M_CodeEN, " & vbCrLf &
        "'' AS NoPolice, " & vbCrLf &
        "'' AS PoliceNum, " & vbCrLf &
        "'' AS DateEffective, " & vbCrLf &
        "'' AS DateEcheance, " & vbCrLf &
        "'' AS CL_DescCourtFR, " & vbCrLf &
        "'' AS CL_DescCourtEN, " & vbCrLf &
        "SUM(PrimeTotal) AS Prime, " & vbCrLf &
        "SUM(Solde*-1) AS Solde, " & vbCrLf &
        "'' AS Tel, " & vbCrLf &
        "'' AS CodeUtil, " & vbCrLf &
        "'' AS E_Nom, " & vbCrLf &
        "'' AS Module", UpdateRapportCol.FooterSum)

        '***annulee*********************************
        UpdateRapportTable.UpdateTable("annulee", "P.FKFicheClient,  " & vbCrLf &
        "TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,  " & vbCrLf &
        "TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,  " & vbCrLf &
        "CI.NomCourtFR  AS CI_NomCourtFR,  " & vbCrLf &
        "CI.NomCourtEN  AS CI_NomCourtEN,  " & vbCrLf &
        "M.CodeFR  AS M_CodeFR,  " & vbCrLf &
        "M.CodeEN  AS M_CodeEN,  " & vbCrLf &
        "P.PoliceNum,  " & vbCrLf &
        "P.DateEffective,  " & vbCrLf &
        "P.DateEcheance,  " & vbCrLf &
        "P.NoPolice,  " & vbCrLf &
        "CL.DescCourtFR  AS CL_DescCourtFR,  " & vbCrLf &
        "CL.DescCourtEN  AS CL_DescCourtEN,  " & vbCrLf &
        "Solde*-1 AS Acompte,  " & vbCrLf &
        "CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel,  " & vbCrLf &
        "E.CodeUtil,  " & vbCrLf &
        "CONCAT(E.Prenom,' ',E.Nom) AS E_Nom, " & vbCrLf &
        "MD.CodeModule AS Module", UpdateRapportCol.SelectColumns)

        ' annulee footer: the negated Solde is reported under the name Acompte, both on each row
        ' and in the total.
        UpdateRapportTable.UpdateTable("annulee", "'' AS FKFicheClient, " & vbCrLf &
        "'' AS Cli_Nom, " & vbCrLf &
        "'' AS Cli_NomInvert, " & vbCrLf &
        "'' AS CI_NomCourtFR, " & vbCrLf &
        "'' AS CI_NomCourtEN, " & vbCrLf &
        "'' AS M_CodeFR, " & vbCrLf &
        "'' AS M_CodeEN, " & vbCrLf &
        "'' AS PoliceNum, " & vbCrLf &
        "'' AS DateEffective, " & vbCrLf &
        "'' AS DateEcheance, " & vbCrLf &
        "'' AS NoPolice, " & vbCrLf &
        "'' AS CL_DescCourtFR, " & vbCrLf &
        "'' AS CL_DescCourtEN, " & vbCrLf &
        "SUM(Solde*-1) AS Acompte, " & vbCrLf &
        "'' AS Tel, " & vbCrLf &
        "'' AS CodeUtil, " & vbCrLf &
        "'' AS E_Nom, " & vbCrLf &
        "'' AS Module", UpdateRapportCol.FooterSum)


        '***SP_V_TacheStatistique*********************
        vRoutine = New mEvroren.Routine() With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc
        }
        ' MinMax already holds one row per NoMemoOriginal and meets Taches only through its first
        ' key. The default field list with an empty pGroup therefore returns one row per
        ' NoMemoOriginal group. A pGroup is only needed to fold several groups together, for
        ' example by Closer.
        vRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' For each NoMemoOriginal, MinMax keeps the lowest and highest PkTache, the count, and the
        ' earliest and latest DateModifier. Any date at or before 1900-01-01 is raised to that
        ' day, while a NULL DateModifier stays NULL and is skipped by MIN and MAX. Rows with a
        ' NULL NoMemoOriginal share one group. Creator and Closer are inner joins, so a group
        ' whose first or last task names no Employers row drops out. PV matches the policy key
        ' with every 'V' removed, so 'V12' meets PoliceNum 12, and NoPolice falls back to PV when
        ' P has none. MinMax is not dropped at the end; the next call drops and rebuilds it.
        vRoutine.RoutineDefinition = "BEGIN " & vbCrLf &
" " & vbCrLf &
"DECLARE pRequete TEXT; " & vbCrLf &
"DECLARE pChampsDefault TEXT; " & vbCrLf &
" " & vbCrLf &
"DROP TEMPORARY TABLE IF EXISTS MinMax; " & vbCrLf &
"CREATE TEMPORARY TABLE MinMax (`Premier` INT(11), " & vbCrLf &
"  `Dernier` INT(11), " & vbCrLf &
"  `PremierDate` DATETIME, " & vbCrLf &
"  `DernierDate` DATETIME, " & vbCrLf &
"  `CountTache` INT(11), " & vbCrLf &
"  INDEX (`Premier`), " & vbCrLf &
"  INDEX (`Dernier`) " & vbCrLf &
") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci; " & vbCrLf &
"   " & vbCrLf &
"INSERT INTO MinMax (SELECT MIN(PkTache) AS Premier, MAX(PkTache) AS Dernier, MIN(IF(DateModifier<='1900-01-01 00:00:00','1900-01-01 00:00:00',DateModifier)) AS PremierDate, " & vbCrLf &
"					MAX(IF(DateModifier<='1900-01-01 00:00:00','1900-01-01 00:00:00',DateModifier)) AS DernierDate, COUNT(PkTache) AS CountTache " & vbCrLf &
"					FROM Taches " & vbCrLf &
"					GROUP BY NoMemoOriginal); " & vbCrLf &
" " & vbCrLf &
"SET pChampsDefault = ""Creator.Prenom AS CreatorPrenom, " & vbCrLf &
"	Creator.Nom AS CreatorNom, " & vbCrLf &
"	CONCAT(Creator.Prenom, ' ', Creator.Nom) AS CreatorNomPrenom, " & vbCrLf &
"	Closer.Prenom AS CloserPrenom, " & vbCrLf &
"	Closer.Nom AS CloserNom, " & vbCrLf &
"	CONCAT(Closer.Prenom, ' ', Closer.Nom) AS CloserNomPrenom, " & vbCrLf &
"	MinMax.*, " & vbCrLf &
"	EndTache.FKFicheClient, " & vbCrLf &
"	EndTache.FKPolice, " & vbCrLf &
"	IFNULL(P.NoPolice,PV.`NoPolice`) AS NoPolice, " & vbCrLf &
"	C.Prenom AS ClientPrenom, " & vbCrLf &
"	C.Nom AS ClientNom, " & vbCrLf &
"	CONCAT(C.Nom, ' ', C.Prenom) AS ClientNomPrenom, " & vbCrLf &
"	CONCAT(C.Prenom, ' ', C.Nom) AS ClientPrenomNom, " & vbCrLf &
"	MD.CodeModule AS Module""; " & vbCrLf &
" " & vbCrLf &
"SET pRequete = ""FROM Taches " & vbCrLf &
"	JOIN  MinMax " & vbCrLf &
"	  ON MinMax.Premier = Taches.PkTache " & vbCrLf &
"	JOIN Taches AS EndTache " & vbCrLf &
"	  ON EndTache.PkTache = MinMax.Dernier " & vbCrLf &
"	JOIN Employers AS Creator " & vbCrLf &
"	  ON Taches.FKEmployerDeQui = Creator.PKEmployer " & vbCrLf &
"	JOIN Employers AS Closer " & vbCrLf &
"	  ON EndTache.FKEmployerDeQui = Closer.PKEmployer " & vbCrLf &
"	LEFT JOIN Polices AS P " & vbCrLf &
"	  ON EndTache.FKPolice = P.PoliceNum  " & vbCrLf &
"	  AND EndTache.FKFicheClient = P.FKFicheClient " & vbCrLf &
"	LEFT JOIN PoliceVie AS PV " & vbCrLf &
"	  ON PV.`FKFicheClient` = EndTache.`FKFicheClient` " & vbCrLf &
"	  AND PV.`PoliceNum` = REPLACE(EndTache.`FKPolice`,'V','') " & vbCrLf &
"	LEFT JOIN Succursales AS S " & vbCrLf &
"	  ON P.FKSuccursales = S.ID " & vbCrLf &
"	LEFT JOIN FicheClient AS FC " & vbCrLf &
"	  ON FC.PKFicheClient = EndTache.FKFicheClient " & vbCrLf &
"	LEFT JOIN Modules AS MD " & vbCrLf &
"	  ON FC.FKModule = MD.PKModule " & vbCrLf &
"	LEFT JOIN Clients AS C " & vbCrLf &
"	  ON C.PKClient = FC.FKClient""; " & vbCrLf &
" " & vbCrLf &
"  IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
"  ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
"  END IF; " & vbCrLf &
"           " & vbCrLf &
"  PREPARE stmt FROM @pRequete; " & vbCrLf &
" " & vbCrLf &
"  EXECUTE stmt; " & vbCrLf &
"END"

        ' pWhere is applied after MinMax is joined. It is written against Taches (the first task),
        ' EndTache (the last task), MinMax, Creator, Closer, P, PV, S, FC, MD and C.
        AddToDictio("SP_V_TacheStatistique", vRoutine)

        '***Activite*********************************
        UpdateRapportTable.UpdateTable("Activite", "(/* Tache */ " & vbCrLf &
        "	SELECT 'Taches' AS Source, m.FKFicheClient, CAST(m.FKPolice AS SIGNED INTEGER) AS 'FKPolice', m.DatePour AS DateEff, m.DateHeureCreation AS DateOp, DATE_FORMAT(m.DateHeureCreation,'%T') AS TimeOp, CONCAT(ms.NomTypeFR, ' - ', st.NomSousTypeFR , IFNULL(CONCAT(' - ', m.FkConcernat),'')) AS Sujet, REPLACE(REPLACE(REPLACE(m.Contenu, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, ArchiveTache <= 0 AS Actif, e.PkEmployer AS EmployerID " & vbCrLf &
        "	FROM Taches AS m LEFT JOIN FicheClient AS f ON f.PKFicheClient = m.FKFicheClient  " & vbCrLf &
        "	LEFT JOIN Clients AS c  " & vbCrLf &
        "	  ON c.PKClient = f.FKClient  " & vbCrLf &
        "	LEFT JOIN TachesType AS ms  " & vbCrLf &
        "	  ON ms.PkType = m.FkType  " & vbCrLf &
        "	LEFT JOIN TachesSousType AS st  " & vbCrLf &
        "	  ON st.PkSousType = m.FkSousType  " & vbCrLf &
        "	LEFT JOIN Employers AS e  " & vbCrLf &
        "	  ON e.PkEmployer = m.FkEmployerDeQui  " & vbCrLf &
        "	LEFT JOIN TachesAQui AS ma  " & vbCrLf &
        "	  ON ma.FkTache = m.PkTache  " & vbCrLf &
        "	LEFT JOIN TachesPriorite AS tp  " & vbCrLf &
        "	  ON tp.PKPriorite = m.FKPriorite  " & vbCrLf &
        "	LEFT JOIN Polices P  " & vbCrLf &
        "	  ON P.FKFicheClient = m.FKFicheClient  " & vbCrLf &
        "	  AND P.PoliceNum = m.FKPolice  " & vbCrLf &
        "	LEFT JOIN Classes C  " & vbCrLf &
        "	  ON C.PKClasse = P.FKClasse " & vbCrLf &
        "	WHERE ((ArchiveTache >= 0 AND CodeType <> 'log')  " & vbCrLf &
        "	  OR (CodeType = 'log' AND ArchiveTache >= 0))  " & vbCrLf &
        "	  AND e.PkEmployer {0} " & vbCrLf &
        "	UNION   " & vbCrLf &
        "	/* Ouverture fiche client */   " & vbCrLf &
        "	SELECT 'OuvertureFC' AS Source, FkFicheClientID AS FKFicheClient, 0 AS FKPolice, `FicheClientOpenLog`.`Date` AS DateEff,`FicheClientOpenLog`.`Date` AS DateOp, DATE_FORMAT(`FicheClientOpenLog`.`Date`,'%T') AS TimeOp, 'Ouverture fiche client' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(Prenom, ' ', Nom, ' a ouvert la fiche client')), '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, -1 AS Actif, FKEmployerID AS EmployerID  " & vbCrLf &
        "	FROM `FicheClientOpenLog`  " & vbCrLf &
        "	LEFT JOIN Employers  " & vbCrLf &
        "	  ON FKEmployerID = PKEmployer  " & vbCrLf &
        "	WHERE FKEmployerID {0} " & vbCrLf &
        "	UNION   " & vbCrLf &
        "	/* Note Attention */ " & vbCrLf &
        "	SELECT 'NoteAttentions' AS Source, FKFicheClient, FKPolice AS FKPolice, DateCreation AS DateEff,DateCreation AS DateOp, DATE_FORMAT(DateCreation,'%T') AS TimeOp, IF(FKTypeNoteAttention = 0, 'Note', 'Attention') AS Sujet, REPLACE(REPLACE(REPLACE(Texte, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Actif, FKEmployer AS EmployerID  " & vbCrLf &
        "	FROM NoteAttentions  " & vbCrLf &
        "	WHERE FKEmployer {0} " & vbCrLf &
        "	UNION   " & vbCrLf &
        "	/* Scan */   " & vbCrLf &
        "	SELECT  'FilesSansPapier' AS Source, FKFicheClient, CAST(FKPolice AS SIGNED INTEGER), Created AS DateEff, Created AS DateOp, DATE_FORMAT(Created,'%T') AS TimeOp,FileName AS Sujet, REPLACE(REPLACE(REPLACE(`Desc`, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Deleted = 0 AS Actif, Uploader AS EmployerID  " & vbCrLf &
        "	FROM FilesSansPapier  " & vbCrLf &
        "	WHERE Uploader {0} " & vbCrLf &
        "	  AND Deleted = 0 " & vbCrLf &
        "	UNION   " & vbCrLf &
        "	/* AutoProp */   " & vbCrLf &
        "	SELECT 'Auto Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r',' '), '\n', ' '), '\t', ' ') AS Contenu,actif <> 'N' AS Actif, CreatedBy AS EmployerID  " & vbCrLf &
        "	FROM AutoProp  " & vbCrLf &
        "	WHERE CreatedBy {0} " & vbCrLf &
        "	UNION   " & vbCrLf &
        "	/* Impression de Recu */ " & vbCrLf &
        "	SELECT 'Reçu' AS Source, FKFicheClient AS FKFicheClient, 0 AS FKPolice, R.DateEffective AS DateEff, R.DateDemande AS DateOp, DATE_FORMAT(R.DateDemande,'%T') AS TimeOp, 'Demande de reçu' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(E.Prenom, ' ', E.Nom, ' à demandé le reçu ',R.FKNumOperation,' de ', FORMAT(R.Montant,2),'$' )), '\r',' '),'\n',' '),'\t', ' ') AS Texte, -1 AS Actif, R.FKEmployer AS EmployerID " & vbCrLf &
        "	FROM Recu AS R " & vbCrLf &
        "	LEFT JOIN Employers AS E " & vbCrLf &
        "	  ON R.FKEmployer = E.PKEmployer " & vbCrLf &
        "	WHERE R.FKEmployer {0} " & vbCrLf &
        "	UNION " & vbCrLf &
        "	/* HabiProp */ " & vbCrLf &
        "	SELECT 'Habi Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte,actif <> 'N' AS Actif, CreatedBy AS EmployerID " & vbCrLf &
        "	FROM HabiProp " & vbCrLf &
        "	WHERE CreatedBy {0} " & vbCrLf &
        "	UNION " & vbCrLf &
        "	/*LogEmployer*/ " & vbCrLf &
        "	SELECT 'Action de l''usagé' AS Source, FKFiche AS FKFicheClient, FKPolice AS NoPolice, TimeLog AS DateEff, TimeLog AS DateOp, DATE_FORMAT(TimeLog,'%T') AS TimeOp, DescFR AS Sujet, REPLACE(REPLACE(REPLACE(Description, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, 1 AS Actif, FKUser AS EmployerID " & vbCrLf &
        "	FROM LogUsers " & vbCrLf &
        "	JOIN LogType " & vbCrLf &
        "	  ON LogUsers.FKType = LogType.PKLogType " & vbCrLf &
        "	WHERE FKUser {0} " & vbCrLf &
        "        UNION " & vbCrLf &
        "	/* Operation */ " & vbCrLf &
        "        SELECT 'Operation' AS Source, O.FKClient AS FKFicheClient, CAST(O.FkPolice AS SIGNED INTEGER) AS FKPolice, `O`.`DateEff`, `O`.`DateOp`, DATE_FORMAT(O.DateOp,'%T') AS TimeOp,`LCS`.`DescFR` AS Sujet,CONCAT(CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) , ' - ', `O`.`NoIARD`, ' - ', `O`.`MontantBrut`+`O`.`MontantTaxe`+`O`.`Honoraire`+`O`.`FDMontant`, ' $') AS Texte, 1 AS Actif, O.PkUser AS EmployerID " & vbCrLf &
        "	FROM `Operation` `O`  " & vbCrLf &
        "	LEFT JOIN `Genres` `G`  " & vbCrLf &
        "	  ON `O`.`FKGenre` = `G`.`PKGenre`  " & vbCrLf &
        "	LEFT JOIN `Classes` `C`  " & vbCrLf &
        "	  ON `O`.`FKClasse` = `C`.`PKClasse` " & vbCrLf &
        "	LEFT JOIN `LstCodeSousCodes` `LCS`  " & vbCrLf &
        "	  ON `O`.`Code` = `LCS`.`Code`  " & vbCrLf &
        "	  AND `O`.`SousCode` = `LCS`.`SousCode` " & vbCrLf &
        "	WHERE O.PkUser {0} " & vbCrLf &
        "	GROUP BY `O`.`NumOperation`,`O`.`RenversementNumOper`,`O`.`NoIARD`, `O`.`FkPolice`,DateEff, `O`.`FKCodeSousCode` " & vbCrLf &
        "	UNION " & vbCrLf &
        "	/* TELEPHONE */ " & vbCrLf &
        "	SELECT 'Action Tel' AS Source, FKFicheClient, FKPolice, `StartTime` AS DateEff,`AnswerTime` AS DateOp, DATE_FORMAT(`AnswerTime`,'%T') AS TimeOp, CONCAT(IF(`Type`='CDR','Enregistrement',IF(`Type`='Call','Appel','')),' ', IF(`CalledExtension`<>`Calling`,'Entrant','Sortant')) AS Sujet, TRIM(CONCAT(IFNULL(CallerID,''),' ',IFNULL(Calling,''),' ',IFNULL(Called,''),' ',IFNULL(`CallerIDNumber`,''),' ',IFNULL(`CallerIDName`,''))) AS Texte, IFNULL(`FKEmployerTransferer`,0)>0 AS Actif, FKEmployer AS EmployerID  " & vbCrLf &
        "	FROM B2B2C " & vbCrLf &
        "	WHERE FKEmployer {0} " & vbCrLf &
        "	ORDER BY DateEff DESC " & vbCrLf &
        "        ) AS `Data` " & vbCrLf &
        "LEFT JOIN Employers E  " & vbCrLf &
        "  ON E.PKEmployer = Data.EmployerID " & vbCrLf &
        "LEFT JOIN FicheClient AS FC " & vbCrLf &
        "  ON FC.PKFicheClient = Data.FKFicheClient " & vbCrLf &
        "LEFT JOIN Clients as C " & vbCrLf &
        "  ON C.PKClient = FC.FKClient", UpdateRapportCol.Tables)

        '***RetentionMensuel*******************************
        UpdateRapportTable.UpdateTable("RetentionMensuel", "Date,DateEff,Producteur,TypePol,Assureur", UpdateRapportCol.UI)

        '***payable_producteur*****************************
        UpdateRapportTable.UpdateTable("payable_producteur", "O.FKClient AS FKFicheClient,    " & vbCrLf &
"TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,    " & vbCrLf &
"TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,    " & vbCrLf &
"CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,    " & vbCrLf &
"Ci.NomCourtFR AS Ci_NomCourtFR,    " & vbCrLf &
"Ci.NomCourtEN AS Ci_NomCourtEN,    " & vbCrLf &
"O.NoIARD,    " & vbCrLf &
"O.FkPolice,    " & vbCrLf &
"O.NumOperation,    " & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR,    " & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN,    " & vbCrLf &
"LCSC.GroupeDescFR AS LCSC_GroupeDescFR,    " & vbCrLf &
"LCSC.GroupeDescEN AS LCSC_GroupeDescEN,    " & vbCrLf &
"O.DateOp,    " & vbCrLf &
"O.DateEff,    " & vbCrLf &
"O.MontantBrut,    " & vbCrLf &
"SUM(O.MontantTaxe) AS MontantTaxe,    " & vbCrLf &
"IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,    " & vbCrLf &
"O.TauxComiProd,    " & vbCrLf &
"PP.PartPaye,    " & vbCrLf &
"ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,    " & vbCrLf &
"MontantComiComp - ROUND(    " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,    " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,    " & vbCrLf &
"IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,    " & vbCrLf &
"IFNULL(FCA.Montant, 0) AS FDCabinet,    " & vbCrLf &
"ROUND(    " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,    " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,    " & vbCrLf &
"SUM(IFNULL(F.Montant, 0)) AS FD,    " & vbCrLf &
"round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2) AS Hon,    " & vbCrLf &
"ROUND(    " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,    " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,    " & vbCrLf &
"IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -     " & vbCrLf &
"ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable,    " & vbCrLf &
"ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent,    " & vbCrLf &
"ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2) AS CommN5pour,    " & vbCrLf &
"IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0) AS PourN5pour,   " & vbCrLf &
"ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2) AS CommR2pour,    " & vbCrLf &
"IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2) AS PourR2pour, " & vbCrLf &
"ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075),2) AS CommR075pour,    " & vbCrLf &
"IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,0.75) AS PourR075pour", UpdateRapportCol.SelectColumns)

        ' Footer for payable_producteur. Each amount repeats its row expression inside SUM, so
        ' rounding happens per row before the total. Commission on 1000 at a rate of 15 that
        ' differs from MontantComiComp is 150, then × TauxComiProd 50 % = 75, then × PartPaye 60 %
        ' = 45.00. A rate equal to MontantComiComp uses that amount directly, and HisCIME puts
        ' MontantComiProd in place of the rate product. The 5 % column applies while DateEff
        ' precedes DateFinTauxNouvelle; otherwise the 2 % and 0.75 % columns do, so 1000 gives
        ' 50.00, or 20.00 and 7.50. A NULL DateFinTauxNouvelle takes the 2 % and 0.75 % branch.
        UpdateRapportTable.UpdateTable("payable_producteur", "'' AS FKFicheClient,   " & vbCrLf &
"'' AS Cli_NomComplet,   " & vbCrLf &
"'' AS Cli_NomCompletInvert,   " & vbCrLf &
"'' AS Prod_NomComplet,   " & vbCrLf &
"'' AS Ci_NomCourtFR,   " & vbCrLf &
"'' AS Ci_NomCourtEN,   " & vbCrLf &
"'' AS NoIARD,   " & vbCrLf &
"'' AS FkPolice,   " & vbCrLf &
"'' AS NumOperation,   " & vbCrLf &
"'' AS Cl_DescCourtFR,   " & vbCrLf &
"'' AS Cl_DescCourtEN,   " & vbCrLf &
"'' AS LCSC_GroupeDescFR,   " & vbCrLf &
"'' AS LCSC_GroupeDescEN,   " & vbCrLf &
"'' AS DateOp,   " & vbCrLf &
"'' AS DateEff,   " & vbCrLf &
"SUM(O.MontantBrut) AS MontantBrut,   " & vbCrLf &
"SUM(O.MontantTaxe) AS MontantTaxe,   " & vbCrLf &
"'' AS TauxComiComp,   " & vbCrLf &
"'' AS TauxComiProd,   " & vbCrLf &
"'' AS PartPaye,   " & vbCrLf &
"'' AS TauxResultant,   " & vbCrLf &
"SUM(ROUND(   " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,   " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,   " & vbCrLf &
"SUM(IFNULL(F.Montant, 0)) AS FD,   " & vbCrLf &
"SUM(round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2)) AS Hon,   " & vbCrLf &
"SUM(MontantComiComp - ROUND(   " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,   " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,   " & vbCrLf &
"SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,   " & vbCrLf &
"SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,   " & vbCrLf &
"SUM(ROUND(   " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,   " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,   " & vbCrLf &
"SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -    " & vbCrLf &
"ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable,   " & vbCrLf &
"SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent,   " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2)) AS CommN5pour,   " & vbCrLf &
"null AS PourN5pour,   " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2)) AS CommR2pour,   " & vbCrLf &
"null AS PourR2pour,   " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075),2)) AS CommR075pour,   " & vbCrLf &
"null AS PourR075pour", UpdateRapportCol.FooterSum)

        '***somprodProducteur
        UpdateRapportTable.UpdateTable("somprodProducteur", "DP.Nom, " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commission_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol IN ('A','D'), round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_AD,  " & vbCrLf &
        "SUM(IF(O.TypePol IN ('A','D'), CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_AD", UpdateRapportCol.SelectColumns)

        ' Footer for somprodProducteur. It repeats the select expressions with the producer name
        ' blank, so its totals equal the sum of the producer rows only while both texts stay
        ' identical. Agence columns take TypePol 'A'. Direct columns take every non-NULL TypePol
        ' other than 'A'; a NULL TypePol fails both tests and lands in neither. The AD columns
        ' take 'A' and 'D' together. These expressions use TauxComiComp only, without
        ' NewTauxComiComp. The fee part is the F amount plus the PartPaye share of the first
        ' type-2 fee: F 10 with a fee of 40 at PartPaye 50 gives 10 + 20 = 30.00.
        UpdateRapportTable.UpdateTable("somprodProducteur", " '' AS Nom, " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commission_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct,  " & vbCrLf &
        "SUM(IF(O.TypePol IN ('A','D'), round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_AD,  " & vbCrLf &
        "SUM(IF(O.TypePol IN ('A','D'), CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_AD", UpdateRapportCol.FooterSum)

        '***BordereauPolice
        UpdateRapportTable.UpdateTable("BordereauPolice", "CD.`NomMoyenFR`,    " & vbCrLf &
        "CD.`NomMoyenEN`,    " & vbCrLf &
        "IF(P.`FKMode` = 1,'A','D') AS TypePol,    " & vbCrLf &
        "CL.`DescCourtFR`,    " & vbCrLf &
        "CL.`DescCourtEN`,    " & vbCrLf &
        "TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd,    " & vbCrLf &
        "P.`FKFicheClient`,    " & vbCrLf &
        "P.`Solde`,    " & vbCrLf &
        "P.`PoliceNum`,    " & vbCrLf &
        "L.`NomFR` AS LangueFR,    " & vbCrLf &
        "L.`NomEN` AS LangueEN,    " & vbCrLf &
        "REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,    " & vbCrLf &
        "TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,    " & vbCrLf &
        "TRIM(IFNULL(CC.App,'')) AS AppChantier,    " & vbCrLf &
        "TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,    " & vbCrLf &
        "TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,    " & vbCrLf &
        "IFNULL(CA.`Display_EN`,'') AS AffectationEN,    " & vbCrLf &
        "IFNULL(CA.`Display_FR`,'') AS AffectationFR,    " & vbCrLf &
        "IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,    " & vbCrLf &
        "IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,    " & vbCrLf &
        "CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,    " & vbCrLf &
        "CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,    " & vbCrLf &
        "P.`NoPolice`,     " & vbCrLf &
        "TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,    " & vbCrLf &
        "C.`Rue`,    " & vbCrLf &
        "C.`Ville`,    " & vbCrLf &
        "C.`Province`,    " & vbCrLf &
        "C.`CodePostal`,    " & vbCrLf &
        "CONCAT(TRIM(CONCAT(TRIM(IFNULL(C.Telephone,'')), '  ', TRIM(IFNULL(C.`TelTrav`,'')))), '  ',TRIM(IFNULL(C.TelCell,''))) AS InfoTelephone,  " & vbCrLf &
        "CP.`LimParSin`,    " & vbCrLf &
        "CP.`LimParYear`,    " & vbCrLf &
        "CP.`Franchise`,    " & vbCrLf &
        "CP.`FranchiseOriginal`,    " & vbCrLf &
        "CP.`NbRepresentant`,  " & vbCrLf &
        "CP.Recette,  " & vbCrLf &
        "CRP.DescFR AS RepresantantFR,  " & vbCrLf &
        "CRP.DescEN AS RepresantantEN,  " & vbCrLf &
        "CAST(P.`DateEffective` AS DATE) AS `DateEffective`,    " & vbCrLf &
        "CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,    " & vbCrLf &
        "(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,    " & vbCrLf &
        "CP.`Flex`,    " & vbCrLf &
        "CP.`PrimeAnnuel`,    " & vbCrLf &
        "P.PrimeAnnuel AS AnnuelPolice,   " & vbCrLf &
        "SUM(O.`MontantBrut`) AS MontantBrut,    " & vbCrLf &
        "SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,    " & vbCrLf &
        "SUM(O.`MontantTaxe`) AS MontantTaxe,    " & vbCrLf &
        "SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,    " & vbCrLf &
        "SUM(O.`MontantComiComp`) AS MontantComiComp,    " & vbCrLf &
        "SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,    " & vbCrLf &
        "IFNULL(FI.ShortCode,'') AS Financement,    " & vbCrLf &
        "CP.`CDPSF`,    " & vbCrLf &
        "CP.NoteInfoSup,    " & vbCrLf &
        "GetEmailsFormated(C.Courriel) AS Internet,    " & vbCrLf &
        "S.NomLongFR AS NomSucc,   " & vbCrLf &
        "G.DescCourtFR AS GenreFR,   " & vbCrLf &
        "G.DescCourtEN AS GenreEN,   " & vbCrLf &
        "P.NoContractFinancement,  " & vbCrLf &
        "lSP.NomLongFR as StatutPolFR,  " & vbCrLf &
        "lSP.NomLongEN as StatutPolEN, " & vbCrLf &
        "CP.`EmployerAdditionnel`, " & vbCrLf &
        "CP.`AssuAdditionnel`, " & vbCrLf &
        "CP.ProvAB,  " & vbCrLf &
        "CP.ProvBC,  " & vbCrLf &
        "CP.ProvPE,  " & vbCrLf &
        "CP.ProvMB,  " & vbCrLf &
        "CP.ProvNB,  " & vbCrLf &
        "CP.ProvNS,  " & vbCrLf &
        "CP.ProvON,  " & vbCrLf &
        "CP.ProvQC,  " & vbCrLf &
        "CP.ProvSK,  " & vbCrLf &
        "CP.ProvNL", UpdateRapportCol.SelectColumns)


        '***CoteNouv
        UpdateRapportTable.UpdateTable("CoteNouv", "Fixe  " & vbCrLf &
        "Texte|Execute  " & vbCrLf &
        "Prime|SUM(Prime);  " & vbCrLf &
        "Quotes|SUM(ISQuote);  " & vbCrLf &
        "Vendu|SUM(ISVendu);  " & vbCrLf &
        "Ratio|SUM(ISVendu)/SUM(ISQuote)*100;", UpdateRapportCol.FooterResumeFR)

        ' English footer summary, with the same lines as the French one above. After the 'Fixe'
        ' and 'Texte|Execute' header, each line is a label, a pipe and an expression ending in
        ' ';'. Ratio is sold over quoted times 100, so 3 sold out of 12 quotes gives 25. With no
        ' quotes, the division by zero yields NULL in MySQL.
        UpdateRapportTable.UpdateTable("CoteNouv", "Fixe  " & vbCrLf &
        "Texte|Execute  " & vbCrLf &
        "Prime|SUM(Prime);  " & vbCrLf &
        "Quotes|SUM(ISQuote);  " & vbCrLf &
        "Vendu|SUM(ISVendu);  " & vbCrLf &
        "Ratio|SUM(ISVendu)/SUM(ISQuote)*100;", UpdateRapportCol.FooterResumeEN)

        'Province Sélectionné à l'intérieur du plan de commission quand le producteur est actif
        G_DBConnection.AddColumnToTable("CommProp", "ProvAB", "ALTER TABLE `CommProp` ADD COLUMN `ProvAB` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        ' ProvAB and the nine columns after it flag provinces on CommProp. Each is TINYINT(1),
        ' nullable, with default 0, so existing rows read 0 after the ALTER. The BordereauPolice
        ' select list above reads columns with the same ten names through alias CP.
        G_DBConnection.AddColumnToTable("CommProp", "ProvBC", "ALTER TABLE `CommProp` ADD COLUMN `ProvBC` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvPE", "ALTER TABLE `CommProp` ADD COLUMN `ProvPE` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvMB", "ALTER TABLE `CommProp` ADD COLUMN `ProvMB` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvNB", "ALTER TABLE `CommProp` ADD COLUMN `ProvNB` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvNS", "ALTER TABLE `CommProp` ADD COLUMN `ProvNS` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvON", "ALTER TABLE `CommProp` ADD COLUMN `ProvON` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvQC", "ALTER TABLE `CommProp` ADD COLUMN `ProvQC` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvSK", "ALTER TABLE `CommProp` ADD COLUMN `ProvSK` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")
        G_DBConnection.AddColumnToTable("CommProp", "ProvNL", "ALTER TABLE `CommProp` ADD COLUMN `ProvNL` TINYINT (1) DEFAULT 0 NULL;", False, "DATABASE()")

        '***SP_V_ClosingPromoteur********************
        vRoutine = New mEvroren.Routine() With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc
        }
        ' Seven parameters: the four SQL fragments used by the other procedures, then pChampsSUM
        ' for an optional totals result set, then the period bounds as DATE values. pDateA is the
        ' day after the last day counted.
        vRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT,pChampsSUM TEXT,pDateDe DATE, pDateA DATE)"

        ' tmpClosing is keyed on client and policy, so the inserts merge into one row per key.
        ' Quotes set DateCot. AutoProp and then HabiProp downloads set DateSoum and MntSoum, with
        ' HabiProp winning on a shared key. New-business operations set NoIARD, DateNouv and
        ' MntNouv. When several operations share a key, the last one processed wins, and no ORDER
        ' BY fixes which that is. Each Period flag is 1 when its date falls between pDateDe and
        ' one second before pDateA. A missing date counts as 1900-01-01, and a NULL bound gives
        ' NULL. The totals set uses pWhere only, so it returns one row. A NULL pChampsSUM skips
        ' it.
        vRoutine.RoutineDefinition = "BEGIN " & vbCrLf &
              "DECLARE pRequete TEXT; " & vbCrLf &
              "DECLARE pRequeteSUM TEXT; " & vbCrLf &
              "DECLARE pChampsDefault TEXT; " & vbCrLf &
              " " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "-- Creation d'une table temporaire -- " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "DROP TEMPORARY TABLE IF EXISTS tmpClosing ; " & vbCrLf &
              "CREATE TEMPORARY TABLE tmpClosing ( " & vbCrLf &
              "  `FkFicheClient` INT (11) NOT NULL, " & vbCrLf &
              "  `NoPolice` INT (11), " & vbCrLf &
              "  `NoIARD` VARCHAR (200), " & vbCrLf &
              "  `DateCot` DATETIME, " & vbCrLf &
              "  `DateSoum` DATETIME, " & vbCrLf &
              "  `MntSoum` DECIMAL (12, 2), " & vbCrLf &
              "  `DateNouv` DATETIME, " & vbCrLf &
              "  `MntNouv` DECIMAL (12, 2), " & vbCrLf &
              "  PeriodCot TINYINT (1), " & vbCrLf &
              "  PeriodSoum TINYINT (1), " & vbCrLf &
              "  PeriodNouv TINYINT (1),  " & vbCrLf &
              "PRIMARY KEY (`FkFicheClient`,NoPolice) " & vbCrLf &
              "); " & vbCrLf &
              " " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "-- Ajout des quotation  -- " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "INSERT INTO tmpClosing " & vbCrLf &
              "( " & vbCrLf &
              "	FKFicheClient,  " & vbCrLf &
              "	`NoPolice`, " & vbCrLf &
              "	`NoIARD`, " & vbCrLf &
              "	DateCot " & vbCrLf &
              ") " & vbCrLf &
              "SELECT  " & vbCrLf &
              "	O.`FKClient` AS FKFicheClient,  " & vbCrLf &
              "	O.`FkPolice`, " & vbCrLf &
              "	O.`NoIARD`, " & vbCrLf &
              "	O.`DateOp` " & vbCrLf &
              "FROM Operation AS O " & vbCrLf &
              "WHERE O.`Code`='Q' AND O.`SousCode` LIKE 'N%' " & vbCrLf &
              "ON DUPLICATE KEY UPDATE DateCot = O.`DateOp`; " & vbCrLf &
              " " & vbCrLf &
              " " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "-- de la date de la premiere face downloader -- " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "INSERT INTO tmpClosing " & vbCrLf &
              "( " & vbCrLf &
              "	FKFicheClient,  " & vbCrLf &
              "	`NoPolice`, " & vbCrLf &
              "	DateSoum, " & vbCrLf &
              "	MntSoum " & vbCrLf &
              ") " & vbCrLf &
              "SELECT * FROM  " & vbCrLf &
              "( " & vbCrLf &
              "SELECT  " & vbCrLf &
              "	A.FKFicheClient,  " & vbCrLf &
              "	A.`NoPolice`, " & vbCrLf &
              "	A.`DlDate`, " & vbCrLf &
              "	A.`TotPrm` " & vbCrLf &
              "FROM AutoProp AS A  " & vbCrLf &
              "WHERE NOT ISNULL(A.`FkDownload`) -- AND A.`DlDate`>'2014-01-01'  " & vbCrLf &
              "GROUP BY A.`FKFicheClient`,A.`NoPolice` " & vbCrLf &
              ") AS dta " & vbCrLf &
              "ON DUPLICATE KEY UPDATE DateSoum = dta.`DlDate`,MntSoum=dta.TotPrm; " & vbCrLf &
              " " & vbCrLf &
              "INSERT INTO tmpClosing " & vbCrLf &
              "( " & vbCrLf &
              "	FKFicheClient,  " & vbCrLf &
              "	`NoPolice`, " & vbCrLf &
              "	DateSoum, " & vbCrLf &
              "	MntSoum " & vbCrLf &
              ") " & vbCrLf &
              "SELECT * FROM  " & vbCrLf &
              "( " & vbCrLf &
              "SELECT  " & vbCrLf &
              "	P.FKFicheClient,  " & vbCrLf &
              "	P.`NoPolice`, " & vbCrLf &
              "	P.`DlDate`, " & vbCrLf &
              "	SUM(HE.Prime) AS TotPrm " & vbCrLf &
              "FROM HabiProp AS P  " & vbCrLf &
              "	LEFT JOIN HabiEmplacements AS HE ON P.`FKFicheClient`=HE.FKFicheClient AND P.`NoPolice` = HE.NoPolice AND P.DLSequence=HE.DLSequence " & vbCrLf &
              "WHERE NOT ISNULL(P.`FkDownload`) -- AND P.`DlDate`>'2014-01-01'  " & vbCrLf &
              "GROUP BY P.`FKFicheClient`,P.`NoPolice` " & vbCrLf &
              ") AS dta " & vbCrLf &
              "ON DUPLICATE KEY UPDATE DateSoum = dta.`DlDate`,MntSoum=dta.TotPrm; " & vbCrLf &
              " " & vbCrLf &
              " " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "-- des factures de nouvelle -- " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "INSERT INTO tmpClosing " & vbCrLf &
              "( " & vbCrLf &
              "	FKFicheClient,  " & vbCrLf &
              "	`NoPolice`, " & vbCrLf &
              "	`NoIARD`, " & vbCrLf &
              "	DateNouv, " & vbCrLf &
              "	MntNouv " & vbCrLf &
              ") " & vbCrLf &
              "SELECT  " & vbCrLf &
              "	O.`FKClient` AS FKFicheClient,  " & vbCrLf &
              "	O.`FkPolice`, " & vbCrLf &
              "	O.`NoIARD`, " & vbCrLf &
              "	O.`DateOp`, " & vbCrLf &
              "	O.`MontantBrut` " & vbCrLf &
              "FROM Operation AS O " & vbCrLf &
              "WHERE O.`Code`='N' AND O.`SousCode` IN ('-','N','P','Q') " & vbCrLf &
              "ON DUPLICATE KEY UPDATE NoIARD = O.`NoIARD`,DateNouv=O.`DateOp`,MntNouv=O.`MontantBrut`; " & vbCrLf &
              " " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "--  -- " & vbCrLf &
              "-- ******************************** -- " & vbCrLf &
              "UPDATE tmpClosing SET PeriodCot = IFNULL(DateCot,'1900-01-01') BETWEEN pDateDe AND DATE_ADD(pDateA,INTERVAL -1 SECOND); " & vbCrLf &
              "UPDATE tmpClosing SET PeriodSoum = IFNULL(DateSoum,'1900-01-01') BETWEEN pDateDe AND DATE_ADD(pDateA,INTERVAL -1 SECOND); " & vbCrLf &
              "UPDATE tmpClosing SET PeriodNouv = IFNULL(DateNouv,'1900-01-01') BETWEEN pDateDe AND DATE_ADD(pDateA,INTERVAL -1 SECOND); " & vbCrLf &
              " " & vbCrLf &
              " " & vbCrLf &
              "SET pChampsDefault = ""	TC.`FkFicheClient`, " & vbCrLf &
              "	TC.`NoPolice`, " & vbCrLf &
              "	TC.`NoIARD`, " & vbCrLf &
              "	TC.`DateCot`, " & vbCrLf &
              "	TC.`DateSoum`, " & vbCrLf &
              "	TC.`MntSoum`, " & vbCrLf &
              "	TC.`DateNouv`, " & vbCrLf &
              "	TC.`MntNouv`, " & vbCrLf &
              "	TC.PeriodCot, " & vbCrLf &
              "	TC.PeriodSoum, " & vbCrLf &
              "	TC.PeriodNouv, " & vbCrLf &
              "	TRIM(CONCAT(C.`Prenom`,' ',C.`Nom`)) AS NomClient, " & vbCrLf &
              "	CD.`NomMoyenFR` AS AssureurFR, " & vbCrLf &
              "	CD.`NomMoyenEN` AS AssureurEN, " & vbCrLf &
              "	PP1.`DescFR` AS Prom1FR, " & vbCrLf &
              "	PP1.`DescEN` AS Prom1EN, " & vbCrLf &
              "	PP2.`DescFR` AS Prom2FR, " & vbCrLf &
              "	PP2.`DescEN` AS Prom2EN""; " & vbCrLf &
              "   " & vbCrLf &
              "  SET pRequete = ""FROM tmpClosing AS TC " & vbCrLf &
              "	LEFT JOIN Polices AS P ON TC.FkFicheClient=P.`FKFicheClient` AND TC.NoPolice=P.`PoliceNum` " & vbCrLf &
              "	LEFT JOIN Clients AS C ON C.`PKClient` = P.`FKClient` " & vbCrLf &
              "	LEFT JOIN CieDetails AS CD ON CD.`PKCieDetail`=P.`FKCie` " & vbCrLf &
              "	LEFT JOIN `PromoteurPolice` AS PP1 ON PP1.`PKPromoteurPolice` = P.`FKPromoteurPolice1` " & vbCrLf &
              "	LEFT JOIN `PromoteurPolice` AS PP2 ON PP2.`PKPromoteurPolice` = P.`FKPromoteurPolice2`""; " & vbCrLf &
              "	 " & vbCrLf &
              "IF TRIM(pChamps) = """" THEN " & vbCrLf &
              "	SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder,"";""); " & vbCrLf &
              "ELSE  " & vbCrLf &
              "	SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder,"";""); " & vbCrLf &
              "END IF; " & vbCrLf &
              "  " & vbCrLf &
              "PREPARE stmt FROM @pRequete; " & vbCrLf &
              "EXECUTE stmt; " & vbCrLf &
              " " & vbCrLf &
              "IF TRIM(pChampsSUM) <> """" THEN " & vbCrLf &
              "	SET @pRequeteSUM = CONCAT("" Select "",pChampsSUM,"" "",pRequete,"" "",pWhere,"";""); " & vbCrLf &
              "	PREPARE stmt FROM @pRequeteSUM; " & vbCrLf &
              "	EXECUTE stmt; " & vbCrLf &
              "END IF; " & vbCrLf &
              "DROP TEMPORARY TABLE IF EXISTS tmpClosing ; " & vbCrLf &
              " " & vbCrLf &
              "    END"
        ' The closing reports below name this procedure in their Tables column, and their select
        ' lists read TC, P, C, CD, PP1 and PP2.
        AddToDictio("SP_V_ClosingPromoteur", vRoutine)

        '***PromoCommClosing
        G_DBConnection.addRapport("PromoCommClosing", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','PromoCommClosing','Promoteur Closing','Promoteur Closing','Promoteur Closing','Promoteur Closing','FkFicheClient,\r\nNoPolice,\r\nNoIARD,\r\nDateCot,\r\nDateSoum,\r\nMntSoum,\r\nDateNouv,\r\nMntNouv,\r\nPeriodCot,\r\nPeriodSoum,\r\nPeriodNouv,\r\nNomClient,\r\nAssureurFR,\r\nAssureurEN,\r\nProm1FR,\r\nProm1EN,\r\nProm2FR,\r\nProm2EN','FkFicheClient,\r\nNoPolice,\r\nNoIARD,\r\nDateCot,\r\nDateSoum,\r\nMntSoum,\r\nDateNouv,\r\nMntNouv,\r\nPeriodCot,\r\nPeriodSoum,\r\nPeriodNouv,\r\nNomClient,\r\nAssureurFR,\r\nAssureurEN,\r\nProm1FR,\r\nProm1EN,\r\nProm2FR,\r\nProm2EN','TC.`FkFicheClient`,\r\n	TC.`NoPolice`,\r\n	TC.`NoIARD`,\r\n	TC.`DateCot`,\r\n	TC.`DateSoum`,\r\n	TC.`MntSoum`,\r\n	TC.`DateNouv`,\r\n	TC.`MntNouv`,\r\n	TC.PeriodCot,\r\n	TC.PeriodSoum,\r\n	TC.PeriodNouv,\r\n	TRIM(CONCAT(C.`Prenom`,\' \',C.`Nom`)) AS NomClient,\r\n	CD.`NomMoyenFR` AS AssureurFR,\r\n	CD.`NomMoyenEN` AS AssureurEN,\r\n	PP1.`DescFR` AS Prom1FR,\r\n	PP1.`DescEN` AS Prom1EN,\r\n	PP2.`DescFR` AS Prom2FR,\r\n	PP2.`DescEN` AS Prom2EN','SP_V_ClosingPromoteur',' TC.PeriodCot <> 0 OR TC.PeriodSoum <> 0 OR TC.PeriodNouv',NULL,NULL,'ORDER BY FKFicheClient,NoPolice','\'\' as `FkFicheClient`,\r\n	\'\' as `NoPolice`,\r\n	\'\' as `NoIARD`,\r\n	\'\' as `DateCot`,\r\n	\'\' as `DateSoum`,\r\n	SUM(TC.`MntSoum`) AS `MntSoum`,\r\n	\'\' as `DateNouv`,\r\n	SUM(TC.`MntNouv`) AS MntNouv,\r\n	sum(PeriodCot) as PeriodCot,\r\n	sum(PeriodSoum) as PeriodSoum,\r\n	sum(PeriodNouv) as PeriodNouv,\r\n	\'\' AS NomClient,\r\n	\'\' AS AssureurFR,\r\n	\'\' AS AssureurEN,\r\n	\'\' AS Prom1FR,\r\n	\'\' AS Prom1EN,\r\n	\'\' AS Prom2FR,\r\n	\'\' AS Prom2EN',NULL,NULL,NULL,'Date,DateOp,Assureur,Module,Succursale,Promoteur','ChampDateOpName','Evroren',NULL,'P.FKSuccursales','P.FKModule			','O.DateEff','P.DateEcheance','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','PP2.`PKPromoteurPolice`',NULL,NULL,NULL,'P.FKCie',NULL,NULL,NULL,NULL,NULL,'1','FormatDateSP7param','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2020-02-13 10:41:21');")
        ' Sum1 and Sum2 use SP_V_ClosingPromoteur as their Tables value and keep the detail
        ' report's Where text. They carry aggregate select lists and group and order on the first
        ' (Sum1) or second (Sum2) promoter's French description. Inside the SQL literals, \r\n
        ' becomes a line break in the stored text and \' an apostrophe.
        G_DBConnection.addRapport("PromoCommClosingSum1", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','PromoCommClosingSum1','Sommaire Promoteur 1 finalisé','Sommaire Promoteur 1 Closing','Sommaire Promoteur 1 finalisé','Sommaire Promoteur 1 Closing','`MntSoum`,\r\nMntNouv,\r\nPeriodCot,\r\nPeriodSoum,\r\nPeriodNouv,\r\nProm1FR,\r\nProm1EN,\r\nProm2FR,\r\nProm2EN\r\n','`MntSoum`,\r\nMntNouv,\r\nPeriodCot,\r\nPeriodSoum,\r\nPeriodNouv,\r\nProm1FR,\r\nProm1EN,\r\nProm2FR,\r\nProm2EN\r\n','	SUM(TC.`MntSoum`) AS `MntSoum`,\r\n	SUM(TC.`MntNouv`) AS MntNouv,\r\n	SUM(PeriodCot) AS PeriodCot,\r\n	SUM(PeriodSoum) AS PeriodSoum,\r\n	SUM(PeriodNouv) AS PeriodNouv,\r\n	PP1.`DescFR` AS Prom1FR,\r\n	PP1.`DescEN` AS Prom1EN,\r\n	PP2.`DescFR` AS Prom2FR,\r\n	PP2.`DescEN` AS Prom2EN','SP_V_ClosingPromoteur',' TC.PeriodCot <> 0 OR TC.PeriodSoum <> 0 OR TC.PeriodNouv','GROUP BY PP1.`DescFR`',NULL,'ORDER BY PP1.`DescFR`','	SUM(TC.`MntSoum`) AS `MntSoum`,\r\n	SUM(TC.`MntNouv`) AS MntNouv,\r\n	SUM(PeriodCot) AS PeriodCot,\r\n	SUM(PeriodSoum) AS PeriodSoum,\r\n	SUM(PeriodNouv) AS PeriodNouv,\r\n	PP1.`DescFR` AS Prom1FR,\r\n	PP1.`DescEN` AS Prom1EN,\r\n	PP2.`DescFR` AS Prom2FR,\r\n	PP2.`DescEN` AS Prom2EN',NULL,NULL,NULL,'Date,DateOp,Assureur,Module,Succursale,Promoteur','ChampDateOpName','Evroren',NULL,'P.FKSuccursales','P.FKModule			','O.DateEff','P.DateEcheance','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','PP2.`PKPromoteurPolice`',NULL,NULL,NULL,'P.FKCie',NULL,NULL,NULL,NULL,NULL,'1','FormatDateSP7param','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2020-02-13 10:41:21');")
        ' Same row as Sum1 except for the Ident, the labels, and the GROUP BY and ORDER BY on PP2.
        G_DBConnection.addRapport("PromoCommClosingSum2", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','PromoCommClosingSum2','Sommaire Promoteur 2 finalisé','Sommaire Promoteur 2 Closing','Sommaire Promoteur 2 finalisé','Sommaire Promoteur 2 Closing','`MntSoum`,\r\nMntNouv,\r\nPeriodCot,\r\nPeriodSoum,\r\nPeriodNouv,\r\nProm1FR,\r\nProm1EN,\r\nProm2FR,\r\nProm2EN\r\n','`MntSoum`,\r\nMntNouv,\r\nPeriodCot,\r\nPeriodSoum,\r\nPeriodNouv,\r\nProm1FR,\r\nProm1EN,\r\nProm2FR,\r\nProm2EN\r\n','	SUM(TC.`MntSoum`) AS `MntSoum`,\r\n	SUM(TC.`MntNouv`) AS MntNouv,\r\n	SUM(PeriodCot) AS PeriodCot,\r\n	SUM(PeriodSoum) AS PeriodSoum,\r\n	SUM(PeriodNouv) AS PeriodNouv,\r\n	PP1.`DescFR` AS Prom1FR,\r\n	PP1.`DescEN` AS Prom1EN,\r\n	PP2.`DescFR` AS Prom2FR,\r\n	PP2.`DescEN` AS Prom2EN','SP_V_ClosingPromoteur',' TC.PeriodCot <> 0 OR TC.PeriodSoum <> 0 OR TC.PeriodNouv','GROUP BY PP2.`DescFR`',NULL,'ORDER BY PP2.`DescFR`','	SUM(TC.`MntSoum`) AS `MntSoum`,\r\n	SUM(TC.`MntNouv`) AS MntNouv,\r\n	SUM(PeriodCot) AS PeriodCot,\r\n	SUM(PeriodSoum) AS PeriodSoum,\r\n	SUM(PeriodNouv) AS PeriodNouv,\r\n	PP1.`DescFR` AS Prom1FR,\r\n	PP1.`DescEN` AS Prom1EN,\r\n	PP2.`DescFR` AS Prom2FR,\r\n	PP2.`DescEN` AS Prom2EN',NULL,NULL,NULL,'Date,DateOp,Assureur,Module,Succursale,Promoteur','ChampDateOpName','Evroren',NULL,'P.FKSuccursales','P.FKModule			','O.DateEff','P.DateEcheance','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','PP2.`PKPromoteurPolice`',NULL,NULL,NULL,'P.FKCie',NULL,NULL,NULL,NULL,NULL,'1','FormatDateSP7param','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2020-02-13 10:41:21');")
        ' Replaces the French label written by the insert above. This update and the ones below
        ' must stay after the addRapport calls that create these rows.
        UpdateRapportTable.UpdateTable("PromoCommClosing", "Promoteur finalisé", UpdateRapportCol.DescFR)
        ' DescTxtFR gets the same French label. DescEN and DescTxtEN keep 'Promoteur Closing' from
        ' the insert.
        UpdateRapportTable.UpdateTable("PromoCommClosing", "Promoteur finalisé", UpdateRapportCol.DescTxtFR)
        ' Adds TypePol to the filter list of all three closing reports.
        UpdateRapportTable.UpdateTable("PromoCommClosing", "Date,DateOp,TypePol,Assureur,Module,Succursale,Promoteur", UpdateRapportCol.UI)
        ' Sum1 gets the same filter list as the detail report, with TypePol after DateOp.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum1", "Date,DateOp,TypePol,Assureur,Module,Succursale,Promoteur", UpdateRapportCol.UI)
        ' Sum2 likewise, so all three closing reports offer identical filters.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum2", "Date,DateOp,TypePol,Assureur,Module,Succursale,Promoteur", UpdateRapportCol.UI)
        ' The detail report filters on either promoter, and Sum1 only on the first. Sum2 keeps the
        ' PP2 key it was inserted with.
        UpdateRapportTable.UpdateTable("PromoCommClosing", "PP1.`PKPromoteurPolice`,PP2.`PKPromoteurPolice`", UpdateRapportCol.ChampPromoteur)
        ' Sum1 groups and orders on PP1.DescFR, and its promoter filter now uses the same PP1 key.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum1", "PP1.`PKPromoteurPolice`", UpdateRapportCol.ChampPromoteur)
        ' Gives the three closing reports a genre field; their inserts left it NULL.
        UpdateRapportTable.UpdateTable("PromoCommClosing", "P.FKGenre", UpdateRapportCol.ChampFKGenreName)
        ' P is the Polices alias in SP_V_ClosingPromoteur's FROM text, joined on client and
        ' PoliceNum, so P.FKGenre resolves for all three reports.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum1", "P.FKGenre", UpdateRapportCol.ChampFKGenreName)
        ' Sum2 reads the same P.FKGenre through that join.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum2", "P.FKGenre", UpdateRapportCol.ChampFKGenreName)
        ' Footer for Sum1, and for Sum2 below: totals with blank promoter labels. It replaces the
        ' footer from the insert, which repeated the promoter columns.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum1", "	SUM(TC.`MntSoum`) AS `MntSoum`, " & vbCrLf &
                                        "	SUM(TC.`MntNouv`) AS MntNouv, " & vbCrLf &
                                        "	SUM(PeriodCot) AS PeriodCot, " & vbCrLf &
                                        "	SUM(PeriodSoum) AS PeriodSoum, " & vbCrLf &
                                        "	SUM(PeriodNouv) AS PeriodNouv, " & vbCrLf &
                                        "	'' AS Prom1FR, " & vbCrLf &
                                        "	'' AS Prom1EN, " & vbCrLf &
                                        "	'' AS Prom2FR, " & vbCrLf &
                                        "	'' AS Prom2EN", UpdateRapportCol.FooterSum)
        ' Sum2's footer is identical to Sum1's, since both run the same procedure and select the
        ' same aliases.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum2", "	SUM(TC.`MntSoum`) AS `MntSoum`, " & vbCrLf &
                                        "	SUM(TC.`MntNouv`) AS MntNouv, " & vbCrLf &
                                        "	SUM(PeriodCot) AS PeriodCot, " & vbCrLf &
                                        "	SUM(PeriodSoum) AS PeriodSoum, " & vbCrLf &
                                        "	SUM(PeriodNouv) AS PeriodNouv, " & vbCrLf &
                                        "	'' AS Prom1FR, " & vbCrLf &
                                        "	'' AS Prom1EN, " & vbCrLf &
                                        "	'' AS Prom2FR, " & vbCrLf &
                                        "	'' AS Prom2EN", UpdateRapportCol.FooterSum)
        ' Sum1's select list now joins the distinct first-promoter names of each group with ', '.
        ' Sum2 keeps the select list from its insert.
        UpdateRapportTable.UpdateTable("PromoCommClosingSum1", "	SUM(TC.`MntSoum`) AS `MntSoum`, " & vbCrLf &
                                        "	SUM(TC.`MntNouv`) AS MntNouv, " & vbCrLf &
                                        "	SUM(PeriodCot) AS PeriodCot, " & vbCrLf &
                                        "	SUM(PeriodSoum) AS PeriodSoum, " & vbCrLf &
                                        "	SUM(PeriodNouv) AS PeriodNouv, " & vbCrLf &
                                        "	GROUP_CONCAT(DISTINCT PP1.`DescFR` SEPARATOR ', ') AS Prom1FR, " & vbCrLf &
                                        "	GROUP_CONCAT(DISTINCT PP1.`DescEN` SEPARATOR ', ') AS Prom1EN, " & vbCrLf &
                                        "	PP2.`DescFR` AS Prom2FR, " & vbCrLf &
                                        "	PP2.`DescEN` AS Prom2EN", UpdateRapportCol.SelectColumns)

        ' Sets FullCommeNet to 1 on the DownloadConfig rows of every CieDetails row whose company
        ' CodeIBM contains either code; the leading and trailing % make it a substring match. It
        ' has no guard, and running it again writes the same value.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE DownloadConfig AS DC JOIN CieDetails AS CD ON DC.`FKCieDetail`=CD.`PKCieDetail` JOIN Cies AS C ON CD.`FKCie` = C.`PKCie` SET  FullCommeNet =1 WHERE C.`CodeIBM` LIKE '%IBM905PEMB05%' OR C.`CodeIBM` LIKE '%IBM905PAFC10%';")

        'Modif FactureImpression***************************************************
        UpdateRapportTable.UpdateTable("FactureImpression", "Liste des demandes d'impression de factures", UpdateRapportCol.DescFR)
        ' The English label gets the same meaning as the French one, and the Txt columns below
        ' repeat the short descriptions.
        UpdateRapportTable.UpdateTable("FactureImpression", "List of invoice printing requests", UpdateRapportCol.DescEN)
        ' DescTxtFR repeats DescFR word for word.
        UpdateRapportTable.UpdateTable("FactureImpression", "Liste des demandes d'impression de factures", UpdateRapportCol.DescTxtFR)
        ' DescTxtEN repeats DescEN word for word.
        UpdateRapportTable.UpdateTable("FactureImpression", "List of invoice printing requests", UpdateRapportCol.DescTxtEN)
        'Fin Modif FactureImpression***********************************************

        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE `PKLogType`=70;", 1) = 0 Then

            ' Inserted only when the count check finds no LogType row with key 70, so running the
            ' step again does not add a second one.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LogType` (`PKLogType`, `DescFR`, `DescEN`, `UpdateDate`) VALUES('70','Modification SansPapier','PaperFree change','2020-02-25 00:00:00');")
        End If

        ' The guard counts the whole AttachmentType group in EvrorenPublic.CodeCSIO, not each
        ' code. If any row of the group exists, none of the inserts below run, so a group that was
        ' loaded only in part stays that way. The table is qualified with EvrorenPublic, so it is
        ' reached whatever database the connection has selected.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeCSIO AS CC WHERE CC.`Groupe`= 'AttachmentType';", 1) = 0 Then
            ' Sent as one batch of INSERT statements separated by ';'. Nothing here wraps them in
            ' a transaction. Rows written before a failing statement stay, and the group check
            ' above then skips the whole batch on later runs. Inside the SQL literals, \' is an
            ' apostrophe and \n a line break in Remarques. The VB pair \"" yields \" for the
            ' double quotes around the VC description. All of this needs NO_BACKSLASH_ESCAPES to
            ' be off.
            G_DBConnection.ExecuteNonQueryDistant("insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','998','Aucun','None',NULL,NULL,'<AttachmentTypeCd>, <RequestedViewCd>','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','ADV','Matériel publicitaire','Advertising Material',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','AM','Association/affiliation','Association/Membership',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','ANR','Rapport annuel','Annual Report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','APP','Expertise','Appraisal',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','ATP','DÉSUET (utiliser code POP)  Preuve d\'achat - système antivol','DEPRECATED (use code POP)  Anti-theft Proof Of Purchase',NULL,NULL,'MR 12-017','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BAC','Certificat - système d\'alarme','Burglar Alarm Certificate',NULL,NULL,'MR 12-017,\nCSIO-2015-011','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BEV','Évaluateur','Building Evaluator',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BIP','Pertes d\'exploitation - Feuille de travail, profits','Business Interruption - Profits Worksheet',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BKA','Autorisation bancaire','Banking Authorization',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BLA','Questionnaire - dynamitage','Blasting Questionnaire',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BLN','Avis de facturation','Billing Notice',NULL,NULL,'MR 12-079','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BOS','Contrat de vente','Bill of Sale',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BRO','Brochure','Brochure',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','BYL','Règlements','Bylaws',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','CAT','Catalogue','Catalogue',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','CIR','Rapport d\'enquête','Claim Investigation Report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','CRM','Proposition d\'assurance contre le vol et le détournement','Crime Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','CRT','Certificat','Certificate',NULL,NULL,'XMR 11-030','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','CSW','Garantie Classe II - coffres-forts','Class II Safe Warranty',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','CTP','Publication - Consommation et commerce','Consumer and Trade Publication',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','DAO','Proposition d\'assurance - Administrateurs et Dirigeants','Directors and Officers Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','DAY','Proposition d\'assurance - Garderies','Daycare Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','DDD','Assurance 3 D (contre les détournements, la disparition et la destruction) - formule générale','Comprehensive Dishonesty, Disappearance & Destruction',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','DEC','Déclaration de police','Policy Declaration',NULL,NULL,'MR 11-036','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','DRL','Permis de conduire','Driver\'s Licence',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','DRS','Liste du conducteur','Driver\'s List',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','DTC','Certificat de formation du conducteur','Driver Training Certificate',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','EAO','Proposition d\'assurance - Responsabilité civile professionnelle','Errors and Omissions Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','EDM','Mémorandum données électroniques ','Electronic Data Memorandum',NULL,NULL,'MR 11-036','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','EFT','Formulaire de virement automatique signé','Signed Electronic Funds Transfer Form',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','ENG','Rapport d\'ingénierie','Engineering Report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','ERF','Formulaire de demande d\'évaluation','Evaluation Request Form',NULL,NULL,'XMR 11-030','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','EXP','Police venant à échéance','Expiring Policy',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','FAC','DÉSUET (utiliser code CRT)  Certificat d\'alarme incendie','DEPRECATED (use code CRT)  Fire Alarm Certificate',NULL,NULL,'MR 12-017','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','FBN','Dernier avis de facturation','Final Bill Notice',NULL,NULL,'MR 12-079','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','FID','Proposition d\'assurance contre les détournements','Fidelity Bond Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','GOV','Documents législatifs gouvernementaux','Government Legislative Papers',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','IN','Rapport financier','Financial Statement',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','INS','Rapport d\'inspection','Inspection Report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','INT','Directives','Instructions',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','INV','État de compte','Account Statement',NULL,NULL,'CSIO-2018-087','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','IOR','Rapport organisationnel intérimaire','Interim Organizational Report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','LAB','Étiquette','Label',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','LAU','Lettre d\'autorisation','Letter of Authorization',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','LEX','Antécédents d\'un risque','Letter of Experience',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','LHI','Historique des sinistres','Loss History',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','LIA','Proposition d\'assurance responsabilité civile','Liability Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','LIC','Certificat de responsabilité civile','Liability certificates',NULL,NULL,'CSIO-2018-087','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','MED','Rapport médical','Medical Report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','MUN','Proposition d\'assurance - Municipalité','Municipality Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','MVR','Rapport automobile','Motor Vehicle Report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','MVS','Énoncés de mission et vision','Mission, Vision Statement',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','NEW','Article de journal','Newspaper Article',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','NSM','Formulaire non-fumeur','Non-smoker Form',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','OPN','Rappel de paiement tardif','Overdue Payment Notice',NULL,NULL,'MR 12-079','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','OTH','Autre','Other',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','OTQ','Questionnaire - Réservoir d\'huile','Oil Tank Questionnaire',NULL,NULL,'MR 12-017,\nMR 07-459,\nCSIO-2015-011','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','OWN','Droit de propriété','Ownership',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','PHO','Photographie','Photograph',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','POL','Dossier permanent sur la pollution','Pollution Permanent Record',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','POP','Preuve d\'achat','Proof of Purchase',NULL,NULL,'XMR 11-030','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','PPH','Historique des polices précédentes','Prior Policy History',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','PRE','Rapport de pré-inspection','Pre-inspection report',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','PRN','Rappel de paiement','Payment Reminder Notice',NULL,NULL,'MR 12-083','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','PRO','Sondage sur la sécurité d\'un produit','Product Safety Survey',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','PRQ','Questionnaire sur les produits','Products Questionnaire',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','QCP','Procédure de contrôle de la qualité','Quality Control Procedure',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','QST','Questionnaire','Questionnaire',NULL,NULL,'XMR 11-030','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','RCW','Feuille(s) de travail - Valeur à neuf','Replacement Cost Worksheet(s)',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','RET','Déclaration - Formulaire de rabais pour les retraités','Declaration for Retiree Discount Form',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','RFN','Avis de remboursement','Refund Notice',NULL,NULL,'MR 12-079','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','ROI','Quittance du cessionnaire','Release of Interest',NULL,NULL,'XMR 11-030','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','RRN','Renvoi de l\'avis de rejet','Return Rejection Notice',NULL,NULL,'MR 12-079','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','RSG','Bulletin étudiant','Record of Student Grades',NULL,NULL,'CSIO-2015-020','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','RWL','Proposition de renouvellement','Renewal Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SAF','Certificat de sécurité','Safety Certificate',NULL,NULL,'MR 12-017,\nCSIO-2015-011','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SBQ','Questionnaire - refoulement d\'égouts','Sewer Backup Questionnaire',NULL,NULL,'MR 12-017,\nMR 07-515,\nCSIO-2015-011','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SCH','Tableau  ','Schedule',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SIT','Diagramme des lieux','Site Diagram',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SKI','Proposition d\'assurance pour les stations de ski','Ski Resort Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SLI','Estimation des risques (responsabilité civile)','Survey of (Liability) Hazards',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SOL','Questionnaire sur le chauffage à combustible solide','Solid Fuel Heating Questionnaire',NULL,NULL,'MR 12-017\nCSIO-2015-011','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','SOV','État des valeurs (déclaration des existences) OQLF','Statement of Values',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','STD','Contrat d\'entretien ','Standards Service Contract',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','TRA','Magazine spécialisé','Trade Magazine',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','TRU','Acte de fiducie','Trust Indenture',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','UMB','Proposition d\'assurance responsabilité civile complémentaire','Umbrella Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','VC','Chèque portant la mention \""annulé\""','Void Cheque',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','WDN','Avis de rejet','Withdrawal Notice',NULL,NULL,'MR 12-079','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','WRN','Refus de l\'avis de rejet','Withdrawal Rejection Notice',NULL,NULL,'MR 12-079','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','WRP','Proposition d\'assurance responsabilité civile globale de chantier','Wrap-up Application',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02'); " & vbCrLf &
"insert into EvrorenPublic.CodeCSIO (`Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) values('AttachmentType','--','YEL','Pages Jaunes','Yellow Pages',NULL,NULL,'','A vérifier',NULL,NULL,'2020-02-27 14:35:02');")
        End If

    End Sub

End Module
