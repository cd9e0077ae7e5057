Partial Module Changement_1_19
    ''' <summary>
    ''' Applies one batch of schema and data changes: column and index additions, column
    ''' redefinitions, a table creation, seeded rows, report text replacements through
    ''' UpdateRapportTable.UpdateTable, and stored procedure definitions handed to AddToDictio. The
    ''' calls run strictly in written order with no Try block, so if any call throws, nothing after
    ''' it in this method runs. Seed inserts sit behind a COUNT check, so a rerun adds no duplicate
    ''' rows. The plain UPDATE statements rewrite their rows on every run. The Modules and Factures
    ''' columns added here are the ones that SP_V_FactureInfo and SP_V_FicheClientDetail read.
    ''' </summary>
    Private Sub ChangementIxmelix_1_19_20()

        'SADZ_9304
        G_DBConnection.AddIndexToTable("Downloads", "NoPolice", "NoPolice")
        ' Adds a nullable FollowMe text column of up to 11 characters to B2B2CPoste, and existing
        ' rows get NULL. Every column addition here uses the same call shape: table, column name,
        ' complete DDL, True, and the text DATABASE(), which is passed as SQL text rather than as
        ' a resolved schema name. When one ALTER adds several columns, as for Modules and Factures
        ' below, only the first new column is named in the second argument, so that name stands
        ' for the whole group.
        G_DBConnection.AddColumnToTable("B2B2CPoste", "FollowMe", "ALTER TABLE `B2B2CPoste` ADD COLUMN `FollowMe` VARCHAR(11) NULL", True, "DATABASE()")

        ' Replaces the select list of the AppelNonPlace report. NomEmployer uses E's trimmed first
        ' and last name. Only when that trims to an empty string does it fall back to E2's name
        ' with (N/A) appended, so a row whose E names are both NULL and whose E2 names are A and B
        ' shows 'A B(N/A)'. TypeDappel is Sortant when Calling equals CalledExtension or Called,
        ' and Entrant otherwise. Numereau then takes the other party: Called for Sortant and
        ' Calling for Entrant. CallerID is blanked only when Calling equals CalledExtension.
        UpdateRapportTable.UpdateTable("AppelNonPlace", "DISTINCT IF(TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) <> '',   
	TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))),    
	TRIM(CONCAT(TRIM(IFNULL(E2.`Prenom`,'')),' ',TRIM(IFNULL(E2.`Nom`,'')),'(N/A)'))) AS NomEmployer,     
CAST(B2.`StartTime` AS CHAR CHARACTER SET utf8) AS StartTime,     
CAST(B2.`EndTime` AS CHAR CHARACTER SET utf8) AS EndTime,    
B2.`UniqueID`,     
IF(B2.Calling = B2.CalledExtension OR Calling = Called, 'Sortant', 'Entrant') AS TypeDappel,     
IF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau,     
IF(Calling = B2.CalledExtension, '',CallerID) AS CallerID,    
B2.FKFicheClient,    
B2.FKPolice,    
TRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,'')),' ',TRIM(IFNULL(ET.`Nom`,'')))) AS NomEmployerTransfere,    
B2.Raison,   
B2.Duration,   
B2.`PKB2B2C`, 
B2.CalledExtension", UpdateRapportCol.SelectColumns)

        ' Select list of the AppelPlace report, drawn mostly from the FSP alias. Desc is
        ' backquoted because DESC is a reserved word in MySQL and would otherwise fail to parse.
        ' PKB2B2C and CalledExtension carry no table prefix, so each must exist in exactly one
        ' table of the report's FROM part, or MySQL rejects the query as ambiguous; joining
        ' another table that has either column breaks this list. There is no DISTINCT here, unlike
        ' the AppelNonPlace and PlacementAppel lists, so duplicate rows produced by joins are
        ' kept.
        UpdateRapportTable.UpdateTable("AppelPlace", "FSP.PKFile, 
FSP.FKFicheClient, 
FSP.FKPolice, 
FSP.FileName, 
FSP.Created, 
FSP.B2B2CUniqueId, 
FSP.`Desc`, 
PKB2B2C, 
CalledExtension", UpdateRapportCol.SelectColumns)

        ' PlacementAppel receives a select list identical, character for character, to the one
        ' given to AppelNonPlace above, so the two reports match only while both strings are
        ' edited together. DISTINCT applies to the whole row. Two calls that differ only in Raison
        ' or Duration stay separate rows, while exact duplicates produced by the joins behind E,
        ' E2 or ET collapse into one. StartTime and EndTime are cast to utf8 text before DISTINCT
        ' compares them, so rows compare on the text form of the times.
        UpdateRapportTable.UpdateTable("PlacementAppel", "DISTINCT IF(TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) <> '',   
	TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))),    
	TRIM(CONCAT(TRIM(IFNULL(E2.`Prenom`,'')),' ',TRIM(IFNULL(E2.`Nom`,'')),'(N/A)'))) AS NomEmployer,     
CAST(B2.`StartTime` AS CHAR CHARACTER SET utf8) AS StartTime,     
CAST(B2.`EndTime` AS CHAR CHARACTER SET utf8) AS EndTime,    
B2.`UniqueID`,     
IF(B2.Calling = B2.CalledExtension OR Calling = Called, 'Sortant', 'Entrant') AS TypeDappel,     
IF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau,     
IF(Calling = B2.CalledExtension, '',CallerID) AS CallerID,    
B2.FKFicheClient,    
B2.FKPolice,    
TRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,'')),' ',TRIM(IFNULL(ET.`Nom`,'')))) AS NomEmployerTransfere,    
B2.Raison,   
B2.Duration,   
B2.`PKB2B2C`, 
B2.CalledExtension", UpdateRapportCol.SelectColumns)

        ' Select list for ListB2B2CMalTransfere. MIN(B.StartTime) makes the query an aggregate:
        ' DateInserted is the earliest start time among the rows of each group, so a file linked
        ' to calls starting at 09:10 and 09:02 reports 09:02. The FSP columns and CalledExtension
        ' are not aggregated, so each is taken from one row of its group. With no GROUP BY at all,
        ' MySQL either folds the whole result into one row or, under ONLY_FULL_GROUP_BY, rejects
        ' the query.
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "FSP.`PKFile`, 
FSP.`FileName`,  
FSP.`FKFicheClient`,  
FSP.`FKPolice`,  
MIN(B.StartTime) AS DateInserted,  
FSP.B2B2CUniqueId, 
B.CalledExtension", UpdateRapportCol.SelectColumns)

        'SADZ-8454
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Client_Changer-ProducteurTaux", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Client_Changer-ProducteurTaux` TINYINT(1) DEFAULT 0 NULL AFTER `D_Client_Changer-Producteur`;", True, "DATABASE()")
        ' Adds code 4 to group TypeBoeckhs of the schema-qualified CodeNonCSIO table only when no
        ' row with that group and code exists, so running this change again leaves one row rather
        ' than two. The test compares the count with zero and looks only at Groupe and Code, so an
        ' existing row with other descriptions still blocks the insert. Both the check and the
        ' insert name the schema explicitly, so they reach the same table whichever database the
        ' connection is using.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.`CodeNonCSIO` WHERE `Groupe` ='TypeBoeckhs' AND `Code` = '4'", 1) = 0 Then
            ' Both description columns receive the same short label, and the flag columns are NULL
            ' except the text column that marks the translation for checking. UpdateDate is a
            ' fixed literal instead of NOW(), so every database that runs this step stores the
            ' identical timestamp.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('TypeBoeckhs','4','CVA','CVA',NULL,NULL,NULL,'A vérifier',NULL,'2021-03-01 14:01:15');")
        End If
        ' Sets DebitCredit to -1 on every row whose code is ACP or E and whose subcode is EM or
        ' TD. The two IN lists combine as a cross product, so four pairs are touched: ACP/EM,
        ' ACP/TD, E/EM and E/TD, while a row with code E and subcode XX is left alone. The value
        ' is a constant, so repeating the statement changes nothing, but it has no guard, so a
        ' manual edit to those rows is overwritten each time this method runs.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `LstCodeSousCodes` SET  DebitCredit=-1 WHERE CODE IN ('ACP','E') AND SousCode IN ('EM','TD');")

        'SADZ-9304
        G_DBConnection.AddColumnToTable("Modules", "Nom", "ALTER TABLE `Modules`    
	ADD COLUMN `Nom` VARCHAR(200) NULL AFTER `Actif`, 
	ADD COLUMN `Rue` VARCHAR(200) NULL AFTER `Nom`, 
	ADD COLUMN `Ville` VARCHAR(200) NULL AFTER `Rue`, 
	ADD COLUMN `CPostal` VARCHAR(15) NULL AFTER `Ville`, 
	ADD COLUMN `Province` VARCHAR(50) NULL AFTER `CPostal`, 
	ADD COLUMN `Contact` VARCHAR(200) NULL AFTER `Province`, 
	ADD COLUMN `Courriel` VARCHAR(200) NULL AFTER `Contact`, 
	ADD COLUMN `Telephone` VARCHAR(100) NULL AFTER `Courriel`, 
	ADD COLUMN `Commentaire` VARCHAR(500) NULL AFTER `Telephone`;", True, "DATABASE()")
        ' Redefines Modules.CodeModule as a nullable VARCHAR(10) in utf8 with utf8_unicode_ci.
        ' CHANGE repeats the same name, so only the definition changes. The bare type is passed
        ' separately from the full statement, and the final argument is False, whereas the column
        ' additions pass True. If existing values are longer than ten characters, MySQL in strict
        ' mode refuses the ALTER; outside strict mode it truncates them, so an eleven-character
        ' code keeps its first ten.
        G_DBConnection.AlterColumnToTable("Modules", "CodeModule", "VARCHAR (10)", "ALTER TABLE `Modules` CHANGE `CodeModule` `CodeModule` VARCHAR (10) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)


        ' Registers the invoice procedure. pWhere and pOrder carry an invoice number and a client
        ' key, not clauses: both filter the fee lookup and are bound to the two ? placeholders
        ' through EXECUTE USING, while pGroup is appended raw. TexteFrais always holds exactly one
        ' row, with empty strings when no fee matches, and the JOIN without ON attaches that row
        ' to every result row. Amounts are grossed up before the discount: a 90.00 total with
        ' RabaisPourcent 10 shows 100.00 $ and a discount of -10.00 $. The temporary table is
        ' dropped before it is built and again after the execute.
        AddToDictio("SP_V_FactureInfo", New Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc,
                   .RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)",
                   .RoutineDefinition = "BEGIN   
  DECLARE pRequete TEXT; 
  DECLARE pChampsDefault TEXT; 
   
   DROP TEMPORARY TABLE IF EXISTS `TexteFrais`; 
  CREATE TEMPORARY TABLE TexteFrais( 
  FraisCompletFR VARCHAR(400), 
  FraisCompletEN VARCHAR(400) 
  ) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci; 
   
  INSERT INTO TexteFrais( 
  SELECT IFNULL(GROUP_CONCAT(DISTINCT FD.`DescFR`),'') AS str_FraisComplet_FR, 
  IFNULL(GROUP_CONCAT(DISTINCT FD.`DescEN`),'') AS str_FraisComplet_EN 
  FROM Frais AS F 
  JOIN Operation AS O 
    ON O.`PkOperation` = F.`FKOper` 
    AND O.`NoFacture` = pWhere 
    AND O.FKClient = pOrder 
  JOIN FraisDivers AS FD 
    ON FD.`PKFraisDivers` = F.`FKTypeFrais`); 
   
  SET pChampsDefault = ""`Factures`.`PKFacture`              AS `FA_PKFacture`,   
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
  IFNULL(MD.Nom,'')		AS MD_Nom, 
  IFNULL(MD.Contact,'')		AS MD_Contact, 
  IFNULL(MD.Rue,'')		AS MD_Rue, 
  IFNULL(MD.Ville,'')		AS MD_Ville, 
  IFNULL(MD.Province,'')	AS MD_Province, 
  CONCAT(IFNULL(MD.Ville,''),' (',IFNULL(MD.Province,''),')')		AS MD_VilleProv, 
  IFNULL(MD.CPostal,'')		AS MD_CPostal, 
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
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` + Factures.MontantNonComish),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`,   
  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`,   
  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`,   
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'%')) AS `RabaisText_FR`,   
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'%')) AS `RabaisText_EN`,     
  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisCredit`,   
  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisDebit`,     
  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`,   
  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`,   
  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`,   
  GROUP_CONCAT(DISTINCT CONCAT(ROUND(`Factures`.`TaxeTaux`,2),' %') SEPARATOR ' / ') AS `FA_TaxeTaux`,   
  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`,   
  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`,   
  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`,   
  IF(Factures.SoldeAnterieur IS NULL, '', CONCAT(Factures.SoldeAnterieur, ' $')) AS SoldeAnterieur,   
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`,   
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalAnterieur`,     
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`,   
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompteAnterieur`,   
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`-ifnull(MontantComiProdNonCollecter,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalSansComProd`,   
  if(SUM(`Factures`.`MontantComiProdNonCollecter`)< 0,CAST(CONCAT(FORMAT( SUM(`Factures`.`MontantComiProdNonCollecter`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantComiProdNonCollecterCredit`,   
  if(SUM(`Factures`.`MontantComiProdNonCollecter`)>=0,CAST(CONCAT(FORMAT(-SUM(`Factures`.`MontantComiProdNonCollecter`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantComiProdNonCollecterDedit`,   
  CAST(CONCAT(FORMAT(`Factures`.`TauxComiProd`,2),' %') AS CHAR CHARSET utf8) AS `FA_TauxComiProd`,   
  'Commission' AS `FA_TxtComiProd`,   
  SUM(`Factures`.`Total`) AS `FA_TotalDec`,   
  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`,   
  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`,   
  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`,   
  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`)-(`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_NonTaxableTotal`,   
  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`,   
  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`,   
  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`,   
  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`,   
  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`,   
  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`,   
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`,   
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`,   
  CAST(CONCAT((`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`,   
  CAST(CONCAT((`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`,   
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
  TRIM(Factures.RemarqueFact)		        AS `FA_RemarqueFact`,   
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40,    
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')))),   
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme,    
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme,    
  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`,   
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`,   
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`,   
  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`,   
  ''                                  AS `Logo_Facture`,   
  ''                                  AS `Logo2_Facture`,   
  ''                                  AS `SimplePIN`,   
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
  C.SoldeAnterieurEN AS SoldeAnterieurTexte_EN,   
  C.SoldeAnterieurFR AS SoldeAnterieurTexte_FR,   
  C.NouveauSoldeEN AS NouveauSoldeTexte_EN,   
  C.NouveauSoldeFR AS NouveauSoldeTexte_FR,   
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
  'down payment' AS str_Acompte_EN,   
  'Code Bancaire' AS str_CodeBank_FR,   
  'Bank Code' AS str_CodeBank_EN, 
  TF.FraisCompletFR AS Str_FraisList_FR, 
  TF.FraisCompletEN AS Str_FraisList_EN,   
  `Prm1`.`DescFR`          AS `Prm1Desc_FR`,   
  `Prm1`.`DescEN`          AS `Prm1Desc_EN`,   
  `Prm2`.`DescFR`          AS `Prm2Desc_FR`,   
  `Prm2`.`DescEN`          AS `Prm2Desc_EN`"";   
     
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
        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur 
        LEFT JOIN `PromoteurPolice` `Prm1`   
               ON `Pol`.`FKPromoteurPolice1` = `Prm1`.`PKPromoteurPolice`   
        LEFT JOIN `PromoteurPolice` `Prm2`   
               ON `Pol`.`FKPromoteurPolice2` = `Prm2`.`PKPromoteurPolice`   
        JOIN TexteFrais AS TF 
        WHERE NoFacture = '; 
  IF TRIM(pChamps) = """" THEN  
	SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ? AND Factures.FKFicheClient = ? ',pGroup); 
  ELSE  
	SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ? AND Factures.FKFicheClient = ? ',pGroup); 
  END IF; 
  SET @pNoFacture = pWhere; 
  SET @pFKFicheClient = pOrder; 
  PREPARE stmt FROM @pRequete; 
  EXECUTE stmt USING @pNoFacture, @pFKFicheClient; 
  DROP TEMPORARY TABLE IF EXISTS `TexteFrais`; 
END"}) 'COMPLETE

        ' Chooses the automatic scan-import suppression flag by database. The configured current
        ' database name is upper-cased before the comparison, so smb, Smb and SMB all take the
        ' first branch and get 0; any other name gets 1. Neither UPDATE has a WHERE clause, so
        ' each run overwrites the flag on every row of EmployesPreference, including preferences
        ' changed by a user since the previous run.
        If g_Settings("CurrentDBName").ToUpper = "SMB" Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE `EmployesPreference` SET  SuppressionImportationAutomatiqueScan=0;")
        Else
            G_DBConnection.ExecuteNonQueryDistant("UPDATE `EmployesPreference` SET  SuppressionImportationAutomatiqueScan=1;")
        End If

        ' Registers the policy detail procedure. Unlike in SP_V_FactureInfo, pWhere, pGroup and
        ' pOrder are appended raw in that order after the FROM text, so each must be a complete
        ' clause with its keyword, such as WHERE P.PKPolice = 5, or empty; a pChamps that trims to
        ' empty selects the default column list. CPM holds the highest DLSequence per client and
        ' policy, and CP joins only at that sequence, so with sequences 1, 2 and 3 only the row
        ' for 3 appears. P_PrimeTotHonoraireTaxe is 1000 + 50 + 90 = 1140, and any NULL term makes
        ' it NULL.
        AddToDictio("SP_V_DetailsPolicesRapport", New Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc,
                   .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)",
                   .RoutineDefinition = "BEGIN   
	DECLARE pRequete TEXT;   
	DECLARE pChampsDefault TEXT;   
SET pChampsDefault =""  `P`.`PKPolice`           AS `P_PKPolice`,   
  `P`.`PoliceNum`          AS `P_PoliceNum`,   
  `P`.`FKCabinet`          AS `P_FKCabinet`,   
  `P`.`FKSuccursales`      AS `P_FKSuccursales`,   
  `P`.`FKStatusPolice`     AS `P_FKStatusPolice`,   
  `P`.`FKFicheClient`      AS `P_FKFicheClient`,   
  `P`.`FKClasse`           AS `P_FKClasse`,   
  `P`.`FKGenre`            AS `P_FKGenre`,   
  `P`.`FKModule`           AS `P_FKModule`,   
  `P`.`FKClient`           AS `P_FKClient`,   
  `P`.`FKAssure`           AS `P_FKAssure`,   
  `P`.`FKEmployer`         AS `P_FKEmployer`,   
  `P`.`FKCie`              AS `P_FKCie`,   
  `P`.`DateEffective`      AS `P_DateEffective`,   
  DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`,   
  CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`,   
  `MoisTexte`(   
`P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`,   
  YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`,   
  `DateDlk`(   
`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`,   
  `DateDlk`(   
`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`,   
  `P`.`DateEcheance`       AS `P_DateEcheance`,   
  `DateDlk`(   
`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`,   
  `DateDlk`(   
`P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`,   
  `P`.`DateCreation`       AS `P_DateCreation`,   
  `P`.`FKMode`             AS `P_FKMode`,   
  `P`.`Montant`            AS `P_Montant`,   
  `P`.`PrimeTotal`         AS `P_PrimeTotal`,   
  `P`.`NonTaxable`         AS `P_NonTaxable`,   
  `P`.`PrimeAnnuel`        AS `P_PrimeAnnuel`,   
  `P`.`Solde`              AS `P_Solde`,   
  `P`.`Taxe`               AS `P_Taxe`,   
  `P`.`TaxeTaux`           AS `P_TaxeTaux`,   
  `P`.`Honoraire`          AS `P_Honoraire`,   
  `P`.`CommissionPourcent` AS `P_CommissionPourcent`,   
  `P`.`CommissionMontant`  AS `P_CommissionMontant`,   
  `P`.`Notes`              AS `P_Notes`,   
  `P`.`Groupe`             AS `P_Groupe`,   
  `P`.`NoPolice`           AS `P_NoPolice`,   
  `P`.`SoldeTax`           AS `P_SoldeTax`,   
  `P`.`SoldeHon`           AS `P_SoldeHon`,   
  `P`.`SoldePrime`         AS `P_SoldePrime`,   
  `P`.`SoldeNonTax`        AS `P_SoldeNonTax`,   
  (`P`.`PrimeTotal` + `P`.`Honoraire`) AS `P_PrimeTotHonoraire`,   
  ((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`) AS `P_PrimeTotHonoraireTaxe`,   
  (`P`.`PrimeTotal` - `P`.`NonTaxable`) AS `P_Taxable`,   
  `SP`.`NomCourtFR`        AS `SP_NomCourtFR`,   
  `SP`.`NomCourtEN`        AS `SP_NomCourtEN`,   
  `SP`.`NomLongFR`         AS `SP_NomLongFR`,   
  `SP`.`NomLongEN`         AS `SP_NomLongEN`,   
  `SP`.`Code`              AS `SP_Code`,   
  `CL`.`Classe`            AS `CL_Classe`,   
  `CL`.`DescCourtFR`       AS `CL_DescCourtFR`,   
  `CL`.`DescCourtEN`       AS `CL_DescCourtEN`,   
  `CL`.`DescLongFR`        AS `CL_DescLongFR`,   
  `CL`.`DescLongEN`        AS `CL_DescLongEN`,   
  `CI`.`PKCieDetail`       AS `CI_PKCieDetail`,   
  `CI`.`NomCourtFR`        AS `CI_NomCourtFR`,   
  `CI`.`NomCourtEN`        AS `CI_NomCourtEN`,   
  `CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,   
  `CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,   
  `CI`.`NomLongFR`         AS `CI_NomLongFR`,   
  `Cie`.`Fax`              AS `Cie_Fax`,   
  `Cie`.`Rue`              AS `Cie_Rue`,   
  `Cie`.`Ville`            AS `Cie_Ville`,   
  `CI`.`CodeAgent`         AS `CI_CodeAgent`,   
  `G`.`DescCourtFR`        AS `G_DescCourtFR`,   
  `G`.`DescCourtEN`        AS `G_DescCourtEN`,   
  `G`.`DescLongFR`         AS `G_DescLongFR`,   
  `G`.`DescLongEN`         AS `G_DescLongEN`,   
  `M`.`TextFR`             AS `M_TextFR`,   
  `M`.`TextEN`             AS `M_TextEN`,   
  `M`.`CodeFR`             AS `M_CodeFR`,   
  `M`.`CodeEN`             AS `M_CodeEN`,   
  `C`.`PKClient`           AS `C_PKClient`,   
  `C`.`FKFicheClient`      AS `C_FKFicheClient`,   
  `C`.`FKRelIndividu`      AS `C_FKRelIndividu`,   
  `C`.`Nom`                AS `C_Nom`,   
  `C`.`Prenom`             AS `C_Prenom`,   
  CAST(CONCAT(`C`.`Prenom`,_utf8' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`,   
  `C`.`Telephone`          AS `C_Telephone`,   
  `C`.`Sexe`               AS `C_Sexe`,   
  `C`.`PermisConduire`     AS `C_PermisConduire`,   
  `C`.`DateNaissance`      AS `C_DateNaissance`,   
  `C`.`Occupation`         AS `C_Occupation`,   
  `C`.`Employeur`          AS `C_Employeur`,   
  `C`.`Adresse`            AS `C_Adresse`,   
  `C`.`Ville`              AS `C_Ville`,   
  `C`.`CodePostal`         AS `C_CodePostal`,   
  `C`.`Courriel`           AS `C_Courriel`,   
  `C`.`Antecedents`        AS `C_Antecedents`,   
  `C`.`AntecedentsNote`    AS `C_AntecedentsNote`,   
  `C`.`Contrat`            AS `C_Contrat`,   
  `C`.`ContratNote`        AS `C_ContratNote`,   
  `C`.`Annule`             AS `C_Annule`,   
  `C`.`AnnuleNote`         AS `C_AnnuleNote`,   
  `C`.`Consentement`       AS `C_Consentement`,   
  `C`.`ConsentementNote`   AS `C_ConsentementNote`,   
  `C`.`AttDe`              AS `C_AttDe`,   
  `A`.`PKClient`           AS `A_PKClient`,   
  `A`.`FKFicheClient`      AS `A_FKFicheClient`,   
  `A`.`FKRelIndividu`      AS `A_FKRelIndividu`,   
  `A`.`CodeSalut`          AS `A_CodeSalut`,   
  `A`.`CodeStatut`         AS `A_CodeStatut`,   
  `A`.`Nom`                AS `A_Nom`,   
  `A`.`Prenom`             AS `A_Prenom`,   
  CAST(CONCAT(`A`.`Prenom`,_utf8' ',`A`.`Nom`) AS CHAR CHARSET utf8) AS `A_NomComplet`,   
  `A`.`TelCell`            AS `A_TelCell`,   
  `A`.`TelTrav`            AS `A_TelTrav`,   
  `A`.`Telephone`          AS `A_Telephone`,   
  `A`.`Sexe`               AS `A_Sexe`,   
  `A`.`PermisConduire`     AS `A_PermisConduire`,   
  `A`.`DateNaissance`      AS `A_DateNaissance`,   
  `A`.`Occupation`         AS `A_Occupation`,   
  `A`.`Employeur`          AS `A_Employeur`,   
  `A`.`Adresse`            AS `A_Adresse`,   
  `A`.`Ville`              AS `A_Ville`,   
  `A`.`CodePostal`         AS `A_CodePostal`,   
  `A`.`Courriel`           AS `A_Courriel`,   
  `A`.`Antecedents`        AS `A_Antecedents`,   
  `A`.`AntecedentsNote`    AS `A_AntecedentsNote`,   
  `A`.`Contrat`            AS `A_Contrat`,   
  `A`.`ContratNote`        AS `A_ContratNote`,   
  `A`.`Annule`             AS `A_Annule`,   
  `A`.`AnnuleNote`         AS `A_AnnuleNote`,   
  `A`.`Consentement`       AS `A_Consentement`,   
  `A`.`ConsentementNote`   AS `A_ConsentementNote`,   
  `A`.`AttDe`              AS `A_AttDe`,   
  `FC`.`PKFicheClient`     AS `FC_PKFicheClient`,   
  `FC`.`FKLangue`          AS `FC_FKLangue`,   
  `FC`.`FKCabinet`         AS `FC_FKCabinet`,   
  `FC`.`FKSucc`            AS `FC_FKSucc`,   
  `FC`.`FKModule`          AS `FC_FKModule`,   
  `FC`.`FKEmploye`         AS `FC_FKEmploye`,   
  `FC`.`FKClient`          AS `FC_FKClient`,   
  `FC`.`FKAssure`          AS `FC_FKAssure`,   
  `FC`.`Reference`         AS `FC_Reference`,   
  `FC`.`Solicitation`      AS `FC_Solicitation`,   
  `FC`.`LienNoClient`      AS `FC_LienNoClient`,   
  `FC`.`Interet`           AS `FC_Interet`,   
  `FC`.`HonProf`           AS `FC_HonProf`,   
  `FC`.`TPA`               AS `FC_TPA`,   
  `S`.`ID`                 AS `S_ID`,   
  `S`.`NomCourtFR`         AS `S_NomCourtFR`,   
  `S`.`FKCabinet`          AS `S_FKCabinet`,   
  `S`.`NomCourtEN`         AS `S_NomCourtEN`,   
  `S`.`NomLongFR`          AS `S_NomLongFR`,   
  `S`.`NomLongEN`          AS `S_NomLongEN`,   
  `S`.`Adresse1`           AS `S_Adresse1`,   
  `S`.`Adresse2`           AS `S_Adresse2`,   
  `S`.`TauxInteret`        AS `S_TauxInteret`,   
  `S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`,   
  `S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`,   
  `S`.`TelBurreau`         AS `S_TelBurreau`,   
  `S`.`TelFax`             AS `S_TelFax`,   
  `S`.`TelSansFrais`       AS `S_TelSansFrais`,   
  `S`.`Courriel`           AS `S_Courriel`,   
  `S`.`Website`            AS `S_Website`,   
  `S`.`Code`               AS `S_Code`,   
  `S`.`CodeGL`             AS `S_CodeGL`,   
  `S`.`Proprietaire`       AS `S_Proprietaire`,   
  `E`.`PKEmployer`         AS `E_PKEmployer`,   
  `E`.`Prenom`             AS `E_Prenom`,   
  `E`.`Nom`                AS `E_Nom`,   
  CAST(CONCAT(`E`.`Prenom`,_utf8' ',`E`.`Nom`) AS CHAR CHARSET utf8) AS `E_NomComplet`,   
  `E`.`EstActif`           AS `E_EstActif`,   
  `E`.`DroitAdmin`         AS `E_DroitAdmin`,   
  `E`.`DroitProd`          AS `E_DroitProd`,   
  `E`.`DroitUtil`          AS `E_DroitUtil`,   
  `E`.`CodeUtil`           AS `E_CodeUtil`,   
  `E`.`Password`           AS `E_Password`,   
  `E`.`Image`              AS `E_Image`,   
  `E`.`Langue`             AS `E_Langue`,   
  `E`.`FKCabinet`          AS `E_FKCabinet`,   
  `E`.`CurrentlyLoggedIn`  AS `E_CurrentlyLoggedIn`,   
  `E`.`Email`              AS `E_Email`,   
  `E`.`Telephone`          AS `E_Telephone`,   
  `E`.`TelBur`             AS `E_TelBur`,   
  `MD`.`PkModule`          AS `MD_PkModule`,   
  `MD`.`FkCabinet`         AS `MD_FkCabinet`,   
  `MD`.`FkSuccursale`      AS `MD_FkSuccursale`,   
  `MD`.`CodeModule`        AS `MD_CodeModule`,   
  `MD`.`ModuleStart`       AS `MD_ModuleStart`,   
  `MD`.`ModuleEnd`         AS `MD_ModuleEnd`,   
  `MD`.`CustomOrder`       AS `MD_CustomOrder`,   
  `Prm1`.`DescFR`          AS `Prm1_DescFR`,   
  `Prm1`.`DescEN`          AS `Prm1_DescEN`,   
  `Prm2`.`DescFR`          AS `Prm2_DescFR`,   
  `Prm2`.`DescEN`          AS `Prm2_DescEN`"";   
     
SET pRequete =""FROM `Polices` `P`   
			LEFT JOIN `lstStatusPolice` `SP`   
              ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice`   
			LEFT JOIN `Classes` `CL`   
			  ON `P`.`FKClasse` = `CL`.`PKClasse`   
			LEFT JOIN `CieDetails` `CI`   
			  ON `P`.`FKCie` = `CI`.`PKCieDetail`   
			LEFT JOIN `Genres` `G`   
			  ON `P`.`FKGenre` = `G`.`PKGenre`   
			LEFT JOIN `LstMode` `M`   
			  ON `P`.`FKMode` = `M`.`PKMode`   
			LEFT JOIN `Clients` `C`   
			  ON `P`.`FKClient` = `C`.`PKClient`   
			LEFT JOIN `Clients` `A`   
			  ON `P`.`FKAssure` = `A`.`PKClient`   
			LEFT JOIN `PromoteurPolice` `Prm1`   
			  ON `P`.`FKPromoteurPolice1` = `Prm1`.`PKPromoteurPolice`   
			LEFT JOIN `PromoteurPolice` `Prm2`   
			  ON `P`.`FKPromoteurPolice2` = `Prm2`.`PKPromoteurPolice`   
                LEFT JOIN `eMail` `eMc`   
                    ON `eMc`.`PKeMail` = `C`.`Courriel`   
                LEFT JOIN `eMail` `eMa`   
                    ON `eMa`.`PKeMail` = `A`.`Courriel`   
			LEFT JOIN `FicheClient` `FC`   
			  ON `P`.`FKFicheClient` = `FC`.`PKFicheClient`   
			LEFT JOIN `Succursales` `S`   
			  ON `P`.`FKSuccursales` = `S`.`ID`   
			LEFT JOIN `Employers` `E`   
			  ON `P`.`FKEmployer` = `E`.`PKEmployer`   
			LEFT JOIN `Modules` `MD`   
			  ON `P`.`FKModule` = `MD`.`PkModule`   
			LEFT JOIN `Cies` `Cie`   
			  ON `Cie`.`PKCie` = `CI`.`FKCie`   
			LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM    
			  ON CPM.FKFicheClient = P.`FKFicheClient`    
				AND CPM.NoPolice = P.`PoliceNum`    
			LEFT JOIN CommProp AS CP    
			  ON CP.`FKFicheClient` = P.`FKFicheClient`    
				AND CP.`NoPolice` = P.`PoliceNum`    
				AND CP.`DlSequence` = CPM.MaxSequence   
			LEFT JOIN Financiers AS F  
			  ON F.PKFinancier = P.FKFinancier "";   
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   
          END IF;   
             
          PREPARE stmt FROM @pRequete;   
	  EXECUTE stmt;   
END"}) 'COMPLETE


        'SADZ-10227
        UpdateRapportTable.UpdateTable("echeance", "P.FKFicheClient,     
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,      
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,     
if(ifnull(`FC`.FKLangue,0)=0,'FR','EN') as Lang,   
 TRIM(CONCAT(C.Rue,' ',C.Ville,' ',C.CodePostal)) AS Cli_Addr,     
CI.NomCourtFR  AS CI_NomCourtFR,      
CI.NomCourtEN  AS CI_NomCourtEN,      
M.CodeFR  AS M_CodeFR,      
M.CodeEN  AS M_CodeEN,      
P.NoPolice,      
P.PoliceNum,      
P.DateEffective,      
P.DateEcheance,      
CL.DescCourtFR  AS CL_DescCourtFR,      
CL.DescCourtEN  AS CL_DescCourtEN,      
P.PrimeTotal AS Prime,      
P.PrimeAnnuel,      
P.PrimeAnnuel*P.Periode/12 as PrimeContrat,      
P.Solde*-1 AS Solde,      
CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel,      
E.CodeUtil,      
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,     
CP.NoteInfoSup,    
P.FKEmployer as FKEmplProdPol,  
MD.CodeModule AS Module, 
`G`.`DescLongFR`         AS `G_DescLongFR`,   
`G`.`DescLongEN`         AS `G_DescLongEN`,   
`Prm1`.`DescFR`          AS `Prm1_DescFR`,   
`Prm1`.`DescEN`          AS `Prm1_DescEN`,   
`Prm2`.`DescFR`          AS `Prm2_DescFR`,   
`Prm2`.`DescEN`          AS `Prm2_DescEN`", UpdateRapportCol.SelectColumns)

        ' Footer row of the echeance report, paired with the select list just above. Both lists
        ' have 31 columns with the same names in the same order. FKFicheClient carries the row
        ' count, the four money columns carry sums, and every other column is an empty string.
        ' PrimeContrat prorates the annual premium by Periode months, so 1200 with Periode 6 gives
        ' 600 for that row before summing. Solde is negated in both lists, so a balance of -250
        ' shows 250. In the select list, Lang is FR when FKLangue is NULL or 0, and EN for any
        ' other value.
        UpdateRapportTable.UpdateTable("echeance", " COUNT(*) AS FKFicheClient,      
 '' AS Cli_Nom,      
 '' AS Cli_NomInvert,      
 '' as Lang,   
 '' AS Cli_Addr,      
 '' AS CI_NomCourtFR,      
 '' AS CI_NomCourtEN,      
 '' AS M_CodeFR,      
 '' AS M_CodeEN,      
 '' AS NoPolice,      
 '' AS PoliceNum,      
 '' AS DateEffective,      
 '' AS DateEcheance,      
 '' AS CL_DescCourtFR,      
 '' AS CL_DescCourtEN,      
 SUM(P.PrimeTotal) AS Prime,      
 SUM(P.PrimeAnnuel) AS PrimeAnnuel,      
 SUM(P.PrimeAnnuel*P.Periode/12) AS PrimeContrat,      
 SUM(P.Solde*-1) AS Solde,      
 '' AS Tel,      
 '' AS CodeUtil,      
 '' AS E_Nom,      
 '' AS NoteInfoSup,    
'' AS FKEmplProdPol,   
'' AS Module, 
'' AS `G_DescLongFR`,   
'' AS `G_DescLongEN`,   
'' AS `Prm1_DescFR`,   
'' AS `Prm1_DescEN`,   
'' AS `Prm2_DescFR`,   
'' AS `Prm2_DescEN`", UpdateRapportCol.FooterSum)

        'SADZ-9865
        G_DBConnection.AddColumnToTable("Factures", "TauxComiProd", "ALTER TABLE `Factures` ADD COLUMN `TauxComiProd` DECIMAL(12,5) NULL AFTER `SoldeAnterieur`, ADD COLUMN `MontantComiProdNonCollecter` DECIMAL(12,2) DEFAULT 0.00 NULL AFTER `TauxComiProd`;", True, "DATABASE()")

        ' Adds a nullable SMALLINT AnneeChauffeau column to HabiEmplacements. With no AFTER
        ' clause, MySQL places it last in the table, and existing rows get NULL. A signed SMALLINT
        ' holds -32768 to 32767, so any four-digit year fits. SP_V_BordereauCombineComm below
        ' names each HabiEmplacements column it reads, so the appended column does not change that
        ' procedure's output.
        G_DBConnection.AddColumnToTable("HabiEmplacements", "AnneeChauffeau", "ALTER TABLE `HabiEmplacements` ADD COLUMN `AnneeChauffeau` SMALLINT NULL;", True, "DATABASE()")

        'SADZ-10650
        UpdateRapportTable.UpdateTable("BordereauPolice", "Operation AS O   
JOIN CieDetails AS CD   
  ON CD.PKCieDetail = O.FKCie   
JOIN Emetteur AS E   
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies   
JOIN LstCodeSousCodes AS LCSC   
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`   
JOIN Polices AS P   
  ON P.`FKFicheClient` = O.`FKClient`   
  AND P.`PoliceNum` = O.`FkPolice`   
JOIN `EmetteurGroupe` AS EGr  -- Pour filter les police avec le bon genre 
  ON E.PKEmetteur = EGr.FKEmetteur AND CONCAT(',', EGr.LstFKGenre,',') LIKE CONCAT('%,',P.FKGenre,',%') 
JOIN Clients AS C   
  ON C.`PKClient` = P.`FKAssure`   
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM   
  ON CPM.FKFicheClient = P.`FKFicheClient`   
  AND CPM.NoPolice = P.`PoliceNum`   
LEFT JOIN CommProp AS CP   
  ON CP.`FKFicheClient` = P.`FKFicheClient`   
  AND CP.`NoPolice` = P.`PoliceNum`   
  AND CP.`DlSequence` = CPM.MaxSequence  
LEFT JOIN CommRepresentant AS CRP  
  ON CRP.PKCommRepresentant = CP.FKRepresentant  
LEfT JOIN CommChantier AS CC   
  ON CC.`FKFicheClient` = P.`FKFicheClient`   
  AND CC.`NoPolice` = P.`PoliceNum`   
  AND CC.`DlSequence` = CPM.MaxSequence   
LEFT JOIN `CommChantierChoix` AS CA   
  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`   
LEFT JOIN `CommChantierChoix` AS CT   
  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`   
LEFT JOIN `CommChantierChoix` AS CM   
  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`   
LEFT JOIN Employers AS EP   
  ON EP.`PKEmployer` = P.`FKEmployer`   
LEFT JOIN Classes AS CL   
  ON CL.`PKClasse` = P.`FKClasse`   
LEFT JOIN `Financiers` AS FI    
  ON FI.`PKFinancier` = P.`FKFinancier`  
LEFT JOIN Succursales AS S  
  ON S.ID = O.FKSuccursale  
LEFT JOIN FicheClient AS FC  
  ON FC.PKFicheClient = O.FKClient  
LEFT JOIN Langues AS L  
  ON L.PKLangue = FC.FKLangue  
LEFT JOIN Genres as G  
  ON G.PKGenre = O.FKGenre  
LEFT JOIN lstStatusPolice AS lSP  
  ON lSP.PKStatusPolice=P.FKStatusPolice", UpdateRapportCol.Tables)


        ' Table part of BordereauPoliceAutre. The genre filter wraps the stored list in commas and
        ' searches for the policy genre, also wrapped in commas. With LstFKGenre '2,5,12', genre 5
        ' tests ',2,5,12,' LIKE '%,5,%' and matches, while genre 1 tests '%,1,%' and does not
        ' match inside ,12,. Emetteur is a LEFT JOIN here, but the inner join to EmetteurGroupe on
        ' E.PKEmetteur then discards rows without an Emetteur. Unlike the BordereauPolice list,
        ' this one stops at Succursales and has no CommRepresentant, FicheClient, Langues, Genres
        ' or status joins.
        UpdateRapportTable.UpdateTable("BordereauPoliceAutre", "Operation AS O  
JOIN CieDetails AS CD  
  ON CD.PKCieDetail = O.FKCie  
LEFT JOIN Emetteur AS E  
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies  
JOIN LstCodeSousCodes AS LCSC  
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`  
JOIN Polices AS P  
  ON P.`FKFicheClient` = O.`FKClient`  
  AND P.`PoliceNum` = O.`FkPolice`  
JOIN `EmetteurGroupe` AS EGr  -- Pour filter les police avec le bon genre 
  ON E.PKEmetteur = EGr.FKEmetteur AND CONCAT(',', EGr.LstFKGenre,',') LIKE CONCAT('%,',P.FKGenre,',%') 
JOIN Clients AS C  
  ON C.`PKClient` = P.`FKAssure`  
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM  
  ON CPM.FKFicheClient = P.`FKFicheClient`  
  AND CPM.NoPolice = P.`PoliceNum`  
LEFT JOIN CommProp AS CP  
  ON CP.`FKFicheClient` = P.`FKFicheClient`  
  AND CP.`NoPolice` = P.`PoliceNum`  
  AND CP.`DlSequence` = CPM.MaxSequence  
LEfT JOIN CommChantier AS CC  
  ON CC.`FKFicheClient` = P.`FKFicheClient`  
  AND CC.`NoPolice` = P.`PoliceNum`  
  AND CC.`DlSequence` = CPM.MaxSequence  
LEFT JOIN `CommChantierChoix` AS CA  
  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`  
LEFT JOIN `CommChantierChoix` AS CT  
  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`  
LEFT JOIN `CommChantierChoix` AS CM  
  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`  
LEFT JOIN Employers AS EP  
  ON EP.`PKEmployer` = P.`FKEmployer`  
LEFT JOIN Classes AS CL  
  ON CL.`PKClasse` = P.`FKClasse`  
LEFT JOIN `Financiers` AS FI   
  ON FI.`PKFinancier` = P.`FKFinancier` 
LEFT JOIN Succursales AS S 
  ON S.ID = O.FKSuccursale", UpdateRapportCol.Tables)

        ' Table part of BordereauEmetteur: the same join chain as BordereauPolice, cut off after
        ' Classes. CPM takes the highest DLSequence per client and policy from CommProp, and both
        ' CP and CommChantier are matched at that one sequence, so a chantier row saved under any
        ' other sequence is not found. When a policy has no CommProp row, MaxSequence is NULL and
        ' the equality never holds; the CP, CC and choice columns then come back NULL while the
        ' operation row stays. An operation whose genre appears in two EmetteurGroupe rows of the
        ' same Emetteur is returned twice.
        UpdateRapportTable.UpdateTable("BordereauEmetteur", "Operation AS O 
JOIN CieDetails AS CD 
  ON CD.PKCieDetail = O.FKCie 
JOIN Emetteur AS E 
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies 
JOIN LstCodeSousCodes AS LCSC 
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` 
JOIN Polices AS P 
  ON P.`FKFicheClient` = O.`FKClient` 
  AND P.`PoliceNum` = O.`FkPolice` 
JOIN `EmetteurGroupe` AS EGr  -- Pour filter les police avec le bon genre 
  ON E.PKEmetteur = EGr.FKEmetteur AND CONCAT(',', EGr.LstFKGenre,',') LIKE CONCAT('%,',P.FKGenre,',%') 
JOIN Clients AS C 
  ON C.`PKClient` = P.`FKAssure` 
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM 
  ON CPM.FKFicheClient = P.`FKFicheClient` 
  AND CPM.NoPolice = P.`PoliceNum` 
LEFT JOIN CommProp AS CP 
  ON CP.`FKFicheClient` = P.`FKFicheClient` 
  AND CP.`NoPolice` = P.`PoliceNum` 
  AND CP.`DlSequence` = CPM.MaxSequence 
LEfT JOIN CommChantier AS CC 
  ON CC.`FKFicheClient` = P.`FKFicheClient` 
  AND CC.`NoPolice` = P.`PoliceNum` 
  AND CC.`DlSequence` = CPM.MaxSequence 
LEFT JOIN `CommChantierChoix` AS CA 
  ON CA.`PKCommChantierChoix` = CC.`FKAffectation` 
LEFT JOIN `CommChantierChoix` AS CT 
  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj` 
LEFT JOIN `CommChantierChoix` AS CM 
  ON CM.`PKCommChantierChoix` = CC.`FKMateriel` 
LEFT JOIN Employers AS EP 
  ON EP.`PKEmployer` = P.`FKEmployer` 
LEFT JOIN Classes AS CL 
  ON CL.`PKClasse` = P.`FKClasse`", UpdateRapportCol.Tables)

        ' Table part of BorderoEmtChantier. The commented-out comma LIKE filter is replaced by the
        ' final JOIN, where FIND_IN_SET returns the 1-based position of the genre in the comma
        ' list, or 0. With '2,5,12', genre 5 gives 2 and passes, while genre 1 gives 0 and is
        ' dropped. List elements are not trimmed, so a list stored as '2, 5' does not match 5.
        ' Placing this inner join last yields the same rows as placing it earlier, because its
        ' condition reads only E and P, and both are inner-joined.
        UpdateRapportTable.UpdateTable("BorderoEmtChantier", "Operation AS O 
JOIN CieDetails AS CD 
  ON CD.PKCieDetail = O.FKCie 
JOIN Emetteur AS E 
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies 
-- JOIN `EmetteurGroupe` AS EGr  -- Pour filter les police avec le bon genre 
--   ON E.PKEmetteur = EGr.FKEmetteur AND CONCAT(',', EGr.LstFKGenre,',') LIKE CONCAT('%,',O.FKGenre,',%') 
JOIN LstCodeSousCodes AS LCSC 
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` 
JOIN Polices AS P 
  ON P.`FKFicheClient` = O.`FKClient` 
  AND P.`PoliceNum` = O.`FkPolice` 
JOIN Clients AS C 
  ON C.`PKClient` = P.`FKAssure` 
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM 
  ON CPM.FKFicheClient = P.`FKFicheClient` 
  AND CPM.NoPolice = P.`PoliceNum` 
LEFT JOIN CommProp AS CP 
  ON CP.`FKFicheClient` = P.`FKFicheClient` 
  AND CP.`NoPolice` = P.`PoliceNum` 
  AND CP.`DlSequence` = CPM.MaxSequence 
LEfT JOIN CommChantier AS CC 
  ON CC.`FKFicheClient` = P.`FKFicheClient` 
  AND CC.`NoPolice` = P.`PoliceNum` 
  AND CC.`DlSequence` = CPM.MaxSequence 
LEFT JOIN `CommChantierChoix` AS CA 
  ON CA.`PKCommChantierChoix` = CC.`FKAffectation` 
LEFT JOIN `CommChantierChoix` AS CT 
  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj` 
LEFT JOIN `CommChantierChoix` AS CM 
  ON CM.`PKCommChantierChoix` = CC.`FKMateriel` 
LEFT JOIN Employers AS EP 
  ON EP.`PKEmployer` = P.`FKEmployer` 
LEFT JOIN Classes AS CL 
  ON CL.`PKClasse` = P.`FKClasse` 
JOIN `EmetteurGroupe` AS EG ON E.PKEmetteur = EG.FKEmetteur AND FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)", UpdateRapportCol.Tables)

        ' Table part of BorderoEmtGCR: the BorderoEmtChantier chain plus two lookups.
        ' AssoCodeSousCodeCommercial is matched on CodeName against the operation's code text
        ' rather than on a key. If several association rows share one code, each operation row
        ' repeats once per match; with no match, those columns are NULL. AddOuStandard follows
        ' CP.FKAddOuStandard from the latest CommProp row, so it is NULL whenever CP is. The genre
        ' filter through FIND_IN_SET works as in BorderoEmtChantier.
        UpdateRapportTable.UpdateTable("BorderoEmtGCR", "Operation AS O 
JOIN CieDetails AS CD 
  ON CD.PKCieDetail = O.FKCie 
JOIN Emetteur AS E 
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies 
-- JOIN `EmetteurGroupe` AS EGr  -- Pour filter les police avec le bon genre 
--   ON E.PKEmetteur = EGr.FKEmetteur AND CONCAT(',', EGr.LstFKGenre,',') LIKE CONCAT('%,',O.FKGenre,',%') 
JOIN LstCodeSousCodes AS LCSC 
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` 
JOIN Polices AS P 
  ON P.`FKFicheClient` = O.`FKClient` 
  AND P.`PoliceNum` = O.`FkPolice` 
JOIN Clients AS C 
  ON C.`PKClient` = P.`FKAssure` 
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM 
  ON CPM.FKFicheClient = P.`FKFicheClient` 
  AND CPM.NoPolice = P.`PoliceNum` 
LEFT JOIN CommProp AS CP 
  ON CP.`FKFicheClient` = P.`FKFicheClient` 
  AND CP.`NoPolice` = P.`PoliceNum` 
  AND CP.`DlSequence` = CPM.MaxSequence 
LEfT JOIN CommChantier AS CC 
  ON CC.`FKFicheClient` = P.`FKFicheClient` 
  AND CC.`NoPolice` = P.`PoliceNum` 
  AND CC.`DlSequence` = CPM.MaxSequence 
LEFT JOIN `CommChantierChoix` AS CA 
  ON CA.`PKCommChantierChoix` = CC.`FKAffectation` 
LEFT JOIN `CommChantierChoix` AS CT 
  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj` 
LEFT JOIN `CommChantierChoix` AS CM 
  ON CM.`PKCommChantierChoix` = CC.`FKMateriel` 
LEFT JOIN Employers AS EP 
  ON EP.`PKEmployer` = P.`FKEmployer` 
LEFT JOIN Classes AS CL 
  ON CL.`PKClasse` = P.`FKClasse` 
LEFT JOIN AssoCodeSousCodeCommercial AS ACSCC 
  ON ACSCC.CodeName = LCSC.Code 
LEFT JOIN AddOuStandard AS AOS 
  ON AOS.PKAddOuStandard = CP.FKAddOuStandard 
JOIN `EmetteurGroupe` AS EG ON E.PKEmetteur = EG.FKEmetteur AND FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)", UpdateRapportCol.Tables)

        ' Unlike the other table entries in this method, the value here is the name of the
        ' procedure registered just below, not join text. Renaming that procedure means changing
        ' both strings together.
        UpdateRapportTable.UpdateTable("BorderoEmtCombineCom", "SP_V_BordereauCombineComm", UpdateRapportCol.Tables)

        ' Registers the combined issuer statement procedure. It first rebuilds three temporary
        ' tables: the latest CommProp sequence per client and policy, the latest HabiEmplacements
        ' sequence per client and policy, and InfoMontantEmetteur, which @QT fills with summed
        ' Operation amounts using the caller's pWhere and pGroup. @QT joins only O, CD, LCSC, P
        ' and EG, so a pWhere naming other aliases fails there before the main query runs. In the
        ' main query, Total is 1000 + 90 + 25 + 5 = 1120 for those IME amounts, and Prime removes
        ' Flex: 1100 with Flex 10 gives 1000. The tables are not dropped at the end; the drops at
        ' the top of the next call replace them.
        AddToDictio("SP_V_BordereauCombineComm", New Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc,
    .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)",
    .RoutineDefinition = "BEGIN  
	DECLARE pRequete TEXT;   
	DECLARE pChampsDefault TEXT;   
	  
	DROP TEMPORARY TABLE IF EXISTS  CommPropMax;    
	CREATE TEMPORARY TABLE CommPropMax (`FKFicheClient` INT(11),    
	`NoPolice` INT(11),    
	`MaxSequence` INT(11),    
	INDEX (`FKFicheClient`, `NoPolice`));    
	  
	DROP TEMPORARY TABLE IF EXISTS InfoMontantEmetteur;  
	CREATE TEMPORARY TABLE InfoMontantEmetteur(FKFicheClient INT(11),  
	FKPolice INT(11),  
	MontantBrut DECIMAL(12,2),  
	MontantComiComp DECIMAL(12,2),  
	MontantTaxe DECIMAL(12,2),  
	FDMontant DECIMAL(12,2),  
	Honoraire DECIMAL(12,2),  
	INDEX(FKFicheClient, FKPolice));  
		     
	INSERT INTO CommPropMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`     
                      FROM `CommProp`  
                      GROUP BY `FKFicheClient`,`NoPolice`);  
                        
	DROP TEMPORARY TABLE IF EXISTS  HabiEmplacementMax;    
	CREATE TEMPORARY TABLE HabiEmplacementMax (`FKFicheClient` INT(11),    
	`NoPolice` INT(11),    
	`MaxSequence` INT(11),    
	INDEX (`FKFicheClient`, `NoPolice`));    
     
	INSERT INTO HabiEmplacementMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`     
                      FROM `HabiEmplacements`  
                      GROUP BY `FKFicheClient`,`NoPolice`);  
	  
	SET pChampsDefault = ""C.`Rue`,  
				REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,  
				TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,  
				TRIM(IFNULL(CC.App,'')) AS AppChantier,  
				TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,  
				TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,  
				IFNULL(CA.`Display_EN`,'') AS AffectationEN,  
				IFNULL(CA.`Display_FR`,'') AS AffectationFR,  
				IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,  
				IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,  
				CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,  
				CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,  
				P.`NoPolice`,   
				TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,  
				C.`Ville`,  
				C.`Province`,  
				C.`CodePostal`,  
				MIN(O.DateEff) AS DateEffOper,  
				LCSC.CodeBordereaux,  
				LCSC.DescMoyenFR,  
				LCSC.DescMoyenEN,  
				CP.Recette,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` IN (SELECT CodesXML FROM `CommCouvOrdre` WHERE Categ LIKE 'Responsabilité%'), CCV.Description, NULL)) AS DescOp,  
				CP.`LimParSin`,  
				CP.`LimParYear`,  
				CP.`Franchise`,  
				CP.`NbRepresentant`,  
				CAST(P.`DateEffective` AS DATE) AS `DateEffective`,  
				CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,  
				(ROUND(CP.`PrimeAvantFlex`/((100 + CP.Flex)/100),0)) AS Prime,  
				CP.`Flex`,  
				CP.`PrimeAnnuel`,  
				CP.RSCouvertureDesc,  
				CP.RSRevenu,  
				CP.RSLimit,  
				CP.RSPrime,  
				CRSAct.DescFR AS RSActiviterFR,  
				CRSAct.DescEN AS RSActiviterEN,  
				CRSAct.DescEN AS RSActiviterStr,  
				P.PrimeAnnuel AS AnnuelPolice,  
				(IME.`MontantBrut`) AS MontantBrut,  
				(IME.`FDMontant` + IME.Honoraire) AS `Frais`,  
				(IME.`MontantTaxe`) AS MontantTaxe,  
				(IME.`MontantBrut` + IME.`MontantTaxe` + IME.`Honoraire` + IME.`FDMontant`) AS `Total`,  
				(IME.`MontantComiComp`) AS MontantComiComp,  
				(IME.`MontantBrut` - IME.`MontantComiComp`) AS `PrimeNette`,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Rue,NULL)) AS RueEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Ville,NULL)) AS VilleEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Province,NULL)) AS ProvEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.CPostal, NULL)) AS CPEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrAffectation, NULL)) AS DescAffectEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrRevetement, NULL)) AS DescRevEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.AnneeConst, NULL)) AS AnnConstEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.NbEtage, NULL)) AS NbEtageEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.MontantGlobal, NULL)) AS MntGlobalEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.RegleProportionnel, NULL)) AS ReglePropEmp1,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Rue,NULL)) AS RueEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Ville,NULL)) AS VilleEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Province,NULL)) AS ProvEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.CPostal, NULL)) AS CPEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrAffectation, NULL)) AS DescAffectEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrRevetement, NULL)) AS DescRevEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.AnneeConst, NULL)) AS AnnConstEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.NbEtage, NULL)) AS NbEtageEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.MontantGlobal, NULL)) AS MntGlobalEmp2,  
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.RegleProportionnel, NULL)) AS ReglePropEmp2,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`LimitGarantie`,NULL)) AS PropDmgLim,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2840-PersonalAdvertising',CCV.`LimitGarantie`,NULL)) AS PersLiability,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2841-MedicalPayments',CCV.`LimitGarantie`,NULL)) AS MedPaym,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`LimitGarantie`,NULL)) AS TTLLim,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`Franchise`,NULL)) TTLFranch,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Franchise`,NULL)) AS Deductible,  
				5000000 AS LimABC,  
				2000000 AS ProdOper,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2867-QPF6',CCV.`LimitGarantie`,NULL)) AS FPQ6,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Prime`,NULL)) AS CGLPrime,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Pourcent`,NULL)) AS PourEquip,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`LimitGarantie`,NULL)) AS LimEquip,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescEN`,NULL))  AS DescEquipEN,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescFR`,NULL)) AS DescEquipFR,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Franchise`,NULL)) AS FranchEquip,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Prime`,NULL)) AS PrimeEquip,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Pourcent`,NULL)) AS PourTool,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`LimitGarantie`,NULL)) AS LimTool,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescEN`,NULL)) AS DescToolEN,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescFR`,NULL)) AS DescToolFR,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Franchise`,NULL)) AS FranchTool,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Prime`,NULL)) AS PrimeTool,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Pourcent`,NULL)) AS PourContent,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`LimitGarantie`,NULL)) AS LimContent,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescEN`,NULL)) AS DescContentEN,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescFR`,NULL)) AS DescContentFR,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Franchise`,NULL)) AS FranchContent,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Prime`,NULL)) AS PrimeContent,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Pourcent`,NULL)) AS PourRental,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`LimitGarantie`,NULL)) AS LimRental,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescEN`,NULL)) AS DescRentalEN,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescFR`,NULL)) AS DescRentalFR,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Franchise`,NULL)) AS FranchRental,  
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Prime`,NULL)) AS PrimeRental"";  
  
	SET pRequete = ""FROM Operation AS O  
			JOIN CieDetails AS CD  
			  ON CD.PKCieDetail = O.FKCie  
			JOIN Emetteur AS E  
			  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies  
			-- JOIN `EmetteurGroupe` AS EGr  -- Pour filter les police avec le bon genre 
			--   ON E.PKEmetteur = EGr.FKEmetteur AND CONCAT(',', EGr.LstFKGenre,',') LIKE CONCAT('%,',O.FKGenre,',%') 
			JOIN LstCodeSousCodes AS LCSC  
			  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`  
			JOIN Polices AS P  
			  ON P.`FKFicheClient` = O.`FKClient`  
			  AND P.`PoliceNum` = O.`FkPolice`  
			JOIN Clients AS C  
			  ON C.`PKClient` = P.`FKAssure`  
			LEFT JOIN CommPropMax AS CPM  
			  ON CPM.FKFicheClient = P.`FKFicheClient`  
			  AND CPM.NoPolice = P.`PoliceNum`  
			LEFT JOIN HabiEmplacementMax AS HEM  
			  ON HEM.FKFicheClient = P.`FKFicheClient`  
			  AND HEM.NoPolice = P.`PoliceNum`  
			LEFT JOIN CommProp AS CP  
			  ON CP.`FKFicheClient` = P.`FKFicheClient`  
			  AND CP.`NoPolice` = P.`PoliceNum`  
			  AND CP.`DlSequence` = CPM.MaxSequence  
			LEFT JOIN EvrorenPublic.CodeNonCSIO as CRSAct  
			  ON CRSAct.Groupe='CommRSActiviter' AND CP.RSActiviter=CRSAct.Code  
			LEFT JOIN CommChantier AS CC  
			  ON CC.`FKFicheClient` = P.`FKFicheClient`  
			  AND CC.`NoPolice` = P.`PoliceNum`  
			  AND CC.`DlSequence` = IFNULL(CPM.MaxSequence,0)  
			LEFT JOIN HabiEmplacements AS HE  
			  ON HE.FKFicheClient = P.FKFicheClient  
			  AND HE.NoPolice = P.PoliceNum  
			  AND HE.DlSequence = HEM.MaxSequence  
			LEFT JOIN `CommChantierChoix` AS CA  
			  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`  
			LEFT JOIN `CommChantierChoix` AS CT  
			  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`  
			LEFT JOIN `CommChantierChoix` AS CM  
			  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`  
			LEFT JOIN Employers AS EP  
			  ON EP.`PKEmployer` = P.`FKEmployer`  
			LEFT JOIN Classes AS CL  
			  ON CL.`PKClasse` = P.`FKClasse`  
			LEFT JOIN CommCouvertures AS CCV  
			  ON CCV.`FKFicheClient` = P.`FKFicheClient`  
			  AND CCV.`NoPolice` = P.`PoliceNum`  
			  AND CCV.`DlSequence` = CPM.MaxSequence  
			LEFT JOIN EvrorenPublic.CodeCSIOXML AS CSIO  
			  ON CSIO.PKCodeCSIOXML = SUBSTRING(CCV.`Code`,1,INSTR(CCV.`Code`,'-') -1)  
			JOIN InfoMontantEmetteur AS IME  
			  ON IME.FKFicheClient = O.FKClient  
			  AND IME.FKPolice = O.FkPolice  
			JOIN `EmetteurGroupe` AS EG   
			  ON E.PKEmetteur = EG.FKEmetteur AND FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)"";  
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   
	END IF;   
     
	SET @QT = CONCAT(""INSERT INTO InfoMontantEmetteur  
	(SELECT O.FKClient, O.FkPolice, SUM(O.MontantBrut), sum(O.MontantComiComp), sum(O.MontantTaxe), sum(O.FDMontant), sum(O.Honoraire)  
	FROM Operation AS O  
	JOIN CieDetails AS CD  
	  ON CD.PKCieDetail = O.FKCie  
	JOIN LstCodeSousCodes AS LCSC  
	  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`  
	JOIN Polices AS P  
	  ON P.`FKFicheClient` = O.`FKClient`  
	  AND P.`PoliceNum` = O.`FkPolice`  
	JOIN `EmetteurGroupe` AS EG   
	  ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`) "",pWhere,"" "",pGroup, "");"");  
	    
	PREPARE QT FROM @QT;  
	EXECUTE QT;  
	PREPARE stmt FROM @pRequete;   
	EXECUTE stmt;   
	DEALLOCATE PREPARE QT;  
	DEALLOCATE PREPARE stmt;  
END"}) 'COMPLETE

        'SADZ-10963
        G_DBConnection.AlterColumnToTable("Employers", "ChoixImpFacture", "ENUM('PDF','Direct','Differe','PrintAndEmail','Preview','SansPapier')", "ALTER TABLE `Employers` CHANGE `ChoixImpFacture` `ChoixImpFacture` ENUM('PDF','Direct','Differe','PrintAndEmail','Preview','SansPapier') CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'Direct' NULL COMMENT 'Choix par default dimpression de facture';", False)
        ' Registers the client web summary. Eight SELECTs are combined with UNION, so the column
        ' names come from InfoPolice, exact duplicate rows collapse, and the outer query replaces
        ' every '?' in each row's HTML with its DescCourtFR. Profondeur is the nesting sort key.
        ' For policy 7 and vehicle 2: the policy opens at 7, the questionnaire is at 7.0000001,
        ' the vehicle opens at 7.002, the principal driver opens at 7.00201 and closes at
        ' 7.002011, the occasional driver is at 7.00202, the vehicle closes at 7.0021, documents
        ' are at 7.9 and the policy closes at 8.
        AddToDictio("SP_WebAssurerDetailInfo", New Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc,
.RoutineVariables = "(FKCli INT, PKFicheClient INT)",
.RoutineDefinition = "BEGIN 
 DECLARE pRequete TEXT; 
 DECLARE OrderBy TEXT; 
 DECLARE InfoPolice TEXT; 
 DECLARE InfoVehicule TEXT; 
 DECLARE InfoCondPrinc TEXT; 
 DECLARE InfoCondOcc TEXT; 
 DECLARE InfoCondExclut TEXT; 
 DECLARE InfoHabitation TEXT; 
 DECLARE InfoDocument TEXT;   
 DECLARE InfoQuestionnaire TEXT;   
 
SET InfoPolice = CONCAT(""SELECT cast(P.PoliceNum+F.DF as DECIMAL(20,18)) AS Profondeur,  
			P.FKFicheClient,  
			P.PoliceNum,  
			P.NoPolice,  
			CONCAT(C.DescCourtFR, ' - ',P.NoPolice, 
				IF(WC.AfficherPrime OR WC.AfficherSolde,'<br>',''),IF(WC.AfficherPrime,CONCAT('Prime: ',P.PrimeTotal,'$ '),''),IF(WC.AfficherSolde,CONCAT('Solde: ',P.Solde,'$'),''), 
				'<br>(',CD.NomLongFR, 
				IF(TRIM(CD.SinEmail)<>'',CONCAT(', <a href=""""mailto:',CD.SinEmail,'"""">Réclamations</a>'),''), 
				IF(TRIM(CD.SinTel)<>'',CONCAT(', ',CD.SinTel),''), 
				IF(TRIM(CD.SinSansFraisTel)<>'',CONCAT(', ',CD.SinSansFraisTel),''), 
			')') AS DescCourtFR,  
			-- CONCAT(C.DescCourtFR, ' - ',P.NoPolice) AS DescCourtFR,  
			CONCAT(C.DescCourtEN, ' - ',P.NoPolice, 
				IF(WC.AfficherPrime OR WC.AfficherSolde,'<br>',''),IF(WC.AfficherPrime,CONCAT('Premium: ',P.PrimeTotal,'$ '),''),IF(WC.AfficherSolde,CONCAT('Balance: ',P.Solde,'$'),''), 
				'<br>(',CD.NomLongEN, 
				IF(TRIM(CD.SinEmail)<>'',CONCAT(', <a href=""""mailto:',CD.SinEmail,'"""">Claims</a>'),''), 
				IF(TRIM(CD.SinTel)<>'',CONCAT(', ',CD.SinTel),''), 
				IF(TRIM(CD.SinSansFraisTel)<>'',CONCAT(', ',CD.SinSansFraisTel),''), 
			')') AS DescCourtEN,  
			CONCAT('Colaps',P.FKFicheClient, '-',P.PoliceNum) AS ColColapse,  
			'' AS TagInfo, 
			REPLACE(REPLACE(F.HTML,'!content',CONCAT('Colaps',P.FKFicheClient, '-',P.PoliceNum)),'&',C.DescCourtFR) AS HTML 
			FROM Polices AS P 
			JOIN Classes AS C 
			  ON C.PKClasse = P.FKClasse 
			left join CieDetails as CD on P.FKCie=CD.PKCieDetail 
			join WebConfig as WC 
			join (SELECT 0 as DF,'<div class=& data-toggle=""""collapse"""" data-target=""""#!content"""">?<div class=""""no-collapsable collapse in"""" id=""""!content"""">\n\r' as HTML union SELECT 1 AS DF, '</div></div>\n\r' as HTML) as F 
			WHERE P.FKStatusPolice IN (3,4) 
			AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoHabitation = CONCAT(""SELECT HE.NoPolice + HE.NoEmplacement/1000 + F.DF AS Profondeur,  
				HE.FKFicheClient,  
				HE.NoPolice,  
				HE.NoEmplacement,  
				CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')),  
				CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML  
				FROM HabiEmplacements AS HE 
				JOIN (SELECT 0 as DF,'   <div>?\n\r' as HTML union SELect 1/10000 AS DF, '</div>\n\r' as HTML) AS F 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
				      FROM HabiEmplacements 
				      GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = HE.DLSequence 
				  AND Sec.FKFicheClient = HE.FKFicheClient 
				  AND Sec.NoPolice = HE.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = HE.FKFicheClient 
				  AND P.PoliceNum = HE.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				AND P.FKFicheClient = "", PKFicheClient); 
		 
SET InfoVehicule = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000 + F.DF AS Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				VehNo,  
				CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')),  
				CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'   <div>?\n\r' as HTML union SELect 1/10000 AS DF, '   </div>\n\r' as HTML) AS F 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoCondPrinc = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000 +0.00001 + F.DF as Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				CONCAT(AV.VehNo,'.1'),  
				CONCAT('Conducteur principal: ',AC.CondNom),  
				CONCAT('Principal driver: ',AC.CondNom),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F 
				JOIN AutoConducteurs AS AC 
				  ON AC.FKFicheClient = AV.FKFicheClient 
				  AND AC.NoPolice = AV.NoPolice 
				  AND AC.DLSequence = AV.DLSequence 
				  AND AC.NoCond = AV.NoCondPrinc 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
				 
 SET InfoCondOcc = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000  +0.00002 + F.DF as Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				CONCAT(AV.VehNo,'.2'), CONCAT('Conducteur occasionnel: ',AC.CondNom),  
				CONCAT('Ocasional driver: ',AC.CondNom),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F 
				JOIN AutoConducteurs AS AC 
				  ON AC.FKFicheClient = AV.FKFicheClient 
				  AND AC.NoPolice = AV.NoPolice 
				  AND AC.DLSequence = AV.DLSequence 
				  AND AC.NoCond IN (IFNULL(AV.NoCondOcc1,0),IFNULL(AV.NoCondOcc2,0),IFNULL(AV.NoCondOcc3,0)) 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoCondExclut = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000  +0.00003 + F.DF as Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				CONCAT(AV.VehNo,'.3'),  
				CONCAT('Conducteur exclut: ',AC.CondNom),  
				CONCAT('Excluded driver: ',AC.CondNom),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F 
				JOIN AutoConducteurs AS AC 
				  ON AC.FKFicheClient = AV.FKFicheClient 
				  AND AC.NoPolice = AV.NoPolice 
				  AND AC.DLSequence = AV.DLSequence 
				  AND AC.NoCond = AV.NoCondSec 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoDocument = CONCAT(""SELECT W.FKPolice + 0.9 AS Profondeur,  
				W.FKFicheClient,  
				W.FKPolice, 
				'',  
				concat('   <a href=\""showfile.php?fid=', FSP.FileID, '&file=''',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'%','%25'),'&','%26'),'#','%23'),'\""','%22'),'<','%3C'),'>','%3E') , '''&fdate=', FSP.FilesDate, '&ftype=', 'application/pdf', '\"">',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'&','&amp;'),'<','&lt;'),'>','&gt;'),'\""','&quot;'),'''','&#39;') , '</a><br>') AS DescFR, 
				concat('   <a href=\""showfile.php?fid=', FSP.FileID, '&file=''',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'%','%25'),'&','%26'),'#','%23'),'\""','%22'),'<','%3C'),'>','%3E') , '''&fdate=', FSP.FilesDate, '&ftype=', 'application/pdf', '\"">',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'&','&amp;'),'<','&lt;'),'>','&gt;'),'\""','&quot;'),'''','&#39;') , '</a><br>') AS DescEN, 
				'' AS ColColapse,  
				'' AS TagInfo, 
				'?' AS HTML 
				FROM WebDocumentClient AS W 
				JOIN FilesSansPapier AS FSP 
				  ON W.FKFicheClient = FSP.FKFicheClient 
				  AND W.FKPolice = FSP.FKPolice 
				  AND W.FileID = FSP.FileID 
				  AND W.FileDate = FSP.FilesDate 
				JOIN Polices AS P 
				  ON P.FKFicheClient = W.FKFicheClient 
				  AND P.PoliceNum = W.FKPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				AND P.FKFicheClient = "", PKFicheClient,"" GROUP BY W.PKWebDocumentClient ""); 
 
