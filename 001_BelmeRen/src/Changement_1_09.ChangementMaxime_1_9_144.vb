Partial Public Module Changement_1_09

  ''' <summary>
  ''' Sets up two stored-procedure definitions and the tables around them: the policy list with
  ''' colour columns, a CommProp table rebuilt when it lacks NbAnneeAffaire, three more Comm tables,
  ''' seed rows when the configured database is named Octave, a TaxChanged flag on Cabinets, and the
  ''' invoice-info procedure. Each schema step either reads information_schema or a table's contents
  ''' first, or goes through a G_DBConnection helper that receives the table or column name
  ''' separately from the full statement.
  ''' </summary>
  Private Sub ChangementMaxime_1_9_144()

    ''''add rm + V_DetailsPolicesAvecCouleurs
    Dim RoutineToAdd As mEvroren.Routine
    ' The procedure body below has no CREATE PROCEDURE header and no name. Its kind is set here,
    ' its parameter list comes from RoutineVariables and its name is the key passed to
    ' AddToDictio, so these three pieces have to agree when any of them is edited.
    RoutineToAdd.RoutineType = e_RoutineType.StoredProc
    RoutineToAdd.ChangeTab = False
    ' The parameter order (where, order, fields, group, client) is not the order the body splices
    ' them in, which is SELECT fields, then the FROM block, then pWhere, pGroup and pOrder.
    ' Nothing adds the WHERE, GROUP BY or ORDER BY keywords, so each text must carry its own
    ' keyword or be empty. For example, pWhere = 'WHERE P.FKFicheClient = 42', an empty pGroup and
    ' pOrder = 'ORDER BY P.PoliceNum' give Select <fields> FROM ... WHERE P.FKFicheClient = 42
    ' ORDER BY P.PoliceNum.
    RoutineToAdd.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT, pFicheClient INT)"
    ' pFicheClient is spliced in as text five times: as the constant column SubRequestFicheClient
    ' in the default field list, and in the WHERE of the AutoProp, HabiProp, CommProp and
    ' Sinistres subqueries. Those subqueries therefore hold only that client's rows. For a policy
    ' of another client that pWhere also matches, LigneForeColor is always '0,0,0,0,0', and
    ' GenreForeColor can take its other value only through a non-empty PWLien. A non-blank pChamps
    ' replaces the whole default list, SubRequestFicheClient included, while the FROM block and
    ' its client filters stay the same.
    RoutineToAdd.RoutineDefinition = "BEGIN 
DECLARE pRequete TEXT; 
DECLARE pChampsDefault TEXT; 
 
SET pChampsDefault = CONCAT(""
`P`.`PKPolice`           AS `PKPolice`,   
`P`.`PoliceNum`          AS `PoliceNumOrder`,   
CAST(`P`.`PoliceNum` AS CHAR CHARSET utf8) AS `PoliceNum`,   
`P`.`FKMode`             AS `FKMode`,   
`P`.`FKCabinet`          AS `FKCabinet`,   
`P`.`FKSuccursales`      AS `FKSuccursales`,   
`P`.`FKFicheClient`      AS `FKFicheClient`,   
`P`.`FKAssure`           AS `FKAssure`,   
`P`.`FKEmployer`         AS `FKEmployer`,   
`P`.`FKCie`              AS `FKCie`,   
`P`.`FKFinancier`        AS `FKFinancier`,   
`P`.`FKClasse`           AS `FKClasse`,
`P`.`IsMaster`           AS `IsMaster`,
IFNULL(`P`.`NoContractFinancement`,'') AS `F_NoContract`,
CAST(`P`.`DateEffective` AS DATE) AS `DateEffective`,   
CAST(`P`.`DateEcheance` AS DATE) AS `DateEcheance`,   
DateDlk(CAST(`P`.`DateEcheance` AS DATE), 1) AS `DateEcheanceDlkEn`,   
DateDlk(CAST(`P`.`DateEcheance` AS DATE), 0) AS `DateEcheanceDlkFR`,   
CAST(`P`.`DateCreation` AS DATE) AS `DateCreation`,   
`P`.`Montant`            AS `Montant`,   
`P`.`PrimeTotal`         AS `PrimeTotal`,   
`P`.`PrimeAnnuel`        AS `PrimeAnnuel`,   
`P`.`SoldePrime`         AS `SoldePrime`,   
`P`.`SoldeNonTax`        AS `SoldeNonTax`,   
`P`.`SoldeTax`           AS `SoldeTax`,   
`P`.`SoldeHon`           AS `SoldeHon`,   
`P`.`Solde`              AS `Solde`,   
`P`.`SoldeAcompte`       AS `SoldeAcompte`,
`P`.`Taxe`               AS `Taxe`,   
`P`.`Honoraire`          AS `Honoraire`,   
`P`.`CommissionPourcent` AS `CommissionPourcent`,   
`P`.`CommissionMontant`  AS `CommissionMontant`,   
`P`.`Notes`              AS `Notes`,   
`P`.`Groupe`             AS `Groupe`,   
`P`.`NoPolice`           AS `NoPolice`,   
`P`.`TaskDate`           AS `TaskDate`,   
`SP`.`NomCourtFR`        AS `SP_NomCourtFR`,   
`SP`.`NomCourtEN`        AS `SP_NomCourtEN`,   
`SP`.`NomLongFR`         AS `SP_NomLongFR`,   
`SP`.`NomLongEN`         AS `SP_NomLongEN`,   
`SP`.`Code`              AS `SP_Code`,   
`CL`.`DescCourtFR`       AS `CL_DescCourtFR`,  
`CL`.`DescCourtEN`       AS `CL_DescCourtEN`,   
`CL`.`DescLongFR`        AS `CL_DescLongFR`,  
`CL`.`DescLongEN`        AS `CL_DescLongEN`,  
`CL`.`Classe`            AS `CL_Classe`,   
`CI`.`NomCourtFR`        AS `CI_NomCourtFR`,   
`CI`.`NomCourtEN`        AS `CI_NomCourtEN`,   
`CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,   
`CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,   
`CI`.`NomLongFR`         AS `CI_NomLongFR`,   
`CI`.`NomLongEN`         AS `CI_NomLongEN`,   
`G`.`DescCourtFR`        AS `G_DescCourtFR`,  
`G`.`DescCourtEN`        AS `G_DescCourtEN`,  
`G`.`DescLongFR`         AS `G_DescLongFR`,   
`G`.`DescLongEN`         AS `G_DescLongEN`,   
`M`.`TextFR`             AS `M_TextFR`,   
`M`.`TextEN`             AS `M_TextEN`,   
`M`.`CodeFR`             AS `M_CodeFR`,   
`M`.`CodeEN`             AS `M_CodeEN`,  
IFNULL(`F`.`ShortCode`,'')  AS `F_ShortCode`,   
IF((`NP`.`NbProp` > 0) OR (`P`.`PWLien` IS NOT NULL AND `P`.`PWLien` <> ''),_utf8'0,0,200,0,1',_utf8'0,0,0,0,0') AS `GenreForeColor`,   
IF((`NS`.`NbSin` > 0),_utf8'0,180,0,0,1',_utf8'0,0,0,0,0') AS `LigneForeColor`,   
`P`.`PWLien`,
  IF(P.HasScans,_utf8'255,255,255,0',_utf8'0') AS `ImageBackColor`,
    "", pFicheClient, "" AS SubRequestFicheClient"");
SET pRequete = CONCAT(""FROM `Polices` `P`        
          LEFT JOIN `lstStatusPolice` `SP`          
            ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice` 
          LEFT JOIN `Classes` `CL` 
            ON `P`.`FKClasse` = `CL`.`PKClasse` 
          LEFT JOIN `CieDetails` `CI`        
            ON `P`.`FKCie` = `CI`.`PKCieDetail` 
          LEFT JOIN `Genres` `G` 
            ON `P`.`FKGenre` = `G`.`PKGenre` 
          LEFT JOIN Financiers AS F 
            ON F.PKFInancier = IF(P.FKMode = 1,P.FKFinancier,P.PaymentMethod)    
          LEFT JOIN `LstMode` `M` 
            ON `P`.`FKMode` = `M`.`PKMode` 
          LEFT JOIN (
                      SELECT AHCP.`FKFicheClient` AS `FKFicheClient`,
                      AHCP.`NoPolice` AS `NoPolice`,
                      COUNT(AHCP.`FKFicheClient`) AS `NbProp`
                      FROM ((SELECT AP.`FKFicheClient` AS `FKFicheClient`,AP.`NoPolice` AS `NoPolice` FROM `AutoProp` AS AP WHERE AP.FKFicheClient = "", pFicheClient, "") UNION 
                            (SELECT HP.`FKFicheClient` AS `FKFicheClient`,HP.`NoPolice` AS `NoPolice` FROM `HabiProp` AS HP WHERE HP.FKFicheClient = "", pFicheClient, "") UNION 
                            (SELECT CP.`FKFicheClient` AS `FKFicheClient`,CP.`NoPolice` AS `NoPolice` FROM `CommProp` AS CP WHERE CP.FKFicheClient = "", pFicheClient, "")) AS AHCP
                      GROUP BY AHCP.`FKFicheClient`,AHCP.`NoPolice`) AS `NP` 
            ON  `P`.`FKFicheClient` = `NP`.`FKFicheClient` AND  `P`.`PoliceNum` = `NP`.`NoPolice`      
          LEFT JOIN (SELECT `Sinistres`.`FKFicheClient` AS `FKFicheClient`, 
                            `Sinistres`.`NoPolice`      AS `NoPolice`, 
                            COUNT(`Sinistres`.`FKFicheClient`) AS `NbSin` 
                      FROM `Sinistres` WHERE Sinistres.FKFicheClient = "", pFicheClient, ""
                      GROUP BY `Sinistres`.`FKFicheClient`,`Sinistres`.`NoPolice`) AS `NS` 
            ON `P`.`FKFicheClient` = `NS`.`FKFicheClient` 
            AND `P`.`PoliceNum` = `NS`.`NoPolice`"");                        
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere, ""  "",pGroup,"" "",pOrder);         ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere, ""  "",pGroup,"" "",pOrder);        END IF;                    
PREPARE stmt FROM @pRequete; 
  EXECUTE stmt;     
  END"

    ' In the NP subquery, UNION drops duplicate (FKFicheClient, NoPolice) rows before grouping on
    ' those same two columns. NbProp is therefore 1 for each policy found in AutoProp, HabiProp or
    ' CommProp, and NULL through the LEFT JOIN otherwise, so NbProp > 0 only tests whether such a
    ' row exists. NbSin is a true count of Sinistres rows but is likewise only compared with 0.
    ' The Financiers row is joined on FKFinancier when FKMode is 1 and on PaymentMethod for any
    ' other mode; F_ShortCode falls back to '' when neither finds a row.
    AddToDictio("SP_V_DetailsPolicesAvecCouleurs", RoutineToAdd)

    ' The count is 0 both when CommProp is missing and when it exists without NbAnneeAffaire; in
    ' the first case DROP TABLE IF EXISTS does nothing. In the second case the old table and all
    ' its rows are removed, so the full definition on the next call can be created. Once
    ' NbAnneeAffaire exists, later runs keep the table and its data.
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM information_schema.columns WHERE table_schema = DATABASE() AND table_name = 'CommProp' AND column_name = 'NbAnneeAffaire';") = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("DROP TABLE IF EXISTS CommProp")
    End If
    ' The definition includes NbAnneeAffaire, so a table built from it passes the check above on
    ' every later run. Column defaults such as Province 'QC', Terme '12', EvrorenRef 'non traité'
    ' and DatePrel '1753-01-01' fill rows that are inserted without those columns.
    G_DBConnection.CreateTableWhitSql("CommProp", "CREATE TABLE `CommProp` ( `PKCommProp` int(32) NOT NULL AUTO_INCREMENT, `FKFicheClient` int(32) DEFAULT NULL COMMENT 'NUm Fiche Client', `FKCabinet` int(32) DEFAULT NULL COMMENT 'FK cabinet', `FKSucc` int(32) DEFAULT NULL COMMENT 'FK Succ', `FKModule` int(32) DEFAULT NULL COMMENT 'FK Module', `FKLangue` int(32) DEFAULT NULL COMMENT 'FK langue de la face', `NoClient` int(32) DEFAULT NULL COMMENT 'vide', `NoPolice` int(32) DEFAULT NULL COMMENT 'No Police', `Prod` int(11) DEFAULT NULL COMMENT 'Producteur', `FKCieDetail` int(32) DEFAULT NULL COMMENT 'FK assureur', `Cie` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Nom de la cie assureur', `Polid` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Numeros contract de la Police', `Nv` smallint(6) DEFAULT '0', `Rn` smallint(6) DEFAULT '0', `Remplace` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Vide', `EvrorenRef` varchar(10) COLLATE utf8_unicode_ci DEFAULT 'non traité' COMMENT '??', `AssNom` varchar(400) COLLATE utf8_unicode_ci DEFAULT NULL, `Rue` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Rue Assurer', `App` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'App Assurer', `Ville` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Ville Assurer', `Province` varchar(20) COLLATE utf8_unicode_ci DEFAULT 'QC' COMMENT 'Province Assurer', `CPostal` varchar(9) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'CPOstal Assurer', `TelR` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'residence', `TelT` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'bureau', `Fax` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'fax/cell/pgt', `Cellulaire` varchar(30) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'vide', `Internet` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL, `AgtCode` varchar(250) COLLATE utf8_unicode_ci DEFAULT ' -' COMMENT 'vide', `AgenceNom` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Nom Succurcale', `SuccRue` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL, `SuccVille` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL, `SuccTelFax` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Telephones Succurcale', `SuccWeb` varchar(30) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'site web de la succursale', `FA` smallint(6) DEFAULT NULL COMMENT 'Facturation Agence', `FD` smallint(6) DEFAULT NULL COMMENT 'Facturation Direct', `PP` smallint(6) DEFAULT NULL COMMENT 'Paiment pre autoriser?', `CC` smallint(6) DEFAULT NULL COMMENT 'Carte Credit', `CN` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT '# carte de credit', `AP` smallint(6) DEFAULT NULL COMMENT 'Autre paiment', `APDesc` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'autre paiement description', `DatePrel` date DEFAULT '1753-01-01' COMMENT 'Date de prelevement pour paiment pres authoriser', `DateMAJ` datetime DEFAULT NULL COMMENT 'Date de la derniere mise a jour', `DateEff` date DEFAULT NULL COMMENT 'Date Eff', `DateEch` date DEFAULT NULL COMMENT 'DAte Echeance', `Terme` varchar(2) COLLATE utf8_unicode_ci DEFAULT '12' COMMENT '??', `OldAssCie` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Assureur Anterieur', `OldPolid` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Assureur Anterieur- vielle police ID', `OldDteEch` date DEFAULT NULL COMMENT 'Assureur Anterieur- vielle date Echeance', `DateSign` date DEFAULT NULL COMMENT 'date de signature', `DteProp` date DEFAULT NULL COMMENT 'Autre assurance - date ....', `TotPrm` decimal(12,2) DEFAULT '0.00' COMMENT 'vide', `TotPrmFacture` decimal(12,2) DEFAULT '0.00', `NonPaym` varchar(1) COLLATE utf8_unicode_ci DEFAULT '' COMMENT 'vide', `DateEffPolice` date DEFAULT NULL COMMENT 'Date effective police', `DlDate` date DEFAULT NULL COMMENT 'vide', `DlSequence` int(11) DEFAULT NULL COMMENT 'Sequence', `actif` varchar(1) COLLATE utf8_unicode_ci DEFAULT NULL, `DlRmk` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'vide', `MajLog` varchar(240) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Information pour le log', `DateAssDepuis` date DEFAULT NULL COMMENT 'Assurer depui', `TextRmk` mediumtext COLLATE utf8_unicode_ci COMMENT 'Remarque', `Recette` int(8) DEFAULT NULL, `FKRepresentant` int(11) DEFAULT NULL, `FKFormCDPSF` int(11) DEFAULT NULL, `AMF` int(5) DEFAULT NULL, `CDPSF` int(5) DEFAULT NULL, `NbAnneeAffaire` int(3) DEFAULT NULL, `NbAnneeSansSin` int(2) DEFAULT NULL, `NbRepresentant` int(2) DEFAULT NULL, `LimParSin` int(7) DEFAULT NULL, `LimParYear` int(7) DEFAULT NULL, `Franchise` int(5) DEFAULT NULL, `FranchApp` int(5) DEFAULT NULL, `Flex` int(2) DEFAULT NULL, `Prime` decimal(7,2) DEFAULT NULL, `PrimeAnnuel` decimal(7,2) DEFAULT NULL, `UpdateDate` datetime DEFAULT '1900-01-01 00:00:00', `FkDownload` int(11) DEFAULT NULL COMMENT 'Pk du download qui a generer la face', `DlRmkCode` varchar(3) COLLATE utf8_unicode_ci DEFAULT '' COMMENT 'Code de DlRmk pour afficher dans le bas des faces', `DlRmkFR` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Affichage Francais', `DlRmkEN` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL COMMENT 'Affichage Anglais', `CreatedBy` int(11) DEFAULT NULL, PRIMARY KEY (`PKCommProp`), KEY `NoClient` (`NoClient`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

    ' AUTO_INCREMENT=4 makes MySQL hand out 4 as the first generated key of a table created by
    ' this statement. The three rows seeded below for the Octave database then get keys 4, 5 and 6
    ' rather than 1 to 3.
    G_DBConnection.CreateTableWhitSql("CommRepresentant", "CREATE TABLE `CommRepresentant` (`PKCommRepresentant` int(11) NOT NULL AUTO_INCREMENT, `DescFR` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL, `DescEN` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL, PRIMARY KEY (`PKCommRepresentant`)) ENGINE=InnoDB AUTO_INCREMENT=4 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
    ' FKFicheClient, NoPolice and DlSequence are column names that CommProp also carries, and
    ' Pourcentage is int(3). This method never seeds the table; if this statement creates it, its
    ' key counter begins at 13.
    G_DBConnection.CreateTableWhitSql("CommClasseRisque", "CREATE TABLE `CommClasseRisque` (`PKCommClasseRisque` int(11) NOT NULL AUTO_INCREMENT, `FKFicheClient` int(11) DEFAULT NULL, `NoPolice` int(11) DEFAULT NULL, `DlSequence` int(11) DEFAULT NULL, `FKCommClasseRisqueType` int(11) DEFAULT NULL, `Pourcentage` int(3) DEFAULT NULL, PRIMARY KEY (`PKCommClasseRisque`)) ENGINE=InnoDB AUTO_INCREMENT=13 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
    ' With AUTO_INCREMENT=7, the six types seeded below receive keys 7 to 12 on a newly created
    ' table, while their CustomOrder runs from 0 to 5. Ordering by CustomOrder and reading the
    ' keys therefore give different numbers for the same row. ShowDefault defaults to 0 and Actif
    ' to 1.
    G_DBConnection.CreateTableWhitSql("CommClasseRisqueType", "CREATE TABLE `CommClasseRisqueType` (`PKCommClasseRisqueType` int(11) NOT NULL AUTO_INCREMENT, `DescFR` varchar(1000) COLLATE utf8_unicode_ci DEFAULT NULL, `DescEN` varchar(1000) COLLATE utf8_unicode_ci DEFAULT NULL, `ChampFusion` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL, `CustomOrder` int(5) DEFAULT NULL, `ShowDefault` tinyint(1) DEFAULT '0', `Actif` tinyint(1) DEFAULT '1', PRIMARY KEY (`PKCommClasseRisqueType`)) ENGINE=InnoDB AUTO_INCREMENT=7 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

    ' Seeding happens only when the CurrentDBName setting equals Octave and CommClasseRisqueType
    ' has no rows. The contents of CommRepresentant are not checked. If its rows remain while the
    ' type table has been emptied, a later run adds the three representant rows a second time.
    If g_Settings("CurrentDBName") = "Octave" AndAlso G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM CommClasseRisqueType;") = 0 Then
      ' One string carries nine INSERT statements separated by semicolons. The first six add
      ' CommClasseRisqueType rows with CustomOrder '0' to '5', ShowDefault and Actif '1', and a
      ' ChampFusion value enclosed in @ signs; only the first of them has an English description.
      ' The last three add CommRepresentant rows with DescEN NULL. The numbers are written as
      ' quoted strings, and MySQL converts them for the int and tinyint columns.
      G_DBConnection.ExecuteNonQueryDistant("insert into `CommClasseRisqueType` (`DescFR`, `DescEN`, `ChampFusion`, `CustomOrder`, `ShowDefault`, `Actif`) values('Assurances de personnes/ Plan de bourse étude','Person insurance/ Student plan','@personneEtude@','0','1','1');insert into `CommClasseRisqueType` (`DescFR`, `DescEN`, `ChampFusion`, `CustomOrder`, `ShowDefault`, `Actif`) values('Assurances collectives / Maladie / Accidents',NULL,'@AssuColMalAcc@','1','1','1');insert into `CommClasseRisqueType` (`DescFR`, `DescEN`, `ChampFusion`, `CustomOrder`, `ShowDefault`, `Actif`) values('Fonds distincts',NULL,'@FondDist@','2','1','1');insert into `CommClasseRisqueType` (`DescFR`, `DescEN`, `ChampFusion`, `CustomOrder`, `ShowDefault`, `Actif`) values('Épargne collective (fonds mutuels)',NULL,'@EpargneColl@','3','1','1');insert into `CommClasseRisqueType` (`DescFR`, `DescEN`, `ChampFusion`, `CustomOrder`, `ShowDefault`, `Actif`) values('Planificateur financier',NULL,'@PlanFinancier@','4','1','1');insert into `CommClasseRisqueType` (`DescFR`, `DescEN`, `ChampFusion`, `CustomOrder`, `ShowDefault`, `Actif`) values('Assurance de dommages',NULL,'@AssuDom@','5','1','1');insert into `CommRepresentant` (`DescFR`, `DescEN`) values('Cabinet',NULL);insert into `CommRepresentant` (`DescFR`, `DescEN`) values('Société autonome',NULL);insert into `CommRepresentant` (`DescFR`, `DescEN`) values('Représentant autonome',NULL);")
    End If

    ' AFTER names DistributionFinanceAutomatiqueCommeVieuxEvroren, so MySQL rejects this ALTER
    ' unless that column already exists in Cabinets. The new flag is nullable with a default of 0,
    ' so existing cabinet rows read 0 once it is added.
    G_DBConnection.AddColumnToTable("Cabinets", "TaxChanged", "ALTER TABLE `Cabinets` ADD COLUMN `TaxChanged` TINYINT(1) DEFAULT 0 NULL AFTER `DistributionFinanceAutomatiqueCommeVieuxEvroren`;", True, "DATABASE()")

    ''''add rm + SP_V_FactureInfo
    RoutineToAdd = New mEvroren.Routine
    ' RoutineToAdd was set to a new Routine just above, so the fields set from here start from
    ' that object's defaults and carry no value over from the policy procedure.
    RoutineToAdd.RoutineType = e_RoutineType.StoredProc
    RoutineToAdd.ChangeTab = False
    ' This procedure has no client parameter, so every filter comes through pWhere. The default
    ' field list mixes SUM and GROUP_CONCAT with plain columns. The number of rows returned, and
    ' what each aggregate covers, are therefore set by the GROUP BY the caller passes in pGroup,
    ' which is spliced after pWhere and before pOrder with no keyword added.
    RoutineToAdd.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
    ' The doubled VB quotes make pChampsDefault a double-quoted SQL string, so its many
    ' single-quoted literals (' $', ' / ', 'Police No:') need no escaping. pRequete is
    ' single-quoted, so a single quote added to the FROM block would end it. Money columns pass
    ' through FORMAT(x,2): a Montant sum of -1234.5 gives FA_MontantCredit '-1,234.50 $' and an
    ' empty FA_MontantDebit, while FA_Montant and FA_Acompte skip FORMAT and show the raw sum. For
    ' the TaxeMontan, Taxable, HonTotal and FDMontant sums, the Credit and Dedit columns test < 0
    ' and > 0, so a zero sum leaves both empty, whereas a zero Montant sum counts as debit.
    RoutineToAdd.RoutineDefinition = "BEGIN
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
  TRIM(CONCAT(IFNULL(`Factures`.`Ville`,''),',',IFNULL(`Factures`.`Province`,''))) AS `FA_VilleProv`,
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
    ' Reference joins 'C', FkFicheClient, 'P' and PKPolice, so client 42 and police 7 give
    ' 'C42P7'. CodeBank_Cli pads the client number with zeros to five characters, 42 giving
    ' '00042', and CodeBank_SucCli puts the branch Code in front. LPAD also cuts longer values to
    ' five characters, so 123456 gives '12345'. LstMode is matched on TypePol equal to either
    ' CodeFR or PKMode. Insurer names list the master policy first because GROUP_CONCAT orders on
    ' IsMaster DESC. FA_Taxable is blank when the taxable sum equals the Montant sum.
    AddToDictio("SP_V_FactureInfo", RoutineToAdd)
  End Sub

End Module
