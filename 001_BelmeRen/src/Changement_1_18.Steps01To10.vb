Partial Module Changement_1_18

#Region "1_18.10"

    ''' <summary>
    ''' Adds the non-commission columns to CieDetails, Polices, Operation and Factures, redefines
    ''' the Factures amounts, replaces SP_V_FactureInfo and adds an employee preference. The
    ''' Factures columns come before the procedure because the procedure's query reads them.
    ''' </summary>
    Private Sub ChangementMaxime_1_18_01()

        ' No AFTER clause is given, so ConnectionName is appended as the last column of Licences.
        BelmeRen.mEvroren.G_DBConnection.AddColumnToTable("Licences", "ConnectionName", "ALTER TABLE `Licences` ADD COLUMN `ConnectionName` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", True, _
          "DATABASE()")

        ' Existing companies get 0, so none are treated as PrimeSansCommission until the flag is
        ' set.
        BelmeRen.mEvroren.G_DBConnection.AddColumnToTable("CieDetails", "PrimeSansCommission", "ALTER TABLE `CieDetails` ADD COLUMN `PrimeSansCommission` TINYINT (1) DEFAULT 0 NULL AFTER `FacturationPossible`;", True, _
         "DATABASE()")
        ' DECIMAL(12,2) matches the Factures amount columns. The default 0.00 leaves existing
        ' policy totals unchanged when this column is added to them.
        BelmeRen.mEvroren.G_DBConnection.AddColumnToTable("Polices", "PrimeNonCom", "ALTER TABLE `Polices` ADD COLUMN `PrimeNonCom` DECIMAL (12, 2) DEFAULT 0.00 NULL AFTER `PrimeTotal`;", True, _
         "DATABASE()")
        ' Unlike PrimeNonCom, MontantBrutNonComi is a TINYINT(1), which makes it a 0/1 flag rather
        ' than an amount. Existing operations read as 0.
        BelmeRen.mEvroren.G_DBConnection.AddColumnToTable("Operation", "MontantBrutNonComi", "ALTER TABLE `Operation` ADD COLUMN `MontantBrutNonComi` TINYINT (1) DEFAULT 0 NULL AFTER `PrimeEstime`;", True, _
         "DATABASE()")

        ' DECIMAL(5,2) holds percentages from -999.99 to 999.99 with two decimals. The invoice
        ' procedure divides by (1 - RabaisPourcent/100), so only values under 100 give a usable
        ' amount.
        BelmeRen.mEvroren.G_DBConnection.AlterColumnToTable("Factures", "RabaisPourcent", "DECIMAL (5, 2)", "ALTER TABLE `Factures` CHANGE `RabaisPourcent` `RabaisPourcent` DECIMAL (5, 2) DEFAULT 0 NULL;", False)
        ' The CHANGE clauses belong to the same ALTER statement as the ADD COLUMN, so the Factures
        ' amounts are redefined only when that statement runs. They are not checked column by
        ' column. SP_V_FactureInfo reads Factures.MontantNonComish, so calling it against a table
        ' without this column fails.
        BelmeRen.mEvroren.G_DBConnection.AddColumnToTable("Factures", "MontantNonComish", "ALTER TABLE `Factures` ADD COLUMN `MontantNonComish` DECIMAL (12, 2) DEFAULT 0.00 NULL AFTER `Montant`,
  CHANGE `Montant` `Montant` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `TaxeMontan` `TaxeMontan` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `TaxeTaux` `TaxeTaux` DECIMAL (12, 4) DEFAULT 0.00 NULL,
  CHANGE `Taxable` `Taxable` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Total` `Total` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Hon1MontantTaxe` `Hon1MontantTaxe` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Hon2MontantTaxe` `Hon2MontantTaxe` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Hon3MontantTaxe` `Hon3MontantTaxe` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `MontantTotal` `MontantTotal` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `TaxeTotal` `TaxeTotal` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `TaxableTotal` `TaxableTotal` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `HonTotal` `HonTotal` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `IntM` `IntM` DECIMAL (12, 2) DEFAULT 0.00 NULL COMMENT 'Interet Mensuel',
  CHANGE `IntA` `IntA` DECIMAL (12, 2) DEFAULT 0.00 NULL COMMENT 'Interet Annuel',
  CHANGE `Montant2Versement` `Montant2Versement` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Montant3Versement` `Montant3Versement` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Montant6Versement` `Montant6Versement` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Montant12Versement` `Montant12Versement` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Frais3Versement` `Frais3Versement` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Frais6Versement` `Frais6Versement` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `Frais12Versement` `Frais12Versement` DECIMAL (12, 2) DEFAULT 0.00 NULL,
  CHANGE `OptionPaiementLigne11` `OptionPaiementLigne11` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT '0.00' NULL,
  CHANGE `OptionPaiementLigne12` `OptionPaiementLigne12` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT '0.00' NULL,
  CHANGE `OptionPaiementLigne2` `OptionPaiementLigne2` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT '0.00' NULL,
  CHANGE `OptionPaiementLigne3` `OptionPaiementLigne3` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT '0.00' NULL,
  CHANGE `SoldeAnterieur` `SoldeAnterieur` DECIMAL (12, 2) DEFAULT 0.00 NULL;", True, _
         "DATABASE()")

        ' Only a stored procedure is defined here; its parameters and body are set on the next
        ' lines.
        Dim Rout = New Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc}
        ' The procedure joins "Select", the fields, the FROM/JOIN block, pWhere, pGroup and pOrder
        ' with single spaces. Callers must therefore supply the WHERE, GROUP BY and ORDER BY
        ' keywords themselves. Unused clauses must be '' and not NULL, because CONCAT returns NULL
        ' if any part is NULL and PREPARE then has no statement. An empty or all-blank pChamps
        ' selects the default field list; a NULL pChamps does not count as empty.
        Rout.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"

        ' The SELECT is built as text and run through PREPARE, which in MySQL accepts only a
        ' literal or a user variable. That is why the final query goes into the session variable
        ' @pRequete and not into the local pRequete. The default field list is a double-quoted SQL
        ' string; the doubled quotes in VB become single double-quotes, so the list can hold
        ' single-quoted literals such as ' $' without escaping.
        Rout.RoutineDefinition =
                "BEGIN " & vbNewLine &
                "  DECLARE pRequete TEXT ; " & vbNewLine &
                "  DECLARE pChampsDefault TEXT ; " & vbNewLine &
                "  SET pChampsDefault = "" " & vbNewLine &
                "  `Factures`.`PKFacture`              AS `FA_PKFacture`, " & vbNewLine &
                "  `Factures`.`FKCabinet`              AS `FA_FKCabinet`, " & vbNewLine &
                "  `Factures`.`FKSucc`                 AS `FA_FKSucc`, " & vbNewLine &
                "  `Factures`.`NoFacture`              AS `FA_NoFacture`, " & vbNewLine &
                "  `Factures`.`NoPolice`               AS `FA_NoPolice`, " & vbNewLine &
                "  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`, " & vbNewLine &
                "  `Factures`.`PKUser`                 AS `FA_PKUser`, " & vbNewLine &
                "  `Factures`.`FKProducteur`           AS `FA_FKProducteur`, " & vbNewLine &
                "  `Factures`.`PKPolice`               AS `FA_PKPolice`, " & vbNewLine &
                "  `Factures`.`FKGenre`                AS `FA_FKGenre`, " & vbNewLine &
                "  `Factures`.`CodeImp`                AS `FA_CodeImp`,	 " & vbNewLine &
                "  `Factures`.`Module`                 AS `FA_Module`, " & vbNewLine &
                "  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`, " & vbNewLine &
                "  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`, " & vbNewLine &
                "  `Factures`.`TypePol`                AS `FA_TypePol`, " & vbNewLine &
                "  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`, " & vbNewLine &
                "  `Factures`.`DateEff`                As `FA_DateEff`, " & vbNewLine &
                "  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`, " & vbNewLine &
                "  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`, " & vbNewLine &
                "  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`, " & vbNewLine &
                "  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`, " & vbNewLine &
                "  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`, " & vbNewLine &
                "  `Factures`.`Code`                   AS `FA_Code`, " & vbNewLine &
                "  `Factures`.`SousCode`               AS `FA_SousCode`, " & vbNewLine &
                "  `CO`.`DescFR`                       AS `CO_Desc_FR`, " & vbNewLine &
                "  `CO`.`DescEN`                       AS `CO_Desc_EN`, " & vbNewLine &
                "  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`, " & vbNewLine &
                "  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`, " & vbNewLine &
                "  `CO`.`NotesFR`                      AS `CO_Notes_FR`, " & vbNewLine &
                "  `CO`.`NotesEN`                      AS `CO_Notes_EN`, " & vbNewLine &
                "  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`, " & vbNewLine &
                "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` + Factures.MontantNonComish),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`, " & vbNewLine &
                "  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`, " & vbNewLine &
                "  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`, " & vbNewLine &
                "  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'%')) AS `RabaisText_FR`, " & vbNewLine &
                "  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'%')) AS `RabaisText_EN`,   " & vbNewLine &
                "  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisCredit`, " & vbNewLine &
                "  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisDebit`,   " & vbNewLine &
                "  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`, " & vbNewLine &
                "  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`, " & vbNewLine &
                "  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`, " & vbNewLine &
                "  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`, " & vbNewLine &
                "  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`, " & vbNewLine &
                "  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`, " & vbNewLine &
                "  IF(Factures.SoldeAnterieur IS NULL, '', CONCAT(Factures.SoldeAnterieur, ' $')) AS SoldeAnterieur, " & vbNewLine &
                "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`, " & vbNewLine &
                "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalAnterieur`,   " & vbNewLine &
                "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`, " & vbNewLine &
                "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompteAnterieur`, " & vbNewLine &
                "  SUM(`Factures`.`Total`) AS `FA_TotalDec`, " & vbNewLine &
                "  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`, " & vbNewLine &
                "  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`, " & vbNewLine &
                "  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`, " & vbNewLine &
                "  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`, " & vbNewLine &
                "  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`, " & vbNewLine &
                "  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`, " & vbNewLine &
                "  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`, " & vbNewLine &
                "  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`, " & vbNewLine &
                "  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`, " & vbNewLine &
                "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`, " & vbNewLine &
                "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`, " & vbNewLine &
                "  CAST(CONCAT((`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`, " & vbNewLine &
                "  CAST(CONCAT((`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`, " & vbNewLine &
                "  `Factures`.`IntM`                   AS `FA_IntM`, " & vbNewLine &
                "  `Factures`.`IntA`                   AS `FA_IntA`, " & vbNewLine &
                "  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`, " & vbNewLine &
                "  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`, " & vbNewLine &
                "  `Factures`.`OptionHon`              AS `FA_OptionHon`, " & vbNewLine &
                "  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`, " & vbNewLine &
                "  `Factures`.`Commentaire`            AS `FA_Commentaire`, " & vbNewLine &
                "  `Factures`.`Notes`                  AS `FA_Notes`, " & vbNewLine &
                "  `Factures`.`Memo`                   AS `FA_Memo`, " & vbNewLine &
                "  `Factures`.`NomCourtier`            AS `FA_NomCourtier`, " & vbNewLine &
                "  `Factures`.`RueCourtier`            AS `FA_RueCourtier`, " & vbNewLine &
                "  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`, " & vbNewLine &
                "  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`, " & vbNewLine &
                "  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`, " & vbNewLine &
                "  `Factures`.`TelCourtier`            AS `FA_TelCourtier`, " & vbNewLine &
                "  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`, " & vbNewLine &
                "  IFNULL(`Factures`.`NePasCorriger`,FALSE)	AS `FA_NePasCorriger`, " & vbNewLine &
                "  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`, " & vbNewLine &
                "  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`, " & vbNewLine &
                "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`, " & vbNewLine &
                "  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`, " & vbNewLine &
                "  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`, " & vbNewLine &
                "  TRIM(`Factures`.`Province`)               AS `FA_Province`, " & vbNewLine &
                "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`, " & vbNewLine &
                "  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`, " & vbNewLine &
                "  TRIM(Factures.RemarqueFact)		        AS `FA_RemarqueFact`, " & vbNewLine &
                "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40,  " & vbNewLine &
                "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')))), " & vbNewLine &
                "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme,  " & vbNewLine &
                "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme,  " & vbNewLine &
                "  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`, " & vbNewLine &
                "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`, " & vbNewLine &
                "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`, " & vbNewLine &
                "  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`, " & vbNewLine &
                "  ''                                  AS `Logo_Facture`, " & vbNewLine &
                "  ''                                  AS `Logo2_Facture`, " & vbNewLine &
                "  ''                                  AS `SimplePIN`, " & vbNewLine &
                "  ''                                  AS `InfoVersementBloc`, " & vbNewLine &
                "  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`, " & vbNewLine &
                "  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`, " & vbNewLine &
                "  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`, " & vbNewLine &
                "  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`, " & vbNewLine &
                "  `Succursales`.`Adresse1`            AS `SU_Adresse1`, " & vbNewLine &
                "  `Succursales`.`Adresse2`            AS `SU_Adresse2`, " & vbNewLine &
                "  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`, " & vbNewLine &
                "  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`, " & vbNewLine &
                "  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`, " & vbNewLine &
                "  `Succursales`.`TelFax`              AS `SU_TelFax`, " & vbNewLine &
                "  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`, " & vbNewLine &
                "  `Succursales`.`Courriel`            AS `SU_Courriel`, " & vbNewLine &
                "  `Succursales`.`Website`             AS `SU_Website`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`, " & vbNewLine &
                "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`, " & vbNewLine &
                "  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`, " & vbNewLine &
                "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`, " & vbNewLine &
                "  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`, " & vbNewLine &
                "  'Police No:' AS str_PolNo_FR, " & vbNewLine &
                "  'Policy No:' AS str_PolNo_EN, " & vbNewLine &
                "  'TPA' AS str_TPA_FR, " & vbNewLine &
                "  'TPA' AS str_TPA_EN, " & vbNewLine &
                "  'Taxable' AS str_Taxable_FR, " & vbNewLine &
                "  'Taxable' AS str_Taxable_EN, " & vbNewLine &
                "  'Annuel' AS str_Annuel_FR, " & vbNewLine &
                "  'Annual' AS str_Annuel_EN, " & vbNewLine &
                "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR, " & vbNewLine &
                "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN, " & vbNewLine &
                "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR, " & vbNewLine &
                "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN, " & vbNewLine &
                "  C.FactNotifFR AS str_Notice_FR, " & vbNewLine &
                "  C.FactNotifEN AS str_Notice_EN, " & vbNewLine &
                "  C.OptionVersement_FR, " & vbNewLine &
                "  C.OptionVersement_EN, " & vbNewLine &
                "  C.SoldeAnterieurEN AS SoldeAnterieurTexte_EN, " & vbNewLine &
                "  C.SoldeAnterieurFR AS SoldeAnterieurTexte_FR, " & vbNewLine &
                "  C.NouveauSoldeEN AS NouveauSoldeTexte_EN, " & vbNewLine &
                "  C.NouveauSoldeFR AS NouveauSoldeTexte_FR, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`, " & vbNewLine &
                "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`, " & vbNewLine &
                "  Employe.Nom AS EmployerNom, " & vbNewLine &
                "  Employe.Prenom AS EmployerPrenom, " & vbNewLine &
                "  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom, " & vbNewLine &
                "  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom, " & vbNewLine &
                "  Producteur.Nom AS ProducteurNom, " & vbNewLine &
                "  Producteur.Prenom AS ProducteurPrenom, " & vbNewLine &
                "  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom, " & vbNewLine &
                "  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom, " & vbNewLine &
                "  'Acompte' AS str_Acompte_FR, " & vbNewLine &
                "  'down payment' AS str_Acompte_EN,  'Code Bancaire' AS str_CodeBank_FR,  'Bank Code' AS str_CodeBank_EN""; " & vbNewLine &
                "   " & vbNewLine &
                "  SET pRequete = 'FROM `Factures` " & vbNewLine &
                "        LEFT JOIN `Succursales` " & vbNewLine &
                "               ON `Factures`.`FKSucc` = `Succursales`.`ID` " & vbNewLine &
                "        LEFT JOIN `Genres` `G` " & vbNewLine &
                "               ON `Factures`.`FKGenre` = `G`.`PKGenre` " & vbNewLine &
                "        LEFT JOIN `DroitProducteurs` `DP` " & vbNewLine &
                "               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur` " & vbNewLine &
                "        LEFT JOIN `LstMode` `TP` " & vbNewLine &
                "               ON `Factures`.`TypePol` = `TP`.`CodeFR` " & vbNewLine &
                "               OR `Factures`.`TypePol` = `TP`.`PKMode` " & vbNewLine &
                "        LEFT JOIN `Modules` `MD` " & vbNewLine &
                "               ON `Factures`.`Module` = `MD`.`PkModule` " & vbNewLine &
                "        LEFT JOIN `LstCodeSousCodes` `CO` " & vbNewLine &
                "               ON `Factures`.`Code` = `CO`.`Code` " & vbNewLine &
                "              AND `Factures`.`SousCode` = `CO`.`SousCode` " & vbNewLine &
                "        LEFT JOIN Polices AS Pol  " & vbNewLine &
                "               ON Factures.FkFicheClient = Pol.FKFicheClient " & vbNewLine &
                "               AND Factures.PKPolice = Pol.PoliceNum " & vbNewLine &
                "        LEFT JOIN CieDetails AS Cie  " & vbNewLine &
                "               ON Pol.FKCie = Cie.PKCieDetail " & vbNewLine &
                "        LEFT JOIN Cabinets AS C " & vbNewLine &
                "               ON C.ID = Factures.FKCabinet " & vbNewLine &
                "        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser " & vbNewLine &
                "        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur'; " & vbNewLine &
                "  IF TRIM(pChamps) = """"  " & vbNewLine &
                "  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ; " & vbNewLine &
                "  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ; " & vbNewLine &
                "  END IF ; " & vbNewLine &
                "  PREPARE stmt FROM @pRequete ; " & vbNewLine &
                "  EXECUTE stmt ; " & vbNewLine &
                "END"

        ' The procedure text is kept under the key SP_V_FactureInfo, which is the name callers use
        ' to reach the printed invoice data.
        AddToDictio("SP_V_FactureInfo", Rout)

        ' MySQL fills existing rows with the column default, so every current employee starts with
        ' IntegrationSearchFocus set to 1.
        mEvroren.G_DBConnection.AddColumnToTable("EmployesPreference", "IntegrationSearchFocus", "ALTER TABLE `EmployesPreference` ADD COLUMN `IntegrationSearchFocus` TINYINT (1) DEFAULT 1 NULL AFTER `IntegTelephone`;", True, _
           "DATABASE()")

    End Sub

    ''' <summary>
    ''' Runs the David changes, then the Maxime changes, and only then records level 10 in Licences.
    ''' </summary>
    Private Sub Changement_1_18_10()

        ' ChangementIxmelix_1_18_10 is called before ChangementMaxime_1_18_10, so the Maxime set
        ' runs against whatever the Ixmelix set has already changed.
        ChangementIxmelix_1_18_10()
        ' ChangementMaxime_1_18_10 is a different method from ChangementMaxime_1_18_01 above, and
        ' this routine does not call ChangementMaxime_1_18_01 directly.
        ChangementMaxime_1_18_10()
        ' The level is written only after both change sets return. If either one throws, this line
        ' is not reached and SubUpdate keeps its previous value.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 11;")

    End Sub


#End Region

End Module