SET InfoQuestionnaire= CONCAT(""SELECT cast(P.PoliceNum+0.0000001 as DECIMAL(20,18)) AS Profondeur,  
			P.FKFicheClient,  
			P.PoliceNum,  
			P.NoPolice,  
			CONCAT('<form method=""""post"""" class=""""defaultCol"""" action=""""AssurerQuestion.php"""">', 
				'<input type=""""hidden"""" name=""""FKFicheClient"""" value=' ,P.FKFicheClient, '>', 
				'<input type=""""hidden"""" name=""""PoliceNum"""" value=' ,P.PoliceNum, '>', 
				GROUP_CONCAT('<button  class=""""btn btn-primary"""" name=""""FKQuestionnaire"""" value=' ,WQ.PKQuestionnaire, '>' ,WQ.NomFR, '</button>' ORDER BY WQ.NomFR SEPARATOR ''), 
				'</form>') AS DescCourtFR,  
			CONCAT('<form method=""""post"""" class=""""defaultCol"""" action=""""AssurerQuestion.php"""">', 
				'<input type=""""hidden"""" name=""""FKFicheClient"""" value=' ,P.FKFicheClient, '>', 
				'<input type=""""hidden"""" name=""""PoliceNum"""" value=' ,P.PoliceNum, '>', 
				GROUP_CONCAT('<button  class=""""btn btn-primary"""" name=""""FKQuestionnaire"""" value=' ,WQ.PKQuestionnaire, '>' ,WQ.NomEN, '</button>' ORDER BY WQ.NomFR SEPARATOR ''), 
				'</form>') AS DescCourtEN,  
			'' AS ColColapse,  
			'' AS TagInfo, 
			'?' AS HTML 
			FROM Polices AS P 
			JOIN `WebZoneClientQuestionnaire` AS WQ 
			  ON WQ.`FKQuestionnaireType` = P.`FKClasse` 
			WHERE P.FKStatusPolice IN (3,4) 
			AND P.FKFicheClient = "", PKFicheClient, "" GROUP BY P.FKFicheClient, P.PoliceNum""); 
							   
 SET OrderBy = "" ORDER BY FKFicheClient, PoliceNum, Profondeur ""; 
 
 SET @pRequete = CONCAT(InfoPolice, "" UNION "",InfoVehicule, "" UNION "",InfoCondPrinc, "" UNION "",InfoCondOcc, "" UNION "",InfoCondExclut, "" UNION "", InfoDocument, "" UNION "",InfoHabitation, "" UNION "", InfoQuestionnaire); 
 SET @pRequete = CONCAT('SELECT FKFicheClient, PoliceNum, Profondeur, REPLACE(HTML,''?'',DescCourtFR) AS HTMLFR, ColColapse FROM (',@pRequete ,') AS DTA ', OrderBy); 
 
 PREPARE stmt FROM @pRequete; 
 EXECUTE stmt; 
 DEALLOCATE PREPARE stmt; 
