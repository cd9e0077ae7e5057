Partial Public Module Changement_1_12

    ''' <summary>
    ''' Upgrade step. Each report and log-type insert first checks whether its key already exists,
    ''' so running the step again adds no duplicates and leaves existing rows as they are.
    ''' </summary>
    Private Sub ChangementZenmelia_1_12_64()
        ' c collects the routine's type, parameter list and body, and it is handed to AddToDictio
        ' only at the end of the With block. Every field that call needs must therefore be set
        ' before it.
        Dim c As Routine
        ' In the body below, most money columns are strings built by FORMAT with two decimals and
        ' a ' $' suffix, so 1234.5 becomes '1,234.50 $'. FA_Acompte is the exception and has no
        ' FORMAT. The Credit and Debit/Dedit pairs split one sum by its sign: a Montant sum of
        ' -150 fills FA_MontantCredit with '-150.00 $' and leaves FA_MontantDebit empty. A zero
        ' Montant counts as debit. A zero TaxeMontan, Taxable, HonTotal or rounded FDMontant
        ' leaves both halves empty. FA_Taxable is blank when the taxable sum equals the Montant
        ' sum, so 1000 and 1000 show nothing. FA_TotalDec keeps the unformatted sum.
        With c
            ' VilProvCPNorme joins city, province and postal code. When that joined text is longer
            ' than 40 characters, the postal code is dropped from it and goes to CPNorme instead.
            ' For example, a 30-character city, 'QC' and 'A1A 1A1' give 41 characters, so the code
            ' moves to CPNorme; shorter text leaves CPNorme empty. FA_NomAssureIfDiff and
            ' FA_SalutEtNomAssure stay empty when the trimmed insured name equals the trimmed
            ' client name. Reference joins the client and policy keys, so client 42 and policy 7
            ' give C42P7. CodeBank_Cli pads 42 to 00042, and LPAD also cuts longer keys to 5 or 7
            ' characters.
            .ChangeTab = False
            ' The procedure returns its rows as the result set of EXECUTE stmt. The body joins
            ' 'Select ', the field list, the FROM text, then pWhere, pGroup and pOrder with single
            ' spaces and adds no keywords. Callers therefore pass whole clauses such as WHERE ...,
            ' GROUP BY ... or ORDER BY ..., or an empty string to leave one out. MySQL CONCAT
            ' gives NULL when any argument is NULL, so a NULL argument leaves @pRequete NULL and
            ' PREPARE raises an error.
            .RoutineType = e_RoutineType.StoredProc
            ' Parameter order is Where, Order, Champs, Group, but the query puts them together as
            ' Where, Group, Order. Callers pass arguments by position, so keep this signature in
            ' sync with every CALL.
            .RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
            ' A pChamps that trims to an empty string selects pChampsDefault. Any other pChamps
            ' replaces the whole list and must use the table aliases defined in pRequete. Every
            ' join is a LEFT JOIN, so an invoice with no branch, genre, policy or employee still
            ' returns, with NULL in those columns. LstMode matches TypePol on CodeFR or PKMode,
            ' and Polices can match several rows, so those columns go through
            ' GROUP_CONCAT(DISTINCT ...). Company names list the master policy's company first
            ' through IsMaster DESC. Because the default list mixes aggregates with plain columns,
            ' pGroup decides how invoices merge, and with no GROUP BY all matched rows fold into
            ' one row.
            .RoutineDefinition = "BEGIN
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
  ''" & vbTab & vbTab & vbTab & vbTab & "      AS `Logo2_Facture`,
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
  'down payment' AS str_Acompte_EN, " & _
  " 'Code Bancaire' AS str_CodeBank_FR, " & _
  " 'Bank Code' AS str_CodeBank_EN""" & " ;
  " & _
  "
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
            ' The routine is registered under the name SP_V_FactureInfo, so anything that CALLs it
            ' must use this name and the four-argument order given in RoutineVariables.
            AddToDictio("SP_V_FactureInfo", c)
        End With

        ' Inserts the new-policy report only on a fresh database. The UpdateTable calls below then
        ' rewrite its SelectColumns and FooterSum in every case, so the SelectColumns in this
        ' insert is replaced right away.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'NouvellePolices'") = 0 Then
            ' Backslash escapes (\' and \r\n) are read by MySQL inside the string literal, so the
            ' stored SQL holds real quotes and line breaks. The report lists operations with Code
            ' 'N', excluding SousCode 'C'. Reversal (OA) and cancellation (OX) are matched on the
            ' same client, policy and effective date, and only against operations that are not
            ' themselves reversed. When both exist, Etats reports the reversal.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf & _
            "values('0','NouvellePolices','Nouvelle Polices juste premier Terme','New Policy only first term','Nouvelle Polices','New Policy','FKClient,FkPolice,DateOp,DateEff,DatePeriode,NotesFR,NotesEN,MontantBrut,MontantTaxe,Honoraire,FDMontant,Renverse,DateRenverse,EmployeRenverse,Annuler,DateAnnuler,EmployeAnnuler,Etats,DateEtats,NomEtats','FKClient,FkPolice,DateOp,DateEff,DatePeriode,NotesFR,NotesEN,MontantBrut,MontantTaxe,Honoraire,FDMontant,Renverse,DateRenverse,EmployeRenverse,Annuler,DateAnnuler,EmployeAnnuler,Etats,DateEtats,NomEtats','O.PkOperation, \r\nO.FKClient, \r\nO.FkPolice,\r\nO.DateOp,\r\nO.DateEff,\r\nO.DatePeriode,\r\nLCSC.NotesFR,\r\nLCSC.NotesEN,\r\nO.MontantBrut,\r\nO.MontantTaxe,\r\nO.Honoraire,\r\nO.FDMontant,\r\nIF(OA.PkOperation IS NULL, FALSE, TRUE) AS Renverse,\r\nOA.DateOp AS DateRenverse,\r\nCONCAT(EA.Prenom,\' \', EA.Nom) AS EmployeRenverse,\r\nIF(OX.PkOperation IS NULL, FALSE, TRUE) AS Annuler,\r\nOX.DateOp AS DateAnnuler,\r\nCONCAT(EX.Prenom,\' \', EX.Nom) AS EmployeAnnuler,\r\nIF(NOT OA.PkOperation IS NULL, \'Renverse\', IF(NOT OX.PkOperation IS NULL, \'Annuler\', \'\')) AS Etats,\r\nIF(NOT OA.PkOperation IS NULL, OA.DateOp, IF(NOT OX.PkOperation IS NULL, OX.DateOp, NULL)) AS DateEtats,\r\nIF(NOT OA.PkOperation IS NULL, CONCAT(EA.Prenom,\' \', EA.Nom), IF(NOT OX.PkOperation IS NULL, CONCAT(EX.Prenom,\' \', EX.Nom), NULL)) AS NomEtats','Operation AS O\r\nLEFT JOIN Operation AS OA\r\n  ON OA.FKClient = O.FKClient\r\n  AND OA.FkPolice = O.FkPolice\r\n  AND OA.SousCode = \'Y\'\r\n  AND OA.Code = \'N\'\r\n  AND OA.DateEff = O.DateEff\r\n  AND NOT OA.Renverse\r\nLEFT JOIN Operation AS OX\r\n  ON OX.FKClient = O.FKClient\r\n  AND OX.FkPolice = O.FkPolice\r\n  AND OX.Code = \'X\'\r\n  AND OX.DateEff = O.DateEff\r\n  AND NOT OX.Renverse\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode\r\nLEFT JOIN Employers AS EA\r\n  ON EA.PKEmployer = OA.PKUser\r\nLEFT JOIN Employers AS EX\r\n  ON EX.PKEmployer = OX.PKUser','  O.Code = \'N\'\r\n  AND O.SousCode <> \'C\'',NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DatePer,Producteur,User,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-07-25 11:44:32');")
        End If


        '#1915
        UpdateRapportTable.UpdateTable("Remboursement",
                    " Groupe" & vbCrLf &
                    "Texte|Execute " & vbCrLf &
                    "SELECT CAST(CONCAT(""Total ("",GroupeDescFR,""):"",DescMoyenFR)AS CHAR) AS 'C0', ""Sum(MontantTotal)"" AS 'C2', CAST(CONCAT(""FKCodeSousCode="",PKCodeSousCode)AS CHAR) AS 'C3' FROM LstCodeSousCodes WHERE CODE = 'M' OR SOUSCODE = 'M'",
                     UpdateRapportCol.FooterResumeFR)

        ' English twin of the French footer above. The two must stay parallel and differ only in
        ' the language columns (GroupeDescEN, DescMoyenEN). The inner SQL uses double-quoted
        ' strings so the single-quoted aliases C0, C2 and C3 need no escaping. Each code or
        ' subcode 'M' yields one footer line whose C3 filter selects that FKCodeSousCode.
        UpdateRapportTable.UpdateTable("Remboursement",
            " Groupe" & vbCrLf &
            "Texte|Execute " & vbCrLf &
            "SELECT CAST(CONCAT(""Total ("",GroupeDescEN,""):"",DescMoyenEN)AS CHAR) AS 'C0', ""Sum(MontantTotal)"" AS 'C2', CAST(CONCAT(""FKCodeSousCode="",PKCodeSousCode)AS CHAR) AS 'C3' FROM LstCodeSousCodes WHERE CODE = 'M' OR SOUSCODE = 'M'",
             UpdateRapportCol.FooterResumeEN)
        ' This call writes "1" into the Filtrer column of the Remboursement report. Like the two
        ' footer calls above, it replaces a single column, one that neither footer call touches.
        UpdateRapportTable.UpdateTable("Remboursement", "1", UpdateRapportCol.Filtrer)

        ' PrimeGarde appears only in the SelectColumns set just below, so this footer and that
        ' select list must change together.
        UpdateRapportTable.UpdateTable("NouvellePolices", "MontantBrut,MontantTaxe,Honoraire,FDMontant,PrimeGarde", UpdateRapportCol.FooterSum)
        ' PrimeGarde keeps the gross premium only when the operation has neither a reversal nor a
        ' cancellation, and is 0.00 otherwise. Example: new policies of 1000, 500 and 200 with the
        ' 500 reversed give a MontantBrut footer of 1700 and a PrimeGarde footer of 1200.
        UpdateRapportTable.UpdateTable("NouvellePolices",
                                       "O.PkOperation, " & vbCrLf &
                                       "O.FKClient, " & vbCrLf &
                                       "O.FkPolice," & vbCrLf &
                                       "O.DateOp," & vbCrLf &
                                       "O.DateEff," & vbCrLf &
                                       "O.DatePeriode," & vbCrLf &
                                       "LCSC.NotesFR," & vbCrLf &
                                       "LCSC.NotesEN," & vbCrLf &
                                       "O.MontantBrut," & vbCrLf &
                                       "O.MontantTaxe," & vbCrLf &
                                       "O.Honoraire," & vbCrLf &
                                       "O.FDMontant," & vbCrLf &
                                       "IF(OA.PkOperation IS NULL, FALSE, TRUE) AS Renverse," & vbCrLf &
                                       "OA.DateOp AS DateRenverse," & vbCrLf &
                                       "CONCAT(EA.Prenom,' ', EA.Nom) AS EmployeRenverse," & vbCrLf &
                                       "IF(OX.PkOperation IS NULL, FALSE, TRUE) AS Annuler," & vbCrLf &
                                       "OX.DateOp AS DateAnnuler," & vbCrLf &
                                       "CONCAT(EX.Prenom,' ', EX.Nom) AS EmployeAnnuler," & vbCrLf &
                                       "IF(NOT OA.PkOperation IS NULL, 'Renverse', IF(NOT OX.PkOperation IS NULL, 'Annuler', '')) AS Etats," & vbCrLf &
                                       "IF(NOT OA.PkOperation IS NULL, OA.DateOp, IF(NOT OX.PkOperation IS NULL, OX.DateOp, NULL)) AS DateEtats," & vbCrLf &
                                       "IF(NOT OA.PkOperation IS NULL, CONCAT(EA.Prenom,' ', EA.Nom), IF(NOT OX.PkOperation IS NULL, CONCAT(EX.Prenom,' ', EX.Nom), NULL)) AS NomEtats," & vbCrLf &
                                       "IF(NOT OA.PkOperation IS NULL OR NOT OX.PkOperation IS NULL, 0.00, O.MontantBrut) AS PrimeGarde",
                                       UpdateRapportCol.SelectColumns)


        '#1924
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'QuoteVenduOuPas'") = 0 Then
            ' Quote report over operations with Code 'Q'. A quote counts as sold when a new-policy
            ' operation (Code 'N', SousCode not 'C') exists for the same client and policy.
            ' PrimePasVendu then drops to 0.00 and PrimeVendu takes that operation's gross amount.
            ' The inner JOIN on Polices drops quotes with no matching policy row. Vendu is
            ' TRUE/FALSE, so its footer sum counts sold quotes: 4 quotes with 1 sold give 1.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf & _
            "values('0','QuoteVenduOuPas','Quotation vendu et pas','Cotation sold and not','Quotation vendu et pas','Quotation vendu et pas','FKClient,FkPolice,DateOp,DateEff,DatePeriode,PrimePasVendu,PrimeVendu,Vendu,DateVendu,NomProdQuote,NomProdVendeur','FKClient,FkPolice,DateOp,DateEff,DatePeriode,PrimePasVendu,PrimeVendu,Vendu,DateVendu,NomProdQuote,NomProdVendeur','O.PkOperation, \r\nO.FKClient,\r\nO.FkPolice,\r\nO.DateOp, \r\nO.DateEff, \r\nO.DatePeriode, \r\nIF(OO.PkOperation IS NULL, P.PrimeTotal, 0.00) AS PrimePasVendu, \r\nIFNULL(OO.MontantBrut,0) AS PrimeVendu, \r\nIF(OO.PkOperation IS NULL, FALSE, TRUE) AS Vendu, \r\nOO.DateOp AS DateVendu,\r\nTRIM(CONCAT(TRIM(IFNULL(EPQ.Prenom,\'\')), \' \',TRIM(IFNULL(EPQ.Nom,\'\')))) AS NomProdQuote,\r\nTRIM(CONCAT(TRIM(IFNULL(EPV.Prenom,\'\')), \' \',TRIM(IFNULL(EPV.Nom,\'\')))) AS NomProdVendeur','Operation AS O\r\nLEFT JOIN Operation AS OO\r\n  ON OO.FKClient = O.FKClient\r\n  AND OO.FkPolice = O.FkPolice\r\n  AND OO.Code = \'N\'\r\n  AND OO.SousCode <> \'C\'\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nLEFT JOIN Employers AS EPQ\r\n  ON EPQ.PKEmployer = O.PkProducteur\r\nLEFT JOIN Employers AS EPV\r\n  ON EPV.PKEmployer = OO.PkProducteur','O.Code = \'Q\'',NULL,NULL,NULL,'PrimePasVendu,PrimeVendu,Vendu',NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-07-26 15:41:40');")
        End If

        ' The new column is nullable, so existing B2B2C rows need no value. It is placed after
        ' FKEmployerTransferer.
        G_DBConnection.AddColumnToTable("B2B2C", "FKEmployerModifier", "ALTER TABLE `B2B2C` ADD COLUMN `FKEmployerModifier` INT(11) NULL AFTER `FKEmployerTransferer`;", True, "DATABASE()")


        '#3992

        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LogType WHERE PKLogType = 68") = 0 Then
            ' The key 68 is given explicitly, and the guard checks that key, not the description.
            ' A row already holding 68 is left untouched whatever its text.
            G_DBConnection.ExecuteNonQueryDistant("insert into `LogType` (`PKLogType`, `DescFR`, `DescEN`, `UpdateDate`) " & _
            "values('68','Déplacement de l\'enregistrement d\'appel','\r\nMoving the call record','2016-07-29 12:02:26');")
        End If

        'Rapport
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'AppelPlace'") = 0 Then
            ' Lists paperless files of type 'B2B2C' that are not deleted. The LEFT JOIN on unique
            ' id, client and policy leaves PKB2B2C NULL for files with no matching B2B2C record.
            ' Desc is backquoted because DESC is a reserved word. Created is the date field the
            ' report filters on.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf & _
            "values('0','AppelPlace','Liste des appels placés','List of placed calls',NULL,NULL,'FKFicheClient,FKPolice,FileName,Created,Desc','FKFicheClient,FKPolice,FileName,Created,Desc','FSP.PKFile,\r\nFSP.FKFicheClient,\r\nFSP.FKPolice,\r\nFSP.FileName,\r\nFSP.Created,\r\nFSP.B2B2CUniqueId,\r\nFSP.`Desc`,\r\nPKB2B2C','FilesSansPapier AS FSP\r\nLEFT JOIN B2B2C AS A\r\n  ON A.UniqueId = FSP.B2B2CUniqueId\r\n  AND A.FKFicheClient= FSP.FKFicheCLient\r\n  AND A.FKPolice = FSP.FKPolice','FileType = \'B2B2C\'\r\n  AND NOT Deleted',NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff','ChampDateEffName','Evroren',NULL,NULL,NULL,'Created',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','B2B2C','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-07-28 15:04:45');")
        End If


    End Sub

End Module
