Imports FonctionsBaseDeDonnees
Imports FonctionCSharp
Partial Public Module Changement_1_13

    ''' <summary>
    ''' Every statement in this step is written to be a no-op on a rerun: each UPDATE filters on the
    ''' very value it overwrites. The stored procedure is described in a Routine and handed to
    ''' AddToDictio rather than executed here.
    ''' </summary>
    Private Sub ChangementDavid_1_13_56()
        ' The WHERE matches only the UpdateDate value that this same statement replaces. So once
        ' the row is updated it no longer qualifies, and running the step again changes nothing.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE DownloadConfig SET RIIRenvers= 0, UpdateDate='2017-04-12' WHERE UpdateDate='1735-01-01';")
        ' Fills CodeIBM for this one company key only while the code is still blank, so an
        ' existing code is never overwritten.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM450PRMUTU' WHERE CodeIBM='' AND PKCie=364;")

        ' The Routine starts from Nothing and has its four fields filled in. It is then registered
        ' under the procedure name through AddToDictio.
        Dim Routine As Routine = Nothing
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        ' These five parameters are the ones the definition below reads. pWhere and pGroup are
        ' appended verbatim after the FROM clause, so the caller must include the WHERE and GROUP
        ' BY keywords itself.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT, pFicheClient INT)"
        ' The temporary tables are dropped first, so a second call in the same session starts from
        ' empty tables. Inside this VB literal "" becomes a single double quote, which is why the
        ' SQL strings use double quotes. Both temp tables are filtered on pFicheClient, but
        ' Polices itself is not. Rows of other clients find no NP or NS match and get the all-zero
        ' colour strings. Because UNION removes duplicate pairs, NbProp is 1 whenever any of the
        ' three property tables has the policy. pFicheClient is spliced into the column list as
        ' the constant SubRequestFicheClient.
        Routine.RoutineDefinition = "BEGIN   
DECLARE pRequete TEXT;   
DECLARE pChampsDefault TEXT;   
   
DROP TEMPORARY TABLE IF EXISTS  SinistreTemp;  
CREATE TEMPORARY TABLE SinistreTemp (`FKFicheClient` INT(11),  
  `NoPolice` INT(11),  
  `NbSin` INT(11),  
  INDEX (`FKFicheClient`, `NoPolice`));  
   
INSERT INTO SinistreTemp (FKFicheClient,NoPolice,NbSin) (SELECT `FKFicheClient`, `NoPolice`, COUNT(`FKFicheClient`) AS `NbSin`   
                      FROM `Sinistres` WHERE Sinistres.FKFicheClient = pFicheClient  
                      GROUP BY `FKFicheClient`,`NoPolice`);  
   
DROP TEMPORARY TABLE IF EXISTS  FaceTemp;  
CREATE TEMPORARY TABLE FaceTemp (`FKFicheClient` INT(11),  
  `NoPolice` INT(11),  
  `NbProp` INT(11),  
  INDEX (`FKFicheClient`, `NoPolice`));  
    
INSERT INTO FaceTemp (FKFicheClient, NoPolice, NbProp)  (SELECT AHCP.`FKFicheClient` AS `FKFicheClient`,  
                      AHCP.`NoPolice` AS `NoPolice`,  
                      COUNT(AHCP.`FKFicheClient`) AS `NbProp`  
                      FROM ((SELECT AP.`FKFicheClient` AS `FKFicheClient`,AP.`NoPolice` AS `NoPolice` FROM `AutoProp` AS AP WHERE AP.FKFicheClient = pFicheClient) UNION   
                            (SELECT HP.`FKFicheClient` AS `FKFicheClient`,HP.`NoPolice` AS `NoPolice` FROM `HabiProp` AS HP WHERE HP.FKFicheClient = pFicheClient) UNION   
                            (SELECT CP.`FKFicheClient` AS `FKFicheClient`,CP.`NoPolice` AS `NoPolice` FROM `CommProp` AS CP WHERE CP.FKFicheClient = pFicheClient)) AS AHCP  
                      GROUP BY AHCP.`FKFicheClient`,AHCP.`NoPolice`);  
    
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
`CI`.`Couleur`           AS `CI_Couleur`,     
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
TRIM(Concat(`C`.`Prenom`, ' ' ,`C`.`Nom`))   AS `A_NomAssurer`,    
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
          LEFT JOIN FaceTemp AS `NP`   
            ON  `P`.`FKFicheClient` = `NP`.`FKFicheClient` AND  `P`.`PoliceNum` = `NP`.`NoPolice`        
          LEFT JOIN SinistreTemp AS `NS`   
            ON `P`.`FKFicheClient` = `NS`.`FKFicheClient`   
            AND `P`.`PoliceNum` = `NS`.`NoPolice` 
	  LEFT JOIN `Clients` `C` 
            ON `P`.`FKAssure` = `C`.`PKClient`"");                          
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere, ""  "",pGroup);         ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere, ""  "",pGroup);        END IF;                      
PREPARE stmt FROM @pRequete;   
  EXECUTE stmt;       
 
  END"
        ' The name given here is the one the report Tables fields refer to. It must match exactly.
        AddToDictio("SP_V_DetailsPolicesAvecCouleurs", Routine)

    End Sub

    ''' <summary>
    ''' Maxime's changes run before David's.
    ''' </summary>
    Private Sub Changement_1_13_62()
        ChangementMaxime_1_13_62()
        ChangementDavid_1_13_62()
    End Sub
    Private Sub ChangementDavid_1_13_62()
        ' The backslash-quote inside COMMENT is MySQL's escaped apostrophe. The UPDATE is part of
        ' the same SQL as the ALTER, so licence 7 gets AccessTAPI=1 in the same run that adds the
        ' column.
        G_DBConnection.AddColumnToTable("Licences", "AccessTAPI", "ALTER TABLE `Licences` ADD COLUMN `AccessTAPI` TINYINT(1) DEFAULT 0 NULL  COMMENT 's\'ils ont des lignes avec TAPI' AFTER `AccessB2B2C`;UPDATE `Licences` SET AccessTAPI=1 WHERE ID=7;", True, "DATABASE()")
        ' Only F codes still at GroupEncaisser=0 are changed, so a rerun finds no rows.
        ' FKTypeCommission is set only on those rows.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `LstCodeSousCodes` SET `GroupEncaisser`=1, FKTypeCommission=2 WHERE CODE ='F' AND `GroupEncaisser`=0;")
    End Sub
    ''' <summary>
    ''' Defines a procedure that totals annual premium and commission per class, split by FKMode: 1
    ''' counts as Agence and 2 as Direct. It then inserts the somPolVigueurFC report that reads this
    ''' procedure, creates task-list tables and columns, and sets report descriptions.
    ''' </summary>
    Private Sub ChangementMaxime_1_13_62()
        Dim Routine As Routine = Nothing
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        Routine.RoutineVariables = "(pWhere TEXT)"
        ' Only statuses N and R that are active are counted. A policy whose FKMode is neither 1
        ' nor 2 adds zero to all four sums. For a class with a mode-1 policy (premium 1000,
        ' commission 150) and a mode-2 policy (600, 60), the result is Agence 1000,
        ' CommissionAgence 150, Direct 600 and CommissionDirect 60. A non-empty pWhere is wrapped
        ' in AND ( ... ). A filter like "P.FKCie=3 OR P.FKCie=4" therefore stays inside the status
        ' condition instead of bypassing it.
        Routine.RoutineDefinition = "BEGIN
    DECLARE RequeteAvWhere TEXT;
    DECLARE RequeteApWhere TEXT;
SET RequeteAvWhere = ""
SELECT DescLongFR, DescLongEN, 
SUM(IF(P.FKMode = 1, P.PrimeAnnuel, 0)) AS Agence, 
SUM(IF(P.FKMode = 1, P.CommissionMontant, 0)) AS CommissionAgence, 
SUM(IF(P.FKMode = 2, P.PrimeAnnuel, 0)) AS Direct,
SUM(IF(P.FKMode = 2, P.CommissionMontant, 0)) AS CommissionDirect
FROM Classes AS C
JOIN Polices AS P ON P.FKClasse = C.PKClasse
JOIN FicheClient AS FC ON FC.PKFicheClient = P.FKFicheClient
JOIN lstStatusPolice LSP ON LSP.PKStatusPolice = P.FKStatusPolice
WHERE LSP.Code IN ('N', 'R') AND LSP.Active = 1""; 


SET RequeteApWhere = "" GROUP BY C.PKClasse;"";

  IF TRIM(pWhere) = """" THEN SET @pRequete = CONCAT(RequeteAvWhere,"" "",RequeteApWhere);
          ELSE SET @pRequete = CONCAT(RequeteAvWhere,"" AND ("",pWhere,"") "",RequeteApWhere);
          END IF;
          
          PREPARE stmt FROM @pRequete;

  EXECUTE stmt;
    END"
        ' The report row inserted next names this procedure in its Tables field.
        AddToDictio("SP_V_SumClasseAgenceDirect", Routine)

        Call G_DBConnection.addRapport("somPolVigueurFC", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','somPolVigueurFC','Sommaire polices en vigueurs selon producteur client','Summary of actives policies','Sommaire polices en vigueur par assureur selon producteur de la fiche (prime annualisée)','Summary policies in force by insurer (annualized premium)','DescLongFR,DescLongEN,Agence,CommissionAgence,Direct,CommissionDirect','','GLFournisseurClient.Name, \r\nGLPaiementMethod.NameFR, \r\nGLPaiementMethod.NameEN, \r\nNoCheque, \r\nAmount, \r\nDateOperation,\r\nFKGLPaiementMethod, \r\nIFNULL(GLCode.FKGLGestion, Destination.FKGLGestion) AS FKGLGestion, \r\nGLOperationDepot.FKGLCode, \r\nGLOperation.FKCodeDestination, \r\nPKGLOperationDepot','SP_V_SumClasseAgenceDirect','LSP.Code IN (\'N\', \'R\') AND LSP.Active = 1','GROUP BY Classes.PKClasse','','LIMIT 18446744073709551615','Direct;SUM(Direct),CommissionDirect;SUM(CommissionDirect),Agence;SUM(Agence),CommissionAgence;SUM(CommissionAgence)','','',NULL,'Producteur,Sous-Agent,User,TypePol,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'P.FKSuccursales','P.FKModule','','','','','FC.FKEmploye','',NULL,'','P.FKCie','P.FKGenre','',NULL,NULL,'1','ResultatPoliceEnVigueur','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2013-10-29 10:55:01');")

        ' The statement has no table-level charset clause, so each text column declares utf8 and
        ' utf8_unicode_ci itself.
        Call G_DBConnection.CreateTableWhitSql("B2B2CActionDone",
        "CREATE TABLE `B2B2CActionDone`(  
  `PKB2B2CActionDone` INT(11) NOT NULL AUTO_INCREMENT,
  `Poste` VARCHAR(11) CHARSET utf8 COLLATE utf8_unicode_ci,
  `URL` VARCHAR(250) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Extra` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKB2B2CActionDone`)
);", "0", "DATABASE()")


        ' Each report gets the same French text in DescFR and DescTxtFR, and the same English text
        ' in DescEN and DescTxtEN.
        UpdateRapportTable.UpdateTable("NoActivePolice", "Aucune police active", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("NoActivePolice", "No active policy", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("NoActivePolice", "Aucune police active", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("NoActivePolice", "No active policy", UpdateRapportCol.DescTxtEN)
        UpdateRapportTable.UpdateTable("ConcilBankAssu", "Conciliation Assureur (nouveau)", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("ConcilBankAssu", "Insurer conciliation (new)", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("ConcilBankAssu", "Conciliation Assureur (nouveau)", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("ConcilBankAssu", "Insurer conciliation (new)", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("FirstYear", "Montant première année", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("FirstYear", "Amount first year", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("FirstYear", "Montant première année", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("FirstYear", "Amount first year", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("PhoneChange", "Numéro de téléphone changé", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("PhoneChange", "Phone number change", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("PhoneChange", "Numéro de téléphone changé", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("PhoneChange", "Phone number change", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("somPolVigueurFC", "Sommaire polices en vigueurs selon producteur fiche Client", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("somPolVigueurFC", "Summary current policies according to producer customer record", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("somPolVigueurFC", "Sommaire polices en vigueur par assureur selon producteur de la fiche Client (prime annualisée)", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("somPolVigueurFC", "Summary policies in force by insurer according to producer of the record Customer (annualized premium)", UpdateRapportCol.DescTxtEN)

        ' ClosingOf is a nullable INT with no default, so existing tasks get NULL.
        G_DBConnection.AddColumnToTable("Taches", "ClosingOf", "ALTER TABLE `Taches` ADD COLUMN `ClosingOf` INT(11) NULL AFTER `InformWhenCompleted`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("EmployesPreference", "ShowCCEmail", "ALTER TABLE `EmployesPreference` ADD COLUMN `ShowCCEmail` TINYINT(1) DEFAULT 0 NULL AFTER `AppendTacheNote`;", True, "DATABASE()")

        ' CustomOrder in this table is the column that four of the TacheListOrderBy sort strings
        ' below refer to.
        G_DBConnection.CreateTableWhitSql("TacheSousTypeOrder",
                                          "CREATE TABLE `TacheSousTypeOrder`(  
  `PKTacheSousTypeOrder` INT(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT(11),
  `FKSousType` INT(11),
  `CustomOrder` INT(11),
  PRIMARY KEY (`PKTacheSousTypeOrder`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

        ' A single ALTER adds all three filter columns, keyed on TacheTypeFilter. They must stay
        ' in this order because each is placed AFTER the one before it.
        G_DBConnection.AddColumnToTable("EmployesPreference", "TacheTypeFilter", "ALTER TABLE `EmployesPreference`   
  ADD COLUMN `TacheTypeFilter` INT(11) NULL AFTER `TacheSousType`,
  ADD COLUMN `TacheSousTypeFilter` INT(11) NULL AFTER `TacheTypeFilter`,
  ADD COLUMN `FilterTacheList` TINYINT(1) DEFAULT 0 NULL AFTER `TacheSousTypeFilter`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("EmployesPreference", "FKTacheListOrderBy", "ALTER TABLE `EmployesPreference`
ADD COLUMN `FKTacheListOrderBy` INT(11) DEFAULT 1 NULL AFTER `FilterTacheList`;", True, "DATABASE()")

        ' The six inserts are part of the same SQL as the CREATE TABLE. Each OrderBy value is a
        ' complete ORDER BY clause stored as text.
        G_DBConnection.CreateTableWhitSql("TacheListOrderBy", "CREATE TABLE `TacheListOrderBy`(  
  `PKTacheListOrderBy` INT(11) NOT NULL AUTO_INCREMENT,
  `DisplayFR` VARCHAR(200),
  `DisplayEN` VARCHAR(200),
  `OrderBy` VARCHAR(200),
  PRIMARY KEY (`PKTacheListOrderBy`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
insert into `TacheListOrderBy` (`DisplayFR`, `DisplayEN`, `OrderBy`) values('Plus récent au moin récent','Newest to oldest','ORDER BY ArchiveTache, DatePour DESC');
insert into `TacheListOrderBy` (`DisplayFR`, `DisplayEN`, `OrderBy`) values('Moin récent au plus récent','Oldest to newest','ORDER BY ArchiveTache, DatePour ASC');
insert into `TacheListOrderBy` (`DisplayFR`, `DisplayEN`, `OrderBy`) values('Plus récent au moin récent et ordre personnalisé','Newest to oldest and custom order','ORDER BY ArchiveTache, DatePour DESC, CustomOrder');
insert into `TacheListOrderBy` (`DisplayFR`, `DisplayEN`, `OrderBy`) values('Moin récent au plus récent et ordre personnalisé','Oldest to newdest and custom order','ORDER BY ArchiveTache, DatePour ASC, CustomOrder');
insert into `TacheListOrderBy` (`DisplayFR`, `DisplayEN`, `OrderBy`) values('Ordre personnalisé et moin récent au plus récent','Custom order and oldest to newdest','ORDER BY ArchiveTache, CustomOrder, DatePour ASC');
insert into `TacheListOrderBy` (`DisplayFR`, `DisplayEN`, `OrderBy`) values('Ordre personnalisé et plus récent au moin récent','Custom order and newest to oldest','ORDER BY ArchiveTache, CustomOrder, DatePour DESC');", "0", "DATABASE()")

        ' Only the first row returned is tested. If it still contains ArchiveTache, the REPLACE
        ' strips "ArchiveTache," from every row. For example, "ORDER BY ArchiveTache, DatePour
        ' DESC" becomes "ORDER BY  DatePour DESC", which is still valid. An empty table yields the
        ' default "", so nothing runs. After one pass the test fails, so reruns do nothing.
        If G_DBConnection.GetDataScalar("SELECT OrderBy FROM TacheListOrderBy LIMIT 1", "").ToString.Contains("ArchiveTache") Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE TacheListOrderBy SET OrderBy = REPLACE(OrderBy,'ArchiveTache,','')")
        End If
    End Sub

    ''' <summary>
    ''' Version 1.13.70 has only Zenmelia's changes.
    ''' </summary>
    Private Sub Changement_1_13_70()
        ChangementZenmelia_1_13_70()
    End Sub

End Module