END "}) 'COMPLETE

        'SADZ_11171

        G_DBConnection.AddIndexToTable("TacheReminder", "FKEmployer", "FKEmployer, FKNoMemoOriginal, Actif")

        'SADZ-11004
        G_DBConnection.CreateTableWhitSql("eDocsCreerTache", "CREATE TABLE `eDocsCreerTache` (   
  `PKeDocsCreerTache` INT NOT NULL AUTO_INCREMENT, 
  `FKCieDetail` INT, 
  `TransactionType` VARCHAR(5), 
  PRIMARY KEY (`PKeDocsCreerTache`) 
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
INSERT INTO eDocsCreerTache (FKCieDetail,TransactionType) SELECT PKCieDetail,'PNQ' FROM CieDetails WHERE FKCie=441;", "0", "DATABASE()")

        'SADZ-11380
        AddToDictio("SP_V_FicheClientDetail", New Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc,
   .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)",
   .RoutineDefinition = "BEGIN 
 DECLARE pRequete TEXT;  
 DECLARE pChampsDefault TEXT;  
   
 SET pChampsDefault =""`FC`.`PKFicheClient`                                                                    AS `FC_PKFicheClient`,  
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
	   TRIM(CONCAT(TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,''))))                                   AS Nom_Conj,  
	   TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Cli_Conj_NomComplet,  
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescFR,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescFR,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletFR,  
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescEN,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescEN,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletEN,  
	   CONCAT(`S`.`Code`,LPAD(FC.PKFicheClient,5,'0')) 														   AS CLI_CodeBancaireSuc,  
	   LPAD(FC.PKFicheClient,5,'0') 																		   AS CLI_CodeBancaire,  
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
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescEN`,  
              (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`  
        FROM   `EvrorenPublic`.`CodeNonCSIO`  
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )  
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescFR`,  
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
       TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ', TRIM(IFNULL(C.Nom,''))))                                    AS `Cli_NomComplet`,  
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
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Rue`,'') ),' ',TRIM(IFNULL(`C`.`App`,''))))                                                      AS `Cli_Rue`,  
       `C`.`App`                                                                                               AS `Cli_App`,  
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`,  
       `C`.`Ville`                                                                                             AS `Cli_Ville`,  
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`,  
       `C`.`Province`                                                                                          AS `Cli_Province`,  
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`,  
	   TRIM(CONCAT(TRIM(IFNULL(`C`.`RueSec`,'')),' ',TRIM(IFNULL(`C`.`AppSec`,''))))                            AS `Cli_RueSec`,  
       IFNULL(`C`.`AppSec`,'')                                                                                 AS `Cli_AppSec`,  
       IFNULL(`C`.`RueSec`,'')                                                                                 AS `Cli_RueSansAppSec`,  
       IFNULL(`C`.`VilleSec`,'')                                                                               AS `Cli_VilleSec`,  
       IFNULL(`C`.`CodePostalSec`,'')                                                                          AS `Cli_CodePostalSec`,  
       IFNULL(`C`.`ProvinceSec`,'')                                                                            AS `Cli_ProvinceSec`,  
       TRIM(CONCAT(TRIM(IFNULL(`C`.`VilleSec`,'')),' ',TRIM(IFNULL(`C`.`ProvinceSec`,''))))                    AS `Cli_VilleProvSec`,  
	    `C`.`Pays`                                                                                              AS `Cli_Pays`,  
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
`M`.`Nom`		AS M_Nom,  
`M`.`Rue`		AS M_Rue,  
`M`.`Ville`		AS M_Ville,  
`M`.`CPostal`		AS M_CPostal,  
`M`.`Province`		AS M_Province,  
`M`.`Contact`		AS M_Contact,  
`M`.`Courriel`		AS M_Courriel,  
`M`.`Telephone`		AS M_Telephone,  
`M`.`Commentaire`	AS M_Commentaire,  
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
       `S`.`TauxInteret`										       AS `Suc_TauxInteret`, 
       `S`.`FrequenceInteret`										       AS `Suc_FrequenceInteret`, 
       `S`.`Seuil`											       AS `Suc_Seuil`, 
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
        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`,  
       (SELECT GROUP_CONCAT(DISTINCT TRIM(CONCAT(CliT.Prenom, ' ', CliT.Nom)) SEPARATOR ' & ') FROM Clients AS CliT WHERE CliT.Active AND CliT.FKFicheClient=FC_PKFicheClient GROUP BY CliT.FKFicheClient)  AS `Cli_ToutClient`"";  
          
        SET pRequete = ""FROM   `FicheClient` `FC`  
                        LEFT JOIN `Clients` `C`  
                          ON `FC`.`FKClient` = `C`.`PKClient`  
						LEFT JOIN `Clients` `A`  
						  ON `FC`.`FKAssure` = `A`.`PKClient`  
						LEFT JOIN `Clients` AS Con  
						  ON FC.PKFicheClient = Con.FKFicheClient  
						  AND Con.FKRelIndividu = 3  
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
						LEFT JOIN `LstSalutation` `Sa_Con`  
						  ON `Sa_Con`.`Code` = `Con`.`CodeSalut`  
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
END"}) 'COMPLETE

        'SADZ-11193
        G_DBConnection.AddColumnToTable("FileFusionList", "LastModified", "ALTER TABLE `FileFusionList` ADD COLUMN `LastModified` TIMESTAMP ON UPDATE CURRENT_TIMESTAMP NULL AFTER `UpdateDate`;", True, "DATABASE()")

        'SADZ-11011
        UpdateRapportTable.UpdateTable("payable_producteur", "	O.FKClient AS FKFicheClient,      
	TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,      
	TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,      
	CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,      
	Ci.NomCourtFR AS Ci_NomCourtFR,      
	Ci.NomCourtEN AS Ci_NomCourtEN,      
	O.NoIARD,      
	O.FkPolice,      
	M.CodeModule,      
	O.NumOperation,      
	Cl.DescCourtFR AS Cl_DescCourtFR,      
	Cl.DescCourtEN AS Cl_DescCourtEN,      
	LCSC.GroupeDescFR AS LCSC_GroupeDescFR,      
	LCSC.GroupeDescEN AS LCSC_GroupeDescEN,      
	O.DateOp,      
	O.DateEff,      
	O.MontantBrut,      
	O.MontantTaxe AS MontantTaxe,      
	IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,      
	O.TauxComiProd,      
	PP.PartPaye,      
	ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,      
	MontantComiComp - ROUND(      
	IF(Ci.HisCIME, O.MontantComiProd,      
	IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,      
	IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,      
	IFNULL(FCA.Montant, 0) AS FDCabinet,      
	ROUND(      
	IF(Ci.HisCIME, O.MontantComiProd,      
	IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,      
	SUM(IFNULL(F.Montant, 0)) AS FD,      
	round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2) AS Hon,      
	ROUND(      
	IF(Ci.HisCIME, O.MontantComiProd,      
	IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,      
	IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -       
	ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable,      
	ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent,      
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2) AS CommN5pour,      
	IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0) AS PourN5pour,     
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2) AS CommR2pour,      
	IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2) AS PourR2pour,   
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075),2) AS CommR075pour,      
	IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,0.75) AS PourR075pour,  
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*if(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2) AS CommCommN5pour,  
	IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0   ),0) AS PourCommN5pour,  
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2) AS CommCommR2pour,  
	IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2   ),0) AS PourCommR2pour,  
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2) AS CommCommR075pour,  
	IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,0.75),0) AS PourCommR075pour,  
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2) AS CommAutreN5pour,  
	IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0,IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0   )) AS PourAutreN5pour,  
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2) AS CommAutreR2pour,  
	IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0,IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2   )) AS PourAutreR2pour,  
	ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2) AS CommAutreR075pour,  
	IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0,IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,0.75)) AS PourAutreR075pour ", UpdateRapportCol.SelectColumns)

        ' Footer row of payable_producteur. It has the same column names as the select list above,
        ' though Commission, FD and Hon come before the cabinet columns here and after them there.
        ' When HisCIME is false and the rate differs from MontantComiComp, Commission chains
        ' gross, rate, TauxComiProd and PartPaye: 1000 at 15 % gives 150, then 60 % of that gives
        ' 90, then 50 % gives 45.00, leaving a CommissionCabinet of 150 - 45 = 105. Effective
        ' dates before DateFinTauxNouvelle put 5 % in the N5 columns; later dates put 2 % and 0.75
        ' % in the R columns.
        UpdateRapportTable.UpdateTable("payable_producteur", "Count(*) AS FKFicheClient,     
'' AS Cli_NomComplet,     
'' AS Cli_NomCompletInvert,     
'' AS Prod_NomComplet,     
'' AS Ci_NomCourtFR,     
'' AS Ci_NomCourtEN,     
'' AS NoIARD,     
'' AS FkPolice,     
'' AS CodeModule,     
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
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,     
SUM(IFNULL(F.Montant, 0)) AS FD,     
SUM(round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2)) AS Hon,     
SUM(MontantComiComp - ROUND(     
IF(Ci.HisCIME, O.MontantComiProd,     
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,     
SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,     
SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,     
SUM(ROUND(     
IF(Ci.HisCIME, O.MontantComiProd,     
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,     
SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -      
ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable,     
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent,     
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2)) AS CommN5pour,     
null AS PourN5pour,     
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2)) AS CommR2pour,     
null AS PourR2pour,     
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075),2)) AS CommR075pour,     
null AS PourR075pour,  
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2)) AS CommCommN5pour,  
5 AS PourCommN5pour,  
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2)) AS CommCommR2pour,  
2 AS PourCommR2pour,  
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2)) AS CommCommR075pour,  
0.75 AS PourCommR075pour,  
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2)) AS CommAutreN5pour,  
5 AS PourAutreN5pour,  
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2)) AS CommAutreR2pour,  
2 AS PourAutreR2pour,  
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2)) AS CommAutreR075pour,  
0.75 AS PourAutreR075pour ", UpdateRapportCol.FooterSum)

        ' Adds the Marché dispensé risk class type only when no row already uses the merge field
        ' @MarcheDisp@. The check looks only at ChampFusion, so a row renamed in its descriptions
        ' but keeping that field still blocks the insert, and a rerun adds nothing.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM CommClasseRisqueType WHERE ChampFusion='@MarcheDisp@';", 1) = 0 Then
            ' Both descriptions receive the same French text. The flags and CustomOrder are given
            ' as quoted strings, which MySQL converts when the target columns are numeric, so '0',
            ' '1' and '9' are stored as 0, 1 and 9. ChampFusion here must stay identical to the
            ' value tested just above, or every run inserts another row.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `CommClasseRisqueType` (`DescFR`, `DescEN`, `HasExtraDesc`, `ChampFusion`, `CustomOrder`, `ShowDefault`, `Actif`) VALUES('Marché dispensé','Marché dispensé','0','@MarcheDisp@','9','1','1');")
        End If

    End Sub
End Module
