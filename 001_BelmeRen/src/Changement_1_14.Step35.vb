' Upgrades the database schema and the stored report definitions for one version step, all through
' G_DBConnection. Changement_1_14_35 is the entry point and runs two private groups of changes one
' after the other. The groups add columns and a table, convert stored code values and register a
' stored procedure. They also hand new report SQL fragments to UpdateRapportTable.UpdateTable,
' passing the report Ident, the new text and the UpdateRapportCol part that the text belongs to.
' Within each group, some ALTER statements place new columns AFTER columns added just before them,
' so the statements must keep their order.
Partial Public Module Changement_1_14

  ''' <summary>
  ''' Runs the ChangementMaxime group before the ChangementDavid group; each group only touches its
  ''' own tables and report parts.
  ''' </summary>
  Private Sub Changement_1_14_35()
    ChangementMaxime_1_14_35()
    ChangementDavid_1_14_35()

  End Sub

  ''' <summary>
  ''' Adds the type column that the GCR bordereau reads, fixes the orphan-client report, clones a
  ''' policy-line summary report, and adds a branch flag.
  ''' </summary>
  Private Sub ChangementDavid_1_14_35()

    ' Replaces the column list of the GCR bordereau, which now also selects CP.TypeGCR and
    ' CP.MontantCautionGCR. REPLACE collapses a double space left by one empty address part, for
    ' example '12 Main' + '' + 'Laval' gives '12 Main  Laval', which becomes '12 Main Laval'. The
    ' Prime column strips the Flex percentage: Prime 1100 with Flex 10 gives ROUND(1100/1.10) =
    ' 1000.
    UpdateRapportTable.UpdateTable("BorderoEmtGCR",
                                   "C.`Rue`, 
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')), ' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, 
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, 
TRIM(IFNULL(CC.App,'')) AS AppChantier, 
TRIM(IFNULL(CC.Ville,'')) AS VilleChantier,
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
CP.`LimParSin`, 
CP.`LimParYear`, 
CP.`Franchise`, 
CP.`NbRepresentant`, 
CAST(P.`DateEffective` AS DATE) AS `DateEffective`, 
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, 
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, 
CP.`Flex`, 
CP.`PrimeAnnuel`, 
CP.TypeGCR, 
CP.MontantCautionGCR, 
P.PrimeAnnuel AS AnnuelPolice, 
SUM(O.`MontantBrut`) AS MontantBrut, 
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, 
SUM(O.`MontantTaxe`) AS MontantTaxe, 
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, 
SUM(O.`MontantComiComp`) AS MontantComiComp, 
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`",
                                   UpdateRapportCol.SelectColumns)


    ' The AFTER clause needs MontantCautionGCR to exist already. The trailing UPDATE then sets
    ' every existing CommProp row to the same type text as the default.
    G_DBConnection.AddColumnToTable("CommProp", "TypeGCR", "ALTER TABLE `CommProp` ADD COLUMN `TypeGCR` VARCHAR(100) DEFAULT 'Quebec Home Warranty Bond' NULL AFTER `MontantCautionGCR`;UPDATE CommProp SET TypeGCR='Quebec Home Warranty Bond';", True, "DATABASE()")

    ' Stores the FROM/WHERE part of the Orphen report, with {0} left in the text as a placeholder.
    ' Rows are grouped by client file and keep only files where Auto + Habi equals 1. For example,
    ' a file with one auto policy and no home policy is kept, but a file with both is dropped.
    ' Only policies with status 3, 4 or 6 and an orphan genre are counted.
    UpdateRapportTable.UpdateTable("Orphen",
                                   "Polices AS P 
LEFT JOIN Clients AS C 
  ON C.PKClient = P.FKClient 
LEFT JOIN FicheClient AS FC 
  ON FC.PKFicheClient = P.FKFicheClient 
JOIN Genres AS G 
  ON G.PKGenre = P.FKGenre 
WHERE FKStatusPolice IN (3,4,6) 
  AND G.Orphelin 
  AND P.FKFicheClient IN (SELECT FKFicheClient FROM Polices AS P JOIN Genres AS G ON G.PKGenre = P.FKGenre WHERE FKStatusPolice IN (3,4,6) AND G.Orphelin  AND {0}) 
GROUP BY P.FKFicheClient 
HAVING (Auto + Habi) = 1;",
                                   UpdateRapportCol.Tables)

    ' Lists the filter controls the Orphen report offers: date, due date, module and branch.
    UpdateRapportTable.UpdateTable("Orphen",
                                   "Date,DateEch,Module,Succursale",
                                   UpdateRapportCol.UI)

    ' The module and branch filters of Orphen are applied to the client file's FKModule and FKSucc
    ' columns, not to the policy's.
    UpdateRapportTable.UpdateTable("Orphen",
                                   "FC.FKModule",
                                   UpdateRapportCol.ChampModuleName)

    UpdateRapportTable.UpdateTable("Orphen",
                                   "FC.FKSucc",
                                   UpdateRapportCol.ChampSuccName)

    ' Inserts the new report only when no SommaireLignePol row exists yet, so running this step
    ' again adds no duplicate.
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `Rapports` WHERE Ident= 'SommaireLignePol';", 1) = 0 Then
      ' Clones every SommaireAPGAMF row, one per FKCabinet, keeping its tables, filters and
      ' options. It overrides the identifiers, descriptions, visible columns, select list and a
      ' per-genre GROUP BY. If SommaireAPGAMF is absent, nothing is inserted.
      G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` ( 
  `FKCabinet`, 
  `Ident`, 
  `DescFR`, 
  `DescEN`, 
  `DescTxtFR`, 
  `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKCategorieVie`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
) 
SELECT 
  `FKCabinet`, 
  'SommaireLignePol' AS `Ident`, 
  'Sommaire par Ligne police' AS `DescFR`, 
  'Summary by policy line' AS `DescEN`, 
  'Sommaire par Ligne police' AS `DescTxtFR`, 
  'Summary by policy line' AS `DescTxtEN`, 
  'Cl_Classe,Cl_DescCourtFR,Cl_DescCourtEN,Cl_DescLongFR,Cl_DescLongEN,G_Genre,G_DescCourtFR,G_DescCourtEN,G_DescLongFR,G_DescLongEN,MontantPrime,MontantComm' AS `ChampsVisibleDefault`, 
  'Cl_Classe,Cl_DescCourtFR,Cl_DescCourtEN,Cl_DescLongFR,Cl_DescLongEN,G_Genre,G_DescCourtFR,G_DescCourtEN,G_DescLongFR,G_DescLongEN,MontantPrime,MontantComm' AS `ChampsTotalDispo`, 
  'Cl.Classe                            AS Cl_Classe,  
Cl.DescCourtFR                       AS Cl_DescCourtFR,  
Cl.DescCourtEN                       AS Cl_DescCourtEN,  
Cl.DescLongFR                        AS Cl_DescLongFR,  
Cl.DescLongEN                        AS Cl_DescLongEN,  
G.Genre                              AS G_Genre,  
G.DescCourtFR                        AS G_DescCourtFR,  
G.DescCourtEN                        AS G_DescCourtEN,  
G.DescLongFR                         AS G_DescLongFR,  
G.DescLongEN                         AS G_DescLongEN,  
SUM(O.MontantBrut) 			 AS MontantPrime,  
SUM(O.MontantComiComp) 		 AS MontantComm' AS `SelectColumns`, 
  `Tables`, 
  `Where`, 
  'GROUP BY G.PKGenre' AS `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampFKCategorieClient`, 
  `ChampFKCategorieVie`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  NOW() AS `Updatedate` 
FROM 
  `Rapports` 
WHERE Ident= 'SommaireAPGAMF';")
    End If


    ' Fills an empty LE from LF in both AutoProp and HabiProp; rows that already have an LE keep
    ' it.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE AutoProp SET LE=LF WHERE LE IS NULL;UPDATE HabiProp SET LE=LF WHERE LE IS NULL;")
    ' The new branch flag defaults to 0 for existing and new rows.
    G_DBConnection.AddColumnToTable("Succursales", "RenouProdCliVersPol", "ALTER TABLE `Succursales` ADD COLUMN `RenouProdCliVersPol` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")


  End Sub

  ''' <summary>
  ''' Adds payment-link columns, registers a transaction stored procedure, converts home-location
  ''' codes from digits to letters, and updates several reports and settings.
  ''' </summary>
  Private Sub ChangementMaxime_1_14_35()

    ' FKVersement must be added before DateOpVersement, because the next statement places its
    ' column AFTER FKVersement.
    G_DBConnection.AddColumnToTable("Operation", "FKVersement", "ALTER TABLE `Operation` ADD COLUMN `FKVersement` INT NULL AFTER `DateComHistCreer`;", True, "DATABASE()")

    G_DBConnection.AddColumnToTable("Operation", "DateOpVersement", "ALTER TABLE `Operation` ADD COLUMN `DateOpVersement` DATETIME NULL AFTER `FKVersement`;", True, "DATABASE()")

    G_DBConnection.AddColumnToTable("Factures", "VersementPartiel", "ALTER TABLE `Factures` ADD COLUMN `VersementPartiel` INT(11) NULL AFTER `VersementSelectionne`;", True, "DATABASE()")

    ' Describes a stored procedure that builds one SELECT from its four text arguments and runs it
    ' as a prepared statement.
    Dim R As Routine
    R = New Routine
    R.ChangeTab = False
    R.RoutineType = e_RoutineType.StoredProc
    ' pWhere, pGroup and pOrder are pasted verbatim after the FROM part, so callers must include
    ' their own WHERE, GROUP BY and ORDER BY keywords. They must pass '' rather than NULL, since
    ' MySQL CONCAT returns NULL when any argument is NULL.
    R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' Doubled quotes in the VB literal become single double-quotes in the SQL. When pChamps trims
    ' to empty, the default column list is used; it includes a set of paid and error amounts fixed
    ' at 0.00, and SoldeAcompte is sign-flipped.
    R.RoutineDefinition = "BEGIN  
DECLARE pRequete TEXT; 
DECLARE pChampsDefault TEXT; 
 
SET pChampsDefault = "" P.`FKCabinet` AS `Cabinet`, 
  P.`PKPolice`, 
  P.`FKSuccursales`    AS `Succursale`, 
  P.`FKFicheClient`    AS `FKFicheClient`, 
  P.`FKFinancier`      AS `FKFinancier`, 
  P.`NoContractFinancement`,  
  P.`PoliceNum`        AS `Pol #`, 
  P.`SoldeHon`         AS `Hon.`, 
  P.`SoldeHon1`        AS `Hon1`, 
  P.`SoldeHon2`        AS `Hon2`, 
  (P.`SoldePrime` + P.`SoldeTax`) AS `Prime + taxe`, 
  P.`SoldeNonTax`      AS `Non Taxable`, 
  P.`SoldePrime`       AS `SoldePrime`, 
  P.`SoldeAcompte` * -1     AS `SoldeAcompte`, 
  P.`SoldeTax`         AS `SoldeTax`, 
  P.`Solde`            AS `solde`, 
  P.`NoPolice`         AS `NoPolice`, 
  LM.`CodeFR`           AS `codeFR`, 
  LM.`CodeEN`           AS `codeEn`, 
  P.`FKGenre`          AS `FKGenre`, 
  P.`FKEmployer`       AS `FKEmployer`, 
  P.`FKCie`            AS `FKCie`, 
  P.`FKClasse`         AS `FKClasse`, 
  P.`TaxeTaux`         AS `TaxeTaux`, 
  P.`SoldeFraisDivers` AS `SoldeFraisDivers`, 
  P.`FKStatusPolice`   AS `FKStatusPolice`, 
  CD.`NomCourtFR`    AS `NomCieFR`, 
  CD.`NomCourtEN`    AS `NomCieEN`, 
  TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS `NomComplet`, 
  0.00                         AS `FraisDiversPaye`, 
  0.00                         AS `FraisDiversPayeErr`, 
  0.00                         AS `HonPaye`, 
  0.00                         AS `PrimeTaxePaye`, 
  0.00                         AS `NonTaxablePaye`, 
  0.00                         AS `PrimePaye`, 
  0.00                         AS `TaxePaye`, 
  0.00                         AS `HonPayeErr`, 
  0.00                         AS `PrimeTaxePayeErr`, 
  0.00                         AS `NonTaxablePayeErr`, 
  0.00                         AS `PrimePayeErr`, 
  0.00                         AS `TaxePayeErr`, 
  0.00                         AS `NonTaxablePayeModed`, 
  0.00                         AS `PrimePayeModed`, 
  0.00                         AS `TaxePayeModed`, 
  0.00                         AS `AroundissementPaye`, 
  0.00                         AS `AroundissementPayeErr`""; 
 
SET pRequete = ""FROM `Polices` AS P
				JOIN `LstMode` AS LM
				  ON P.`FKMode` = LM.`PKMode`
				LEFT JOIN `Clients` AS C
				  ON C.`PKClient` = P.`FKClient`
				LEFT JOIN `CieDetails` AS CD
				  ON CD.`PKCieDetail` = P.`FKCie`""; 
 
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
          END IF; 
           
          PREPARE stmt FROM @pRequete; 
 
  EXECUTE stmt; 
END"
    ' Registers the routine definition with AddToDictio under the procedure name.
    AddToDictio("SP_V_TransactionEncRembAdjust", R)


    ' Maps occupancy codes 1 to 'P', 2 to 'L', 3 and 4 to 'V', and 5 to an empty string. The WHERE
    ' limits the change to those digit values, so rows already converted are left alone on a
    ' second run.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE HabiEmplacements SET CodeOccPar = IF(CodeOccPar = 1,'P', IF(CodeOccPar = 2,'L',IF(CodeOccPar IN (3,4),'V',IF(CodeOccPar = 5,'',CodeOccPar)))) WHERE CodeOccPar IN ('1','2','3','4','5');")
    ' Maps smoker codes 1 to 'F' and 2 to 'NF'; like the previous statement, it only touches rows
    ' still holding '1' or '2'.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE HabiEmplacements SET CodeFumeur = IF(CodeFumeur = 1,'F',IF(CodeFumeur = 2,'NF', CodeFumeur)) WHERE CodeFumeur IN ('1','2');")


    'Mettre à jour la variable Champs Fusions pour qu'elle prenne en compte les GCR
    UpdateChampFusions()

    ' Rendre les colonnes Limite et Franchise accessible au GCR
    UpdateRapportTable.UpdateTable("BorderoEmtChantier",
                                   "C.`Rue`, 
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')), ' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, 
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, 
TRIM(IFNULL(CC.App,'')) AS AppChantier, 
TRIM(IFNULL(CC.Ville,'')) AS VilleChantier,
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier, 
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier, 
CC.`Limite`    AS LimitChantier, 
CC.`Franchise` AS FranchiseChantier, 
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
CP.`LimParSin`, 
CP.`LimParYear`, 
CP.`Franchise`, 
CP.`NbRepresentant`, 
CAST(P.`DateEffective` AS DATE) AS `DateEffective`, 
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, 
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, 
CP.`Flex`, 
CP.`PrimeAnnuel`, 
P.PrimeAnnuel AS AnnuelPolice, 
SUM(O.`MontantBrut`) AS MontantBrut, 
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, 
SUM(O.`MontantTaxe`) AS MontantTaxe, 
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, 
SUM(O.`MontantComiComp`) AS MontantComiComp, 
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette` ",
                                   UpdateRapportCol.SelectColumns)

    'Remplacement du SaveReleve
    G_DBConnection.AddColumnToTable("Cabinets", "SaveReleve", "ALTER TABLE `Cabinets` ADD COLUMN `SaveReleve` SMALLINT(3) DEFAULT 0 NULL COMMENT 'Choix pour sauvegarde du releve automatique, 0 = demander, 1 = oui, 2 = Non' AFTER `TacheVide`;", True, "DATABASE()")

    '2016-03-16 |    Donner la possibilité de différencier les types de scan pour le dépôt journalier
    If G_DBConnection.GetDataScalar("SELECT SousCode FROM VersementsType WHERE PKVersementType = 6").ToString.ToUpper = "A" Then
      G_DBConnection.ExecuteNonQueryDistant("UPDATE VersementsType SET SousCode = 'AE' WHERE PKVersementType = 6;
INSERT INTO VersementsType(FKCabinet, FKSuccursale, DescFR, DescEN, `Code`, SousCode, Actif, AfficherDansDepotJournalier, Ordre)
VALUES (1,0,'Chèque scanné','Scanned Check','E','CS',1,0,6);")
    End If
    '2016-03-16 |    Fin

    '2016-03-18 |    Ajout des colonnes HonOnFirst et FraisOnFirst dans Versements
    G_DBConnection.AddColumnToTable("Versements", "HonOnFirst", "ALTER TABLE `Versements` ADD COLUMN `HonOnFirst` TINYINT(1) DEFAULT 0 NULL AFTER `DateExpiration`, ADD COLUMN `FraisOnFirst` TINYINT(1) DEFAULT 0 NULL AFTER `HonOnFirst`;", True, "DATABASE()")
    '2016-03-18 |    Fin

    '2016-03-23 |    Rendre la requête viable pour le bordereau
    UpdateRapportTable.UpdateTable("entre_argent",
                                   "'' AS FKCodeSousCode,
COUNT(*) AS FKClient,
'' AS Client_Nom,
'' AS Client_NomInvert,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS RaisonDesc,
'' AS DateOp,
'' AS DateEff,
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal,
SUM(LCSC.DebitCredit*(O.MontantBrut)) AS MontantBrut,
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe)) AS PrimeTx,
SUM(LCSC.DebitCredit*(IFNULL(O.Honoraire,0))) AS Hon,
SUM(LCSC.DebitCredit*((O.FDMontant))) AS FD,
'' AS Prod_Nom,
'' AS LCSC_DescFR,
'' AS LCSC_DescEN,
SUM(IFNULL(FDI.Interet,0)) AS Interet",
                                   UpdateRapportCol.FooterSum)
    '2016-03-23 |    Fin

    '2016-03-24 |    Ajout d'une table pour ne pas télécharger deux fois les mêmes fichiers B2b2c
    G_DBConnection.CreateTableWhitSql("B2B2CDownloadLocal",
                                      "CREATE TABLE `B2B2CDownloadLocal`(  
  `PKB2B2CDownloadLocal` INT(11) NOT NULL AUTO_INCREMENT,
  `DemandeDate` DATETIME,
  `FKEmployer` INT(11),
  `UniqueID` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Directory` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci,
  `FileName` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci,
  `FullPath` VARCHAR(610) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Worked` TINYINT(1),
  `Commentaire` TEXT CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKB2B2CDownloadLocal`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
    '2016-03-24 |    Fin
  End Sub

End Module
