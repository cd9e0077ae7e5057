Partial Public Module Changement_1_11

    ''' <summary>
    ''' Runs one batch of database changes in sequence. It builds the SP_V_FactureInfo and
    ''' SP_V_PayableProducteur stored-procedure definitions and passes each to AddToDictio. It adds
    ''' three columns through G_DBConnection.AddColumnToTable. It replaces the select and footer
    ''' column lists of the PlacementAppel, somprodass, somprodProducteur, somprodSouAgent and
    ''' payable_producteur reports through UpdateRapportTable.UpdateTable. Every report except
    ''' PlacementAppel gets two calls, one with UpdateRapportCol.SelectColumns and one with
    ''' UpdateRapportCol.FooterSum. The footer text reuses the select list's aliases, so the two
    ''' lists stay aligned by column name.
    ''' </summary>
    Private Sub ChangementMaxime_1_11_80()

        ' A Routine holds the pieces of one stored procedure: its kind, its parameter list and its
        ' body text. Further down, r is pointed at a new Routine rather than cleared, so the
        ' object given to AddToDictio for SP_V_FactureInfo is not touched by the assignments for
        ' the second procedure.
        Dim r As New Routine
        r.ChangeTab = False
        ' The body ends by preparing and executing a statement assembled at run time. MySQL allows
        ' that dynamic SQL in a stored procedure but not in a stored function, so the routine kind
        ' must stay StoredProc.
        r.RoutineType = e_RoutineType.StoredProc
        ' The four TEXT parameters are spliced into the statement verbatim, in the order pWhere,
        ' pGroup, pOrder, which differs from their declaration order. Each must therefore carry
        ' its own keyword, for example pWhere = 'WHERE Factures.NoFacture = 12', pGroup = 'GROUP
        ' BY Factures.NoFacture' and pOrder empty. MySQL CONCAT returns NULL when any argument is
        ' NULL, so a NULL in any parameter leaves @pRequete NULL and PREPARE fails; unused clauses
        ' must be passed as empty strings.
        r.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' In SQL the default field list is delimited by double quotes, written here as doubled
        ' quotes in VB, because the list itself holds single-quoted literals such as ' $' and ' /
        ' '. Money columns are summed, formatted to two decimals and suffixed with ' $': a Montant
        ' sum of 1234.5 gives '1,234.50 $'. Credit and debit pairs split a value by sign. A sum of
        ' -50 fills FA_MontantCredit with '-50.00 $' and leaves FA_MontantDebit empty. Zero goes
        ' to the debit side because that test is >= 0; the tax, taxable, fee and HonTotal pairs
        ' use > 0, so zero fills neither side.
        r.RoutineDefinition = "BEGIN
  DECLARE pRequete TEXT ;
  DECLARE pChampsDefault TEXT ;
  SET pChampsDefault = """ & vbCrLf & _
"  `Factures`.`PKFacture`              AS `FA_PKFacture`," & vbCrLf & _
"  `Factures`.`FKCabinet`              AS `FA_FKCabinet`," & vbCrLf & _
"  `Factures`.`FKSucc`                 AS `FA_FKSucc`," & vbCrLf & _
"  `Factures`.`NoFacture`              AS `FA_NoFacture`," & vbCrLf & _
"  `Factures`.`NoPolice`               AS `FA_NoPolice`," & vbCrLf & _
"  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`," & vbCrLf & _
"  `Factures`.`PKUser`                 AS `FA_PKUser`," & vbCrLf & _
"  `Factures`.`FKProducteur`           AS `FA_FKProducteur`," & vbCrLf & _
"  `Factures`.`PKPolice`               AS `FA_PKPolice`," & vbCrLf & _
"  `Factures`.`FKGenre`                AS `FA_FKGenre`," & vbCrLf & _
"  `Factures`.`CodeImp`                AS `FA_CodeImp`," & vbCrLf & _
"  `Factures`.`Module`                 AS `FA_Module`," & vbCrLf & _
"  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`," & vbCrLf & _
"  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`," & vbCrLf & _
"  `Factures`.`TypePol`                AS `FA_TypePol`," & vbCrLf & _
"  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`," & vbCrLf & _
"  `Factures`.`DateEff`                As `FA_DateEff`," & vbCrLf & _
"  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`," & vbCrLf & _
"  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`," & vbCrLf & _
"  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`," & vbCrLf & _
"  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`," & vbCrLf & _
"  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`," & vbCrLf & _
"  `Factures`.`Code`                   AS `FA_Code`," & vbCrLf & _
"  `Factures`.`SousCode`               AS `FA_SousCode`," & vbCrLf & _
"  `CO`.`DescFR`                       AS `CO_Desc_FR`," & vbCrLf & _
"  `CO`.`DescEN`                       AS `CO_Desc_EN`," & vbCrLf & _
"  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`," & vbCrLf & _
"  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`," & vbCrLf & _
"  `CO`.`NotesFR`                      AS `CO_Notes_FR`," & vbCrLf & _
"  `CO`.`NotesEN`                      AS `CO_Notes_EN`," & vbCrLf & _
"  CAST(CONCAT(SUM(`Factures`.`Acompte`),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`," & vbCrLf & _
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`," & vbCrLf & _
"  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`," & vbCrLf & _
"  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`," & vbCrLf & _
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`," & vbCrLf & _
"  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`," & vbCrLf & _
"  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`," & vbCrLf & _
"  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`," & vbCrLf & _
"  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`," & vbCrLf & _
"  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`," & vbCrLf & _
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`," & vbCrLf & _
"  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + `Factures`.`Acompte`),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`," & vbCrLf & _
"  SUM(`Factures`.`Total`) AS `FA_TotalDec`," & vbCrLf & _
"  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`," & vbCrLf & _
"  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`," & vbCrLf & _
"  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`," & vbCrLf & _
"  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`," & vbCrLf & _
"  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`," & vbCrLf & _
"  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`," & vbCrLf & _
"  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`," & vbCrLf & _
"  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`," & vbCrLf & _
"  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`," & vbCrLf & _
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`," & vbCrLf & _
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`," & vbCrLf & _
"  CAST(CONCAT(SUM(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`," & vbCrLf & _
"  CAST(CONCAT(SUM(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`," & vbCrLf & _
"  `Factures`.`IntM`                   AS `FA_IntM`," & vbCrLf & _
"  `Factures`.`IntA`                   AS `FA_IntA`," & vbCrLf & _
"  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`," & vbCrLf & _
"  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`," & vbCrLf & _
"  `Factures`.`OptionHon`              AS `FA_OptionHon`," & vbCrLf & _
"  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`," & vbCrLf & _
"  `Factures`.`Commentaire`            AS `FA_Commentaire`," & vbCrLf & _
"  `Factures`.`Notes`                  AS `FA_Notes`," & vbCrLf & _
"  `Factures`.`Memo`                   AS `FA_Memo`," & vbCrLf & _
"  `Factures`.`NomCourtier`            AS `FA_NomCourtier`," & vbCrLf & _
"  `Factures`.`RueCourtier`            AS `FA_RueCourtier`," & vbCrLf & _
"  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`," & vbCrLf & _
"  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`," & vbCrLf & _
"  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`," & vbCrLf & _
"  `Factures`.`TelCourtier`            AS `FA_TelCourtier`," & vbCrLf & _
"  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`," & vbCrLf & _
"  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`," & vbCrLf & _
"  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`," & vbCrLf & _
"  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`," & vbCrLf & _
"  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`," & vbCrLf & _
"  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`," & vbCrLf & _
"  TRIM(`Factures`.`Province`)               AS `FA_Province`," & vbCrLf & _
"  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`," & vbCrLf & _
"  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`," & vbCrLf & _
"  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, " & vbCrLf & _
"  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,''))))," & vbCrLf & _
"  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme, " & vbCrLf & _
"  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme, " & vbCrLf & _
"  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`," & vbCrLf & _
"  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`," & vbCrLf & _
"  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`," & vbCrLf & _
"  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`," & vbCrLf & _
"  ''                                  AS `Logo_Facture`," & vbCrLf & _
"  ''" & vbTab & vbTab & vbTab & vbTab & "      AS `Logo2_Facture`," & vbCrLf & _
"  ''                                  AS `InfoVersementBloc`," & vbCrLf & _
"  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`," & vbCrLf & _
"  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`," & vbCrLf & _
"  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`," & vbCrLf & _
"  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`," & vbCrLf & _
"  `Succursales`.`Adresse1`            AS `SU_Adresse1`," & vbCrLf & _
"  `Succursales`.`Adresse2`            AS `SU_Adresse2`," & vbCrLf & _
"  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`," & vbCrLf & _
"  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`," & vbCrLf & _
"  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`," & vbCrLf & _
"  `Succursales`.`TelFax`              AS `SU_TelFax`," & vbCrLf & _
"  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`," & vbCrLf & _
"  `Succursales`.`Courriel`            AS `SU_Courriel`," & vbCrLf & _
"  `Succursales`.`Website`             AS `SU_Website`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`," & vbCrLf & _
"  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`," & vbCrLf & _
"  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`," & vbCrLf & _
"  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`," & vbCrLf & _
"  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`," & vbCrLf & _
"  'Police No:' AS str_PolNo_FR," & vbCrLf & _
"  'Policy No:' AS str_PolNo_EN," & vbCrLf & _
"  'TPA' AS str_TPA_FR," & vbCrLf & _
"  'TPA' AS str_TPA_EN," & vbCrLf & _
"  'Taxable' AS str_Taxable_FR," & vbCrLf & _
"  'Taxable' AS str_Taxable_EN," & vbCrLf & _
"  'Annuel' AS str_Annuel_FR," & vbCrLf & _
"  'Annual' AS str_Annuel_EN," & vbCrLf & _
"  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR," & vbCrLf & _
"  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN," & vbCrLf & _
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR," & vbCrLf & _
"  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN," & vbCrLf & _
"  C.FactNotifFR AS str_Notice_FR," & vbCrLf & _
"  C.FactNotifEN AS str_Notice_EN," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`," & vbCrLf & _
"  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`," & vbCrLf & _
"  'Voir option de versement en annexe' AS OptionVersement_FR," & vbCrLf & _
"  'See attached payment option' AS OptionVersement_EN," & vbCrLf & _
"  Employe.Nom AS EmployerNom," & vbCrLf & _
"  Employe.Prenom AS EmployerPrenom," & vbCrLf & _
"  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom," & vbCrLf & _
"  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom," & vbCrLf & _
"  Producteur.Nom AS ProducteurNom," & vbCrLf & _
"  Producteur.Prenom AS ProducteurPrenom," & vbCrLf & _
"  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom," & vbCrLf & _
"  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom," & vbCrLf & _
"  'Acompte' AS str_Acompte_FR," & vbCrLf & _
"  'down payment' AS str_Acompte_EN," & _
"  'Code Bancaire' AS str_CodeBank_FR," & _
"  'Bank Code' AS str_CodeBank_EN""" & _
" ;"

        ' The FROM text is a separate single-quoted SQL string, which works because it contains no
        ' single quotes, and it follows both the default and any caller-supplied field list. Every
        ' join is LEFT, so an invoice row survives when a branch, genre, module, code, policy,
        ' cabinet or employee lookup finds nothing; those columns then come back NULL. LstMode is
        ' matched on either CodeFR or PKMode, and Polices on client plus PoliceNum, so both joins
        ' can return several rows per invoice. GROUP_CONCAT(DISTINCT ...) lists such text once,
        ' but SUM adds each joined copy of an amount.
        r.RoutineDefinition = r.RoutineDefinition & vbCrLf & "  " & vbCrLf & _
"  SET pRequete = 'FROM `Factures`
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
        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur' ;"

        ' The statement is built as 'Select', the field list, the FROM text, pWhere, pGroup and
        ' pOrder, joined by single spaces, then prepared and executed; its rows become the
        ' procedure's result set. A pChamps that trims to nothing selects the default list.
        ' Anything else is used unchanged and can name the join aliases, but not the FA_ or SU_
        ' names, which exist only inside the default list. Without GROUP BY text in pGroup, the
        ' SUM and GROUP_CONCAT columns fold every matching invoice into one row. @pRequete is a
        ' user variable because PREPARE does not accept a local variable.
        r.RoutineDefinition = r.RoutineDefinition & vbCrLf & _
"  IF TRIM(pChamps) = """" " & vbCrLf & _
"  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & vbCrLf & _
"  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & vbCrLf & _
"  END IF ;" & vbCrLf & _
"  PREPARE stmt FROM @pRequete ;" & vbCrLf & _
"  EXECUTE stmt ;" & vbCrLf & _
"END"
        ' Hands the finished definition to AddToDictio under the name SP_V_FactureInfo. The type,
        ' parameter list and body of r are all set before this call. Because r is replaced by a
        ' new Routine rather than edited further down, nothing after this line alters the object
        ' passed here.
        AddToDictio("SP_V_FactureInfo", r)

        ' Adds a nullable TINYINT(1) column with default 0 to DroitAdministrateurs. Its name
        ' contains hyphens, which MySQL accepts only in backquoted identifiers, so it stays
        ' backquoted in both the column and AFTER positions. The AFTER clause requires
        ' D_Gestion--B2B2CPoste to exist already, or the ALTER fails.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--RefAjustement", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--RefAjustement` TINYINT(1) DEFAULT 0  NULL AFTER `D_Gestion--B2B2CPoste`;", True, "DATABASE()")
        ' Adds a nullable utf8 TEXT column, Raison, with utf8_unicode_ci collation to B2B2C,
        ' placed after FKEmployerTransferer, which must already exist for the AFTER clause to
        ' succeed. The PlacementAppel select list stored just below reads a Raison column through
        ' the alias B2.
        G_DBConnection.AddColumnToTable("B2B2C", "Raison", "ALTER TABLE `B2B2C` ADD COLUMN `Raison` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FKEmployerTransferer`;", True, "DATABASE()")


        ' Sets the select list of the PlacementAppel report. A row counts as 'Sortant' when
        ' Calling equals B2.CalledExtension or Called, and as 'Entrant' otherwise. Numereau then
        ' shows the other side: Called for 'Sortant', Calling for 'Entrant'. For example, Calling
        ' 201, CalledExtension 201 and Called 450 give 'Sortant' and 450. CallerID is blanked only
        ' when Calling equals CalledExtension. Employee names are trimmed 'Prenom Nom' with IFNULL
        ' on each part, so a missing first name yields just the last name instead of NULL.
        ' DISTINCT applies to the whole row.
        UpdateRapportTable.UpdateTable("PlacementAppel",
"DISTINCT TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) AS NomEmployer, 
B2.`StartTime`, 
B2.`EndTime`,
B2.`UniqueID`, 
IF(B2.Calling = B2.CalledExtension OR Calling = Called, 'Sortant', 'Entrant') AS TypeDappel, 
IF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau, 
IF(Calling = B2.CalledExtension, '',CallerID) AS CallerID,
B2.FKFicheClient,
B2.FKPolice,
TRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,'')),' ',TRIM(IFNULL(ET.`Nom`,'')))) AS NomEmployerTransfere,
B2.Raison", UpdateRapportCol.SelectColumns)


        ' Adds LineNumberInPDF to Employers as a nullable TINYINT(1) placed after FKLstAccesGL,
        ' which must exist for the AFTER clause. Because of DEFAULT 0, rows already in the table
        ' when the column is added read 0 rather than NULL.
        G_DBConnection.AddColumnToTable("Employers", "LineNumberInPDF", "ALTER TABLE `Employers` ADD COLUMN `LineNumberInPDF` TINYINT(1) DEFAULT 0  NULL AFTER `FKLstAccesGL`;", True, "DATABASE()")

        ' Sets the somprodass select list, splitting every amount by O.TypePol. 'A' feeds the
        ' _Agence columns, any other value feeds _Direct, and 'A' or 'D' feeds the _AD pair, so a
        ' 'D' row counts in both _Direct and _AD. Tax counts only when Ci.Tax is 'Assureur', and a
        ' missing VMTF.MtFDCie counts as 0. Payable adds fees, that tax and MontantBrut, then
        ' subtracts MontantComiComp: fees 25, tax 90, brut 1000 and commission 150 give 965.
        ' ComiMoyenne is commission over brut as a percentage rounded to two places, or 0 when the
        ' commission sum is NULL or zero: 125 on 1000 gives 12.50.
        UpdateRapportTable.UpdateTable("somprodass",
"Ci.NomLongFR,
Ci.NomLongEN,
Ci.CodeAgent,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct,
SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD,
SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD", UpdateRapportCol.SelectColumns)

        ' Footer list of somprodass. It uses the same aggregate expressions, with NomLongFR,
        ' NomLongEN and CodeAgent replaced by empty strings. A row whose O.TypePol is NULL lands
        ' in neither half, because both = 'A' and <> 'A' evaluate to NULL and each IF takes its 0
        ' branch. ComiMoyenne is recomputed from the summed amounts rather than averaged from row
        ' rates. Rows of 100 on 1000 and 50 on 4000 give 150 / 5000 = 3.00, not the average of 10
        ' and 1.25.
        UpdateRapportTable.UpdateTable("somprodass",
"'' AS NomLongFR,
'' AS NomLongEN,
'' AS CodeAgent,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct,
SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD,
SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD", UpdateRapportCol.FooterSum)

        ' Select list of somprodProducteur. The rate is NewTauxComiComp when set, else
        ' TauxComiComp, times TauxComiProd/100 times PP.PartPaye/100, rounded to three places.
        ' Commission is MontantBrut times that rate over 100, cast to DECIMAL(12,2): with 1000,
        ' 15, 50 and 80, 15 x 0.5 x 0.8 = 6.000 and the commission is 60.00. Honnoraire is
        ' F.Montant (NULL as 0) plus only the first of Hon1, Hon2 and Hon3 whose type is 2,
        ' because the IFs are nested. A row without a PP match gives NULL inside its IF, which SUM
        ' skips, so it adds nothing to Commission or to either total column.
        UpdateRapportTable.UpdateTable("somprodProducteur",
"DP.Nom," & vbTab & "
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct,
SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD,
SUM(IF(O.TypePol IN ('A','D'), CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_AD", UpdateRapportCol.SelectColumns)

        ' Footer list for somprodProducteur, with the same aliases and expressions as the select
        ' list. Unlike the other footer lists here, it keeps DP.Nom instead of an empty string.
        ' CommissionHonnoraireTotal rounds each row once, on the combined commission, fees and
        ' honoraire, before summing. A raw commission of 60.004 with 0.004 in fees therefore gives
        ' 60.01 in the total, while the separate Commission and Honnoraire columns give 60.00 and
        ' 0.00.
        UpdateRapportTable.UpdateTable("somprodProducteur",
"DP.Nom," & vbTab & "
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct,
SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD,
SUM(IF(O.TypePol IN ('A','D'), CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_AD", UpdateRapportCol.FooterSum)

        ' Select list of somprodSouAgent. Here the Commission columns are the rounded sum of
        ' commission, F.Montant and the first type-2 honoraire, which is the expression
        ' somprodProducteur calls CommissionHonnoraireTotal. Hon_ columns add every Hon amount
        ' whose type is 2, not only the first. FD_ columns add F.Montant when FD.FKType is 2. TPA
        ' counts MontantTaxe only when DP.FactAvecTaxe is 1 and has no Direct counterpart.
        ' Recevable subtracts that commission total from MontantBrut, then adds back the fees and
        ' all type-2 honoraires: with Hon1 alone of type 2, 1000 - (60 + 20 + 30) + 20 + 30 = 940.
        UpdateRapportTable.UpdateTable("somprodSouAgent",
"DP.Nom,
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(O.TypePol = 'A', IF(DP.FactAvecTaxe = 1, MontantTaxe,0),0)) AS TPA,
SUM(IF(O.TypePol = 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Agence,
SUM(IF(O.TypePol = 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Agence,
SUM(IF(O.TypePol = 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(O.TypePol <> 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Direct,
SUM(IF(O.TypePol <> 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Direct,
SUM(IF(O.TypePol <> 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Direct,
SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD,
SUM(IF(O.TypePol IN ('A','D'), MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_AD", UpdateRapportCol.SelectColumns)

        ' Footer list for somprodSouAgent; DP.Nom becomes '' AS Nom and every other expression is
        ' identical to the select list. In Recevable the fee and honoraire terms are bare IFs
        ' without IFNULL. If a Hon amount is NULL while its type is 2, or F.Montant is NULL while
        ' FD.FKType is 2, that row's Recevable becomes NULL and SUM skips it. The Commission part
        ' still treats the same NULLs as 0.
        UpdateRapportTable.UpdateTable("somprodSouAgent",
"'' AS Nom,
SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence,
SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commission_Agence,
SUM(IF(O.TypePol = 'A', IF(DP.FactAvecTaxe = 1, MontantTaxe,0),0)) AS TPA,
SUM(IF(O.TypePol = 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Agence,
SUM(IF(O.TypePol = 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Agence,
SUM(IF(O.TypePol = 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Agence,
SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct,
SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Commision_Direct,
SUM(IF(O.TypePol <> 'A', IF(FD.FKType = 2, F.Montant,0),0)) AS FD_Direct,
SUM(IF(O.TypePol <> 'A', IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Hon_Direct,
SUM(IF(O.TypePol <> 'A', MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_Direct,
SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD,
SUM(IF(O.TypePol IN ('A','D'), MontantBrut - CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) + IF(FD.FKType = 2, F.Montant,0) + IF(O.Hon1Type = 2, O.Hon1Montant,0) + IF(O.Hon2Type = 2, O.Hon2Montant,0) + IF(O.Hon3Type = 2, O.Hon3Montant,0),0)) AS Recevable_AD", UpdateRapportCol.FooterSum)

        ' Per-operation select list of payable_producteur. Commission is ROUND(base x
        ' PartPaye/100, 2). When Ci.HisCIME is true, the base is O.MontantComiProd alone.
        ' Otherwise it is MontantComiComp if TauxComiComp equals it, else MontantBrut x rate/100,
        ' multiplied by TauxComiProd/100. With brut 1000, rate 15, TauxComiProd 50 and PartPaye
        ' 80: 150 x 0.5 x 0.8 = 60.00; with HisCIME and MontantComiProd 70, the result is 56.00.
        ' CommissionCabinet is MontantComiComp minus that: 150 - 60 = 90. TauxResultant shows the
        ' combined rate, 6.000. Payable compares against ABS(MontantComiComp) instead, then adds
        ' summed fees and the first type-2 honoraire.
        UpdateRapportTable.UpdateTable("payable_producteur",
"O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,
IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,
IFNULL(FCA.Montant, 0) AS FDCabinet,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IFNULL(O.Hon2Montant, 0) AS Hon,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable", UpdateRapportCol.SelectColumns)

        ' Footer of payable_producteur. Descriptive columns become '' and amounts become sums of
        ' the per-row expressions. Commission, FD and Hon appear before the three cabinet columns
        ' here, while the select list puts the cabinet columns first; the aliases are the same.
        ' Recevable is 0 for TypePol 'D'. Otherwise it is MontantBrut + MontantTaxe + FDMontant +
        ' Hon1Montant - Hon2Montant minus a commission with no HisCIME branch: 1000 + 90 + 25 + 30
        ' - 10 - 60 = 1075. It is plain addition, so a NULL Hon1Montant or Hon2Montant makes that
        ' row NULL and SUM skips it.
        UpdateRapportTable.UpdateTable("payable_producteur",
"'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IFNULL(O.Hon2Montant, 0)) AS Hon,
SUM(MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,
SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,
SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,
SUM(ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable", UpdateRapportCol.FooterSum)


        ' A new Routine is created instead of reusing the one already given to AddToDictio. The
        ' assignments below therefore leave the SP_V_FactureInfo definition as it was, whether
        ' AddToDictio kept that object or copied it.
        r = New Routine
        r.ChangeTab = False
        ' Declared as a stored procedure for the same reason as the first routine: the body ends
        ' by preparing and executing a statement assembled at run time.
        r.RoutineType = e_RoutineType.StoredProc
        ' These are the same four TEXT parameters as SP_V_FactureInfo, and they are spliced the
        ' same way. Each clause must carry its own keyword, and pChamps replaces the default field
        ' list when it is not blank. A NULL in any parameter makes CONCAT return NULL, so PREPARE
        ' fails; pass empty strings for unused clauses.
        r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Both the default field list and the FROM text are double-quoted SQL strings, so the
        ' single-quoted 'Producteur' and ' ' literals inside need no escaping. Frais is
        ' left-joined twice, each time through a parenthesized inner join, so F carries only
        ' type-2 FraisDivers rows and FCA only type-1 rows; an operation with two of each yields
        ' four rows. PP must follow LCSC because its ON clause reads LCSC.FKTypeCommission. PP
        ' matches only when DateOp falls between Debut and Fin inclusive. Prod and DP depend on
        ' PP.FKEmployerPaye, so an operation without a PP match gets NULL for both.
        r.RoutineDefinition = "BEGIN" &
        vbCrLf & vbTab & "DECLARE pRequete TEXT;" &
        vbCrLf & vbTab & "DECLARE pChampsDefault TEXT;" &
        vbCrLf & vbTab & vbTab &
        vbCrLf & vbTab & "SET pChampsDefault = ""`O`.`PkOperation`     AS `O_PkOperation`," &
        vbCrLf & "       `O`.`FKSuccursale`                       AS `O_FKSuccursale`," &
        vbCrLf & "       `O`.`FKCabinet`                          AS `O_FKCabinet`," &
        vbCrLf & "       `O`.`FKClient`                           AS `O_FKClient`," &
        vbCrLf & "       `O`.`FKClasse`                           AS `O_FKClasse`," &
        vbCrLf & "       `O`.`FKGenre`                            AS `O_FKGenre`," &
        vbCrLf & "       `O`.`FKCie`                              AS `O_FKCie`," &
        vbCrLf & "       `O`.`FkPolice`                           AS `O_FkPolice`," &
        vbCrLf & "       `O`.`FKCodeSousCode`                     AS `O_FKCodeSousCode`," &
        vbCrLf & "       `O`.`NumOperation`                       AS `O_NumOperation`," &
        vbCrLf & "       `O`.`FKModule`                           AS `O_FKModule`," &
        vbCrLf & "       `O`.`TypePol`                            AS `O_TypePol`," &
        vbCrLf & "       `O`.`NoIARD`                             AS `O_NoIARD`," &
        vbCrLf & "       `O`.`NoFacture`                          AS `O_NoFacture`," &
        vbCrLf & "       `O`.`DateOp`                             AS `O_DateOp`," &
        vbCrLf & "       `O`.`DateEff`                            AS `O_DateEff`," &
        vbCrLf & "       `O`.`DatePeriode`                        AS `O_DatePeriode`," &
        vbCrLf & "       `O`.`Code`                               AS `O_Code`," &
        vbCrLf & "       `O`.`SousCode`                           AS `O_SousCode`," &
        vbCrLf & "       `O`.`MontantBrut`                        AS `O_MontantBrut`," &
        vbCrLf & "       `O`.`MontantComiComp`                    AS `O_MontantComiComp`," &
        vbCrLf & "       `O`.`TauxComiComp`                       AS `O_TauxComiComp`," &
        vbCrLf & "       `O`.`NonTaxable`                         AS `O_NonTaxable`," &
        vbCrLf & "       `O`.`MontantTaxe`                        AS `O_MontantTaxe`," &
        vbCrLf & "       `O`.`TauxTaxe`                           AS `O_TauxTaxe`," &
        vbCrLf & "       `O`.`PkProducteur`                       AS `O_PkProducteur`," &
        vbCrLf & "       `O`.`TauxComiProd`                       AS `O_TauxComiProd`," &
        vbCrLf & "       `O`.`MontantComiProd`                    AS `O_MontantComiProd`," &
        vbCrLf & "       `O`.`PKUser`                             AS `O_PKUser`," &
        vbCrLf & "       `O`.`TauxComiUser`                       AS `O_TauxComiUser`," &
        vbCrLf & "       `O`.`MontantComiUser`                    AS `O_MontantComiUser`," &
        vbCrLf & "       `O`.`RaisonCode`                         AS `O_RaisonCode`," &
        vbCrLf & "       `O`.`RaisonDesc`                         AS `O_RaisonDesc`," &
        vbCrLf & "       `O`.`Honoraire`                          AS `O_Honoraire`," &
        vbCrLf & "       `O`.`Hon1Type`                           AS `O_Hon1Type`," &
        vbCrLf & "       `O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`," &
        vbCrLf & "       `O`.`Hon1Montant`                        AS `O_Hon1Montant`," &
        vbCrLf & "       `O`.`Hon2Type`                           AS `O_Hon2Type`," &
        vbCrLf & "       `O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`," &
        vbCrLf & "       `O`.`Hon2Montant`                        AS `O_Hon2Montant`," &
        vbCrLf & "       `O`.`Hon3Type`                           AS `O_Hon3Type`," &
        vbCrLf & "       `O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`," &
        vbCrLf & "       `O`.`Hon3Montant`                        AS `O_Hon3Montant`," &
        vbCrLf & "       `O`.`FDMontant`                          AS `O_FDMontant`," &
        vbCrLf & "       `O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`," &
        vbCrLf & "       `O`.`Reference`                          AS `O_Reference`," &
        vbCrLf & "       `O`.`FkDownload`                         AS `O_FkDownload`," &
        vbCrLf & "       `O`.`UpdateDate`                         AS `O_UpdateDate`," &
        vbCrLf & "       `C`.`NomCourtFR`                         AS `C_NomCourtFR`," &
        vbCrLf & "       `C`.`NomCourtEN`                         AS `C_NomCourtEN`," &
        vbCrLf & "       `C`.`NomLongFR`                          AS `C_NomLongFR`," &
        vbCrLf & "       `C`.`NomLongEN`                          AS `C_NomLongEN`," &
        vbCrLf & "       `C`.`Adresse1`                           AS `C_Adresse1`," &
        vbCrLf & "       `C`.`Adresse2`                           AS `C_Adresse2`," &
        vbCrLf & "       `C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`," &
        vbCrLf & "       `C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`," &
        vbCrLf & "       `C`.`TelBurreau`                         AS `C_TelBurreau`," &
        vbCrLf & "       `C`.`TelFax`                             AS `C_TelFax`," &
        vbCrLf & "       `C`.`TelSansFrais`                       AS `C_TelSansFrais`," &
        vbCrLf & "       `C`.`Courriel`                           AS `C_Courriel`," &
        vbCrLf & "       `C`.`Website`                            AS `C_Website`," &
        vbCrLf & "       `S`.`NomCourtFR`                         AS `S_NomCourtFR`," &
        vbCrLf & "       `S`.`NomCourtEN`                         AS `S_NomCourtEN`," &
        vbCrLf & "       `S`.`NomLongFR`                          AS `S_NomLongFR`," &
        vbCrLf & "       `S`.`NomLongEN`                          AS `S_NomLongEN`," &
        vbCrLf & "       `S`.`Adresse1`                           AS `S_Adresse1`," &
        vbCrLf & "       `S`.`Adresse2`                           AS `S_Adresse2`," &
        vbCrLf & "       `S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`," &
        vbCrLf & "       `S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`," &
        vbCrLf & "       `S`.`TelBurreau`                         AS `S_TelBurreau`," &
        vbCrLf & "       `S`.`TelFax`                             AS `S_TelFax`," &
        vbCrLf & "       `S`.`TelSansFrais`                       AS `S_TelSansFrais`," &
        vbCrLf & "       `S`.`Courriel`                           AS `S_Courriel`," &
        vbCrLf & "       `S`.`Website`                            AS `S_Website`," &
        vbCrLf & "       `S`.`Code`                               AS `S_Code`," &
        vbCrLf & "       `S`.`CodeGL`                             AS `S_CodeGL`," &
        vbCrLf & "       `S`.`Proprietaire`                       AS `S_Proprietaire`," &
        vbCrLf & "       `S`.`TauxInteret`                        AS `S_TauxInteret`," &
        vbCrLf & "       `Cli`.`FKCategorie`                      AS `Cli_FKCategorie`," &
        vbCrLf & "       `Cli`.`TypeClient`                       AS `Cli_TypeClient`," &
        vbCrLf & "       `Cli`.`CodeSalut`                        AS `Cli_CodeSalut`," &
        vbCrLf & "       `Cli`.`CodeStatut`                       AS `Cli_CodeStatut`," &
        vbCrLf & "       `Cli`.`NomSalut`                         AS `Cli_NomSalut`," &
        vbCrLf & "       `Cli`.`Nom`                              AS `Cli_Nom`," &
        vbCrLf & "       `Cli`.`Prenom`                           AS `Cli_Prenom`," &
        vbCrLf & "       CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`," &
        vbCrLf & "       `Cli`.`TelCell`                          AS `Cli_TelCell`," &
        vbCrLf & "       `Cli`.`TelTrav`                          AS `Cli_TelTrav`," &
        vbCrLf & "       `Cli`.`Telephone`                        AS `Cli_Telephone`," &
        vbCrLf & "       `Cli`.`Sexe`                             AS `Cli_Sexe`," &
        vbCrLf & "       `Cli`.`PermisConduire`                   AS `Cli_PermisConduire`," &
        vbCrLf & "       `Cli`.`DateNaissance`                    AS `Cli_DateNaissance`," &
        vbCrLf & "       `Cli`.`Occupation`                       AS `Cli_Occupation`," &
        vbCrLf & "       `Cli`.`Employeur`                        AS `Cli_Employeur`," &
        vbCrLf & "       `Cli`.`Adresse`                          AS `Cli_Adresse`," &
        vbCrLf & "       `Cli`.`Rue`                              AS `Cli_Rue`," &
        vbCrLf & "       `Cli`.`App`                              AS `Cli_App`," &
        vbCrLf & "       `Cli`.`Ville`                            AS `Cli_Ville`," &
        vbCrLf & "       `Cli`.`CodePostal`                       AS `Cli_CodePostal`," &
        vbCrLf & "       `Cli`.`Province`                         AS `Cli_Province`," &
        vbCrLf & "       `Cli`.`Pays`                             AS `Cli_Pays`," &
        vbCrLf & "       `Cli`.`Courriel`                         AS `Cli_Courriel`," &
        vbCrLf & "       `Cli`.`Antecedents`                      AS `Cli_Antecedents`," &
        vbCrLf & "       `Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`," &
        vbCrLf & "       `Cli`.`Contrat`                          AS `Cli_Contrat`," &
        vbCrLf & "       `Cli`.`ContratNote`                      AS `Cli_ContratNote`," &
        vbCrLf & "       `Cli`.`Annule`                           AS `Cli_Annule`," &
        vbCrLf & "       `Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`," &
        vbCrLf & "       `Cli`.`Consentement`                     AS `Cli_Consentement`," &
        vbCrLf & "       `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," &
        vbCrLf & "       `Cli`.`AttDe`                            AS `Cli_AttDe`," &
        vbCrLf & "       `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," &
        vbCrLf & "       `Ass`.`TypeClient`                       AS `Ass_TypeClient`," &
        vbCrLf & "       `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," &
        vbCrLf & "       `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," &
        vbCrLf & "       `Ass`.`NomSalut`                         AS `Ass_NomSalut`," &
        vbCrLf & "       `Ass`.`Nom`                              AS `Ass_Nom`," &
        vbCrLf & "       `Ass`.`Prenom`                           AS `Ass_Prenom`," &
        vbCrLf & "       CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," &
        vbCrLf & "       `Ass`.`TelCell`                          AS `Ass_TelCell`," &
        vbCrLf & "       `Ass`.`TelTrav`                          AS `Ass_TelTrav`," &
        vbCrLf & "       `Ass`.`Telephone`                        AS `Ass_Telephone`," &
        vbCrLf & "       `Ass`.`Sexe`                             AS `Ass_Sexe`," &
        vbCrLf & "       `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," &
        vbCrLf & "       `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," &
        vbCrLf & "       `Ass`.`Occupation`                       AS `Ass_Occupation`," &
        vbCrLf & "       `Ass`.`Employeur`                        AS `Ass_Employeur`," &
        vbCrLf & "       `Ass`.`Adresse`                          AS `Ass_Adresse`," &
        vbCrLf & "       `Ass`.`Rue`                              AS `Ass_Rue`," &
        vbCrLf & "       `Ass`.`App`                              AS `Ass_App`," &
        vbCrLf & "       `Ass`.`Ville`                            AS `Ass_Ville`," &
        vbCrLf & "       `Ass`.`CodePostal`                       AS `Ass_CodePostal`," &
        vbCrLf & "       `Ass`.`Province`                         AS `Ass_Province`," &
        vbCrLf & "       `Ass`.`Pays`                             AS `Ass_Pays`," &
        vbCrLf & "       `Ass`.`Courriel`                         AS `Ass_Courriel`," &
        vbCrLf & "       `Ass`.`Antecedents`                      AS `Ass_Antecedents`," &
        vbCrLf & "       `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," &
        vbCrLf & "       `Ass`.`Contrat`                          AS `Ass_Contrat`," &
        vbCrLf & "       `Ass`.`ContratNote`                      AS `Ass_ContratNote`," &
        vbCrLf & "       `Ass`.`Annule`                           AS `Ass_Annule`," &
        vbCrLf & "       `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," &
        vbCrLf & "       `Ass`.`Consentement`                     AS `Ass_Consentement`," &
        vbCrLf & "       `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," &
        vbCrLf & "       `Ass`.`AttDe`                            AS `Ass_AttDe`," &
        vbCrLf & "       `Cl`.`Classe`                            AS `Cl_Classe`," &
        vbCrLf & "       `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," &
        vbCrLf & "       `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," &
        vbCrLf & "       `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," &
        vbCrLf & "       `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," &
        vbCrLf & "       `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," &
        vbCrLf & "       `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," &
        vbCrLf & "       `G`.`Classe`                             AS `G_Classe`," &
        vbCrLf & "       `G`.`Genre`                              AS `G_Genre`," &
        vbCrLf & "       `G`.`DescCourtFR`                        AS `G_DescCourtFR`," &
        vbCrLf & "       `G`.`DescCourtEN`                        AS `G_DescCourtEN`," &
        vbCrLf & "       `G`.`DescLongFR`                         AS `G_DescLongFR`," &
        vbCrLf & "       `G`.`DescLongEN`                         AS `G_DescLongEN`," &
        vbCrLf & "       `G`.`Orphelin`                           AS `G_Orphelin`," &
        vbCrLf & "       `G`.`CodeCSIO`                           AS `G_CodeCSIO`," &
        vbCrLf & "       `G`.`CustomOrder`                        AS `G_CustomOrder`," &
        vbCrLf & "       `G`.`TauxTaxe`                           AS `G_TauxTaxe`," &
        vbCrLf & "       `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," &
        vbCrLf & "       `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," &
        vbCrLf & "       `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," &
        vbCrLf & "       `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," &
        vbCrLf & "       `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," &
        vbCrLf & "       `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," &
        vbCrLf & "       `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," &
        vbCrLf & "       `Ci`.`Code`                              AS `Ci_Code`," &
        vbCrLf & "       `Ci`.`Rue`                               AS `Ci_Rue`," &
        vbCrLf & "       `Ci`.`Ville`                             AS `Ci_Ville`," &
        vbCrLf & "       `Ci`.`SinFax`                               AS `Ci_Fax`," &
        vbCrLf & "       `Ci`.`Tel`                               AS `Ci_Tel`," &
        vbCrLf & "       `Ci`.`SansFrais`                         AS `Ci_SansFrais`," &
        vbCrLf & "       `Ci`.`UpdateDate`                        AS `Ci_UpdateDate`," &
        vbCrLf & "       `Ci`.`CodeIBM`                           AS `Ci_CodeIBM`," &
        vbCrLf & "       `M`.`CodeModule`                         AS `M_CodeModule`," &
        vbCrLf & "       `M`.`ModuleStart`                        AS `M_ModuleStart`," &
        vbCrLf & "       `M`.`ModuleEnd`                          AS `M_ModuleEnd`," &
        vbCrLf & "       `DP`.`NoPermi`                           AS `DP_NoPermi`," &
        vbCrLf & "       `DP`.`Code`                              AS `DP_Code`," &
        vbCrLf & "       `DP`.`Nom`                               AS `DP_Nom`," &
        vbCrLf & "       `E`.`PKEmployer`                         AS `E_PKEmployer`," &
        vbCrLf & "       `E`.`Prenom`                             AS `E_Prenom`," &
        vbCrLf & "       `E`.`Nom`                                AS `E_Nom`," &
        vbCrLf & "       CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," &
        vbCrLf & "       `E`.`EstActif`                           AS `E_EstActif`," &
        vbCrLf & "       `E`.`DroitAdmin`                         AS `E_DroitAdmin`," &
        vbCrLf & "       `E`.`DroitProd`                          AS `E_DroitProd`," &
        vbCrLf & "       `E`.`DroitUtil`                          AS `E_DroitUtil`," &
        vbCrLf & "       `E`.`CodeUtil`                           AS `E_CodeUtil`," &
        vbCrLf & "       `E`.`Password`                           AS `E_Password`," &
        vbCrLf & "       `E`.`Image`                              AS `E_Image`," &
        vbCrLf & "       `E`.`Langue`                             AS `E_Langue`," &
        vbCrLf & "       `E`.`FKCabinet`                          AS `E_FKCabinet`," &
        vbCrLf & "       `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," &
        vbCrLf & "       `E`.`Email`                              AS `E_Email`," &
        vbCrLf & "       `E`.`Telephone`                          AS `E_Telephone`," &
        vbCrLf & "       `E`.`TelBur`                             AS `E_TelBur`," &
        vbCrLf & "       `E`.`TypeEmployer`                       AS `E_TypeEmployer`," &
        vbCrLf & "       `E`.`UpdateDate`                         AS `E_UpdateDate`," &
        vbCrLf & "       CONCAT(IFNULL(`Prod`.Prenom,''),' ',IFNULL(`Prod`.Nom,'')) AS Prod_NomPaye," &
        vbCrLf & "       `P`.`PKPolice`                           AS `P_PKPolice`," &
        vbCrLf & "       `P`.`PoliceNum`                          AS `P_PoliceNum`," &
        vbCrLf & "       `P`.`FKCabinet`                          AS `P_FKCabinet`," &
        vbCrLf & "       `P`.`FKSuccursales`                      AS `P_FKSuccursales`," &
        vbCrLf & "       `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," &
        vbCrLf & "       `P`.`FKFicheClient`                      AS `P_FKFicheClient`," &
        vbCrLf & "       `P`.`FKClasse`                           AS `P_FKClasse`," &
        vbCrLf & "       `P`.`FKGenre`                            AS `P_FKGenre`," &
        vbCrLf & "       `P`.`FKModule`                           AS `P_FKModule`," &
        vbCrLf & "       `P`.`FKClient`                           AS `P_FKClient`," &
        vbCrLf & "       `P`.`FKAssure`                           AS `P_FKAssure`," &
        vbCrLf & "       `P`.`FKEmployer`                         AS `P_FKEmployer`," &
        vbCrLf & "       `P`.`FKCie`                              AS `P_FKCie`," &
        vbCrLf & "       `P`.`DateEffective`                      AS `P_DateEffective`," &
        vbCrLf & "       `P`.`DateEcheance`                       AS `P_DateEcheance`," &
        vbCrLf & "       `P`.`DateCreation`                       AS `P_DateCreation`," &
        vbCrLf & "       `P`.`FKMode`                             AS `P_FKMode`," &
        vbCrLf & "       `P`.`Montant`                            AS `P_Montant`," &
        vbCrLf & "       `P`.`PrimeTotal`                         AS `P_PrimeTotal`," &
        vbCrLf & "       `P`.`NonTaxable`                         AS `P_NonTaxable`," &
        vbCrLf & "       `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," &
        vbCrLf & "       `P`.`Solde`                              AS `P_Solde`," &
        vbCrLf & "       `P`.`Taxe`                               AS `P_Taxe`," &
        vbCrLf & "       `P`.`TaxeTaux`                           AS `P_TaxeTaux`," &
        vbCrLf & "       `P`.`Honoraire`                          AS `P_Honoraire`," &
        vbCrLf & "       `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," &
        vbCrLf & "       `P`.`CommissionMontant`                  AS `P_CommissionMontant`," &
        vbCrLf & "       `P`.`Notes`                              AS `P_Notes`," &
        vbCrLf & "       `P`.`Groupe`                             AS `P_Groupe`," &
        vbCrLf & "       `P`.`NoPolice`                           AS `P_NoPolice`," &
        vbCrLf & "       `P`.`SoldeTax`                           AS `P_SoldeTax`," &
        vbCrLf & "       `P`.`SoldeHon`                           AS `P_SoldeHon`," &
        vbCrLf & "       `P`.`SoldePrime`                         AS `P_SoldePrime`," &
        vbCrLf & "       `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," &
        vbCrLf & "       `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," &
        vbCrLf & "       `P`.`UpdateDate`                         AS `P_UpdateDate`," &
        vbCrLf & "       `P`.`Hon1Type`                           AS `P_Hon1Type`," &
        vbCrLf & "       `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," &
        vbCrLf & "       `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," &
        vbCrLf & "       `P`.`Hon1Montant`                        AS `P_Hon1Montant`," &
        vbCrLf & "       `P`.`Hon2Type`                           AS `P_Hon2Type`," &
        vbCrLf & "       `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," &
        vbCrLf & "       `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," &
        vbCrLf & "       `P`.`Hon2Montant`                        AS `P_Hon2Montant`," &
        vbCrLf & "       `P`.`Hon3Type`                           AS `P_Hon3Type`," &
        vbCrLf & "       `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," &
        vbCrLf & "       `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," &
        vbCrLf & "       `P`.`Hon3Montant`                        AS `P_Hon3Montant`," &
        vbCrLf & "       `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," &
        vbCrLf & "       `LCSC`.`Code`                            AS `LCSC_Code`," &
        vbCrLf & "       `LCSC`.`SousCode`                        AS `LCSC_SousCode`," &
        vbCrLf & "       `LCSC`.`DescFR`                          AS `LCSC_DescFR`," &
        vbCrLf & "       `LCSC`.`DescEN`                          AS `LCSC_DescEN`," &
        vbCrLf & "       `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," &
        vbCrLf & "       `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," &
        vbCrLf & "       `LCSC`.`GroupeDescFR`" & vbTab & vbTab & vbTab & "AS `LCSC_GroupeDescFR`," &
        vbCrLf & "       `LCSC`.`GroupeDescEN`" & vbTab & vbTab & vbTab & "AS `LCSC_GroupeDescEN`," &
        vbCrLf & "       `LCSC`.`Actif`                           AS `LCSC_Actif`," &
        vbCrLf & "       `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," &
        vbCrLf & "       `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," &
        vbCrLf & "       `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`," &
        vbCrLf & "       `PP`.`PartPaye`" & vbTab & vbTab & vbTab & vbTab & "AS `PP_GroupTaux`," &
        vbCrLf & "       `PP`.`TauxCom`" & vbTab & vbTab & vbTab & vbTab & "AS `PP_Commision_Taux`," &
        vbCrLf & "       `PP`.`TypeProd`" & vbTab & "  " & vbTab & vbTab & vbTab & "AS `PP_TypeProducteur`," &
        vbCrLf & "       `PP`.`TypeUser`" & vbTab & vbTab & vbTab & vbTab & "AS `PP_ProdOuUser`"";" &
        vbCrLf & "              " &
        vbCrLf & vbTab & "SET pRequete = "" FROM" &
        vbCrLf & "  `Operation` O" &
        vbCrLf & "LEFT JOIN `LstCodeSousCodes` LCSC " &
        vbCrLf & vbTab & "ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " &
        vbCrLf & "LEFT JOIN ( `Frais` F " &
        vbCrLf & vbTab & "      INNER JOIN `FraisDivers` FD " &
        vbCrLf & "              ON F.`FKTypeFrais` = FD.`PKFraisDivers` " &
        vbCrLf & "              AND FD.`FKType` = 2 )" &
        vbCrLf & vbTab & "ON O.`PkOperation` = F.FKOper" &
        vbCrLf & "LEFT JOIN ( `Frais` FCA " &
        vbCrLf & vbTab & "      INNER JOIN `FraisDivers` FDC " &
        vbCrLf & "              ON FCA.`FKTypeFrais` = FDC.`PKFraisDivers` " &
        vbCrLf & "              AND FDC.`FKType` = 1 )" &
        vbCrLf & vbTab & "ON O.`PkOperation` = FCA.FKOper" &
        vbCrLf & "LEFT JOIN `Polices` `P`" &
        vbCrLf & vbTab & "ON `P`.`PoliceNum` = `O`.`FkPolice` " &
        vbCrLf & vbTab & "AND  `P`.`FKFicheClient` = `O`.`FKClient` " & vbTab &
        vbCrLf & "LEFT JOIN `Clients` `Ass`" &
        vbCrLf & "        ON `Ass`.`PKClient` = `P`.`FKAssure` " &
        vbCrLf & "LEFT JOIN `Employers` `E`" &
        vbCrLf & "        ON `E`.`PKEmployer` = `O`.`PKUser`" &
        vbCrLf & "LEFT JOIN `CommissionPayableProducteurs` PP " &
        vbCrLf & vbTab & "ON `O`.`FKSuccursale`  = PP.FKSuccursale " &
        vbCrLf & vbTab & "AND `O`.`FKCabinet` =  PP.FKCabinet " &
        vbCrLf & vbTab & "AND `O`.`FKModule`  = PP.FKModule " &
        vbCrLf & vbTab & "AND `O`.`PkProducteur`  = PP.`FKProducteur` " &
        vbCrLf & vbTab & "AND PP.`TypeUser` = 'Producteur'" &
        vbCrLf & vbTab & "AND PP.FKTypeCommission = LCSC.FKTypeCommission" &
        vbCrLf & vbTab & "AND NOT `Debut` IS NULL" &
        vbCrLf & vbTab & "AND `O`.`DateOp` BETWEEN `Debut` AND `Fin`" &
        vbCrLf & "LEFT JOIN `Succursales` `S`" &
        vbCrLf & vbTab & "ON `S`.`ID` = `O`.`FKSuccursale`" &
        vbCrLf & "LEFT JOIN `Cabinets` `C`" &
        vbCrLf & vbTab & "ON `O`.`FKCabinet` = `C`.`ID` " &
        vbCrLf & "LEFT JOIN `Clients` `Cli`" &
        vbCrLf & vbTab & "ON `Cli`.`PKClient` = `P`.`FKClient` " &
        vbCrLf & "LEFT JOIN `Classes` `Cl`" &
        vbCrLf & vbTab & "ON `O`.`FKClasse` = `Cl`.`PKClasse` " &
        vbCrLf & "LEFT JOIN `Genres` `G`" &
        vbCrLf & vbTab & "ON `O`.`FKGenre` = `G`.`PKGenre` " &
        vbCrLf & "LEFT JOIN `CieDetails` `Ci`" &
        vbCrLf & "       ON `Ci`.`PKCieDetail` = `O`.`FKCie` " &
        vbCrLf & "LEFT JOIN `Employers` Prod" &
        vbCrLf & vbTab & "ON Prod.PKEmployer = PP.FKEmployerPaye" &
        vbCrLf & "LEFT JOIN `Modules` `M`" &
        vbCrLf & vbTab & "ON `O`.`FKModule` = `M`.`PkModule` " &
        vbCrLf & "LEFT JOIN `DroitProducteurs` `DP`" &
        vbCrLf & vbTab & "ON `DP`.`FKEmployer` = `PP`.`FKEmployerPaye` " &
        vbCrLf & vbTab & vbTab & "AND `DP`.`FKCabinet` = `O`.`FKCabinet` " &
        vbCrLf & vbTab & vbTab & "AND `DP`.`FKSuccursale` = `O`.`FKSuccursale` " &
        vbCrLf & vbTab & vbTab & "AND `DP`.`FKModule` = `O`.`FKModule`"";" &
        vbCrLf &
        vbCrLf & "               " &
        vbCrLf & vbTab & "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" &
        vbCrLf & "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" &
        vbCrLf & "          END IF;" &
        vbCrLf & "          " &
        vbCrLf & "          PREPARE stmt FROM @pRequete;" &
        vbCrLf & vbTab & "  EXECUTE stmt;" &
        vbCrLf & " " &
        vbCrLf & "    END"
        ' Hands this definition to AddToDictio under the name SP_V_PayableProducteur. Client and
        ' insured columns reach the result only through the Polices join, matched on PoliceNum and
        ' FKFicheClient. An operation whose policy is not found therefore returns NULL for every
        ' Cli_, Ass_ and P_ column.
        AddToDictio("SP_V_PayableProducteur", r)

    End Sub

End Module
