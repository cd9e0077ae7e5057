' Runs one batch of schema and data changes on the database behind G_DBConnection. It adds
' active-flag, order, right and foreign-key columns, creates two tables, and seeds an
' automatic-task type. It then registers the SP_V_ClasseRisque stored procedure through
' AddToDictio and adds a report row that points at it. Last, it rewrites the column list and table
' clause of the PlacementAppel report. The steps run in the order written, and the ClasseRisque
' report row names the procedure registered just before it.
Partial Public Module Changement_1_14

    ''' <summary>
    ''' Each schema step passes the table and the column or table it creates along with the full
    ''' SQL, and some of those SQL strings end with an UPDATE that fills the new columns. For
    ''' example, the OperationVie step copies FKCategorie, FKGenre and FKCieDetailVie from the
    ''' PoliceVie row that has the same client and policy number. Because that UPDATE is an inner
    ''' join, operations with no matching policy keep NULL in the three new columns.
    ''' </summary>
    Private Sub ChangementMaxime_1_14_50()
        'Table GenreVie
        G_DBConnection.AddColumnToTable("GenreVie", "Actif", "ALTER TABLE `GenreVie` ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL; UPDATE GenreVie SET Ordre = PKGenreVie;", True, "DATABASE()")

        ' Only Actif is added here, yet the UPDATE writes Ordre, so CieDetailVie must already have
        ' an Ordre column. Setting Ordre to the primary key gives existing rows a display order
        ' equal to their key order: rows with keys 1, 2 and 3 get Ordre 1, 2 and 3.
        G_DBConnection.AddColumnToTable("CieDetailVie", "Actif", "ALTER TABLE `CieDetailVie` ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL AFTER `UpdateDate`;UPDATE CieDetailVie SET Ordre = PKCieDetailVie;", True, "DATABASE()")

        ' Unlike the two previous tables, this ALTER creates Ordre together with Actif before the
        ' UPDATE seeds it. Only Actif is passed as the column argument, so both columns go through
        ' the single check made on that one name.
        G_DBConnection.AddColumnToTable("CategorieVie", "Actif", "ALTER TABLE `CategorieVie` ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL AFTER `DescEN`,  ADD COLUMN `Ordre` INT(11) NULL AFTER `Actif`; UPDATE CategorieVie SET Ordre = PKCategorieVie;", True, "DATABASE()")

        '2017-02-16  Comm: Ajouter le droit de changer les commissions si l'assureur change #1362
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_DroitChangeAssureurVie", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_DroitChangeAssureurVie` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        '2017-02-16  Comm: Ajouter le droit de changer les commissions si l'assureur change #1362
        G_DBConnection.AddColumnToTable("OperationVie", "FKGenreVie", "ALTER TABLE `OperationVie`   " & vbCrLf &
                                        "  ADD COLUMN `FKCategorieVie` INT(11) NULL AFTER `Terme`," & vbCrLf &
                                        "  ADD COLUMN `FKGenreVie` INT(11) NULL AFTER `FKCategorieVie`," & vbCrLf &
                                        "  ADD COLUMN `FKCieDetailVie` INT(11) NULL AFTER `FKGenreVie`;" & vbCrLf &
                                        "UPDATE OperationVie AS OV" & vbCrLf &
                                        "JOIN PoliceVie AS PV" & vbCrLf &
                                        "  ON PV.FKFicheClient = OV.FKFicheClient" & vbCrLf &
                                        "  AND PV.PoliceNum = OV.FKPolice" & vbCrLf &
                                        "SET OV.FKCategorieVie = PV.FKCategorie," & vbCrLf &
                                        "  OV.FKGenreVie = PV.FKGenre," & vbCrLf &
                                        "  OV.FKCieDetailVie = PV.FKCieDetailVie;", True, "DATABASE()")

        '2017-06-05 Ajouter une table de changement pour le transfert au grand livre #1390
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TacheAutomatiqueType WHERE `Code` = 'G';") = 0 Then
            ' The count on Code 'G' guards the insert, so running this method again does not add a
            ' second ledger-transfer task type. Any existing row with code G, whatever its
            ' descriptions, blocks the insert.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TacheAutomatiqueType` " &
                                                  "(`DescFR`, `DescEN`, `Code`) " & vbCrLf &
                                                  "VALUES('Transfert au grand livre','Ledger transfer','G');")
        End If

        '2017-06-05 Ajouter une table de changement pour le transfert au grand livre #1390
        G_DBConnection.CreateTableWhitSql("GLTransfertReady",
                                  "CREATE TABLE `GLTransfertReady`(  " & vbCrLf &
                                  "  `PKGLTransfertReady` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                                  "  `MonthReady` DATE," & vbCrLf &
                                  "  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," & vbCrLf &
                                  "  PRIMARY KEY (`PKGLTransfertReady`)" & vbCrLf &
                                  ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        '2017-06-06 Ajouter un promoteur de police
        G_DBConnection.CreateTableWhitSql("PromoteurPolice",
                                          "CREATE TABLE `PromoteurPolice`(  " & vbCrLf &
                                          "  `PKPromoteurPolice` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                                          "  `FKType` SMALLINT(3)," & vbCrLf &
                                          "  `DescFR` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                          "  `DescEN` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                          "  `CustomOrder` INT(11)," & vbCrLf &
                                          "  `Actif` TINYINT(1) DEFAULT 1," & vbCrLf &
                                          "  `HasCommission` TINYINT(1) DEFAULT 0," & vbCrLf &
                                          "  `MontantFixe` DECIMAL(12,2)," & vbCrLf &
                                          "  `PourcentDePrime` DECIMAL(5,2)," & vbCrLf &
                                          "  `PourcentDeComm` DECIMAL(5,2)," & vbCrLf &
                                          "  PRIMARY KEY (`PKPromoteurPolice`)" & vbCrLf &
                                          ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        '2017-06-06 Ajouter un promoteur de police
        G_DBConnection.AddColumnToTable("Operation", "FKPromoteurPolice1", "ALTER TABLE `Operation`" & vbCrLf &
                                        "  ADD COLUMN `FKPromoteurPolice1` INT(11) NULL," & vbCrLf &
                                        "  ADD COLUMN `FKPromoteurPolice2` INT(11) NULL AFTER `FKPromoteurPolice1`;", True, "DATABASE()")

        '2017-06-13 Ajouter G_Gestion--GestionPromoteur
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--GestionPromoteur", "ALTER TABLE `DroitAdministrateurs`" & vbCrLf &
                                        "ADD COLUMN `D_Gestion--GestionPromoteur` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--AdminVie`;", True, "DATABASE()")


        '2017-06-13 Corriger Bug support au promoteur de police
        G_DBConnection.AddColumnToTable("Polices", "FKPromoteurPolice1", "ALTER TABLE `Polices`" & vbCrLf &
                                        "  ADD COLUMN `FKPromoteurPolice1` INT(11) NULL," & vbCrLf &
                                        "  ADD COLUMN `FKPromoteurPolice2` INT(11) NULL AFTER `FKPromoteurPolice1`;", True, "DATABASE()")

        '2017-09-14 Rapports : Ajouter un rapport de pourcentage de classes de risque #1358
        AddToDictio("SP_V_ClasseRisque", New Routine With {.ChangeTab = False,
                      .RoutineType = e_RoutineType.StoredProc,
                      .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)",
                      .RoutineDefinition = "BEGIN  
  DECLARE pRequete TEXT;
  DECLARE pChampsDefault1 TEXT;
  DECLARE pChampsDefault2 TEXT;

DROP TABLE IF EXISTS TempCommSequence;
CREATE TEMPORARY TABLE `TempCommSequence`(
  `DlSequence` INT,
  `FKFicheClient` INT,
  `NoPolice` INT,
  INDEX (`DlSequence`, `FKFicheClient`, `NoPolice`)
);

DROP TABLE IF EXISTS TempCommSequence2;
CREATE TEMPORARY TABLE `TempCommSequence2`(
  `DlSequence` INT,
  `FKFicheClient` INT,
  `NoPolice` INT,
  INDEX (`DlSequence`, `FKFicheClient`, `NoPolice`)
);

INSERT INTO TempCommSequence
(SELECT MAX(DlSequence) AS DlSequence, FKFicheClient, NoPolice
FROM CommProp
GROUP BY FKFicheClient, NoPolice);
 
INSERT INTO TempCommSequence2
(SELECT MAX(DlSequence) AS DlSequence, FKFicheClient, NoPolice
FROM CommProp
GROUP BY FKFicheClient, NoPolice);
 
SET pChampsDefault1 =""CCRT.`DescEN`, 
	CCRT.`DescFR`, 
	CCR.`Pourcentage`, 
	CCR.FKFicheClient, 
	CCR.NoPolice, 
	FALSE AS PutInOne, 
	FALSE AS NeeToBeBold, 
	'' AS PutInOneText,
	CCRT.CustomOrder"";

SET pChampsDefault2 =""'' AS `DescEN`, 
	'' AS `DescFR`, 
	0 AS `Pourcentage`, 
	CCR.FKFicheClient, 
	CCR.NoPolice - .5, 
	TRUE AS PutInOne, 
	FALSE AS NeeToBeBold, 
	TRIM(CONCAT('C',P.FKFicheClient,'P',P.PoliceNum,' ',TRIM(IFNULL(C.Prenom,'')),' ', TRIM(IFNULL(C.Nom,'')),' ', TRIM(IFNULL(CD.NomMoyenFR,'')))) AS PutInOneText,
	0 AS CustomOrder"";

SET pRequete = ""FROM CommClasseRisque AS CCR
	JOIN TempCommSequence AS CP
	  ON CP.DlSequence = CCR.DlSequence
	  AND CP.FKFicheClient = CCR.FKFicheClient
	  AND CP.NoPolice = CCR.NoPolice
	JOIN Polices AS P
	  ON P.`FKFicheClient` = CCR.`FKFicheClient`
	  AND P.`PoliceNum` = CCR.`NoPolice`
	JOIN Clients AS C
	  ON C.`PKClient` = P.`FKAssure`
	JOIN CieDetails AS CD
	  ON CD.PKCieDetail = P.FKCie
	JOIN CommClasseRisqueType AS CCRT
          ON CCRT.`PKCommClasseRisqueType` = CCR.`FKCommClasseRisqueType`"";
  SET @pRequete = CONCAT(""SELECT "",pChampsDefault1,"" "",pRequete,"" "",pWhere,"" UNION SELECT"",pChampsDefault2,"" "",REPLACE(pRequete,'TempCommSequence','TempCommSequence2'),"" "",pWhere,"" GROUP BY CCR.FKFicheClient, CCR.NoPolice ORDER BY FKFicheClient, NoPolice, CustomOrder"");
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"})
        ' Inserts the ClasseRisque report, whose Tables value is SP_V_ClasseRisque. Its filter
        ' fields use alias P, the alias the procedure gives to Polices, so a pWhere built from
        ' them resolves inside the procedure. The procedure unions one detail row per risk class
        ' with one heading row per client and policy whose NoPolice is lowered by .5. For example,
        ' policy 12 gets a heading at 11.5, which the final ORDER BY places before that policy's
        ' rows. The second half swaps in a copy of the temporary table because MySQL cannot open
        ' one temporary table twice in a query.
        G_DBConnection.addRapport("ClasseRisque", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)
values('0','ClasseRisque','Pourcentage classe risque','Pourcentage classe risque','Pourcentage classe risque','Pourcentage classe risque',NULL,NULL,NULL,'SP_V_ClasseRisque',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEch,DateEff,Assureur,Module','ChampDateEchName','Evroren',NULL,'P.FKSuccursales','P.FKModule','P.DateEffective','P.DateEcheance',NULL,NULL,NULL,NULL,NULL,NULL,NULL,'P.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-10-04 10:44:15');")

        '2017-08-03 : Ajouter comment un gestionnaire génère une tâche (de vente ou de service) #1163
        G_DBConnection.AddColumnToTable("EmployesPreference", "TacheOrderFC", "ALTER TABLE `EmployesPreference`   " &
                                        "ADD COLUMN `TacheOrderFC` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT '{0} - {1} - {2} - {3} - {4} - {5} - {6} - {7}' NULL;", True, "DATABASE()")

        '2017-10-16 #1350 #1465  Ajout de la franchise et la limite pour les types de couverture
        G_DBConnection.AddColumnToTable("CommCouvertureType", "Franchise", "ALTER TABLE `CommCouvertureType`  " & vbCrLf &
                                        "ADD COLUMN `Franchise` DECIMAL(12,2) NULL AFTER `Actif`," & vbCrLf &
                                        "ADD COLUMN `Limite` DECIMAL(12,2) NULL AFTER `Franchise`;", True, "DATABASE()")

        ' Replaces the select-column part of the PlacementAppel report. NomEmployer takes E's
        ' name, and when that trims to empty it uses the employee whose Poste matches the called
        ' extension, with (N/A) appended. A call is Sortant when Calling equals the called
        ' extension or Called, and Numereau is then the other party. For example, Calling 204 and
        ' CalledExtension 204 with Called 310 gives Sortant, Numereau 310 and an empty CallerID.
        ' Calling, Called and CallerID are unqualified, so a joined table with a same-named column
        ' would make them ambiguous.
        UpdateRapportTable.UpdateTable("PlacementAppel",
                                           "DISTINCT IF(TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) <> '',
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
B2.Raison",
UpdateRapportCol.SelectColumns)


' Replaces the table clause of the same report and supplies the aliases B2, E, E2 and ET used by
' the column list above. EL matches the login on the called extension whose span contains the call
' start. A login with no LogFermeture counts as ending at midnight after it opened, so one opened
' at 14:00 and never closed covers calls until 00:00 the next day. E uses B2.FKEmployer first and
' falls back to the logged employee. These joins can match several rows per call, and the DISTINCT
' in the column list collapses rows whose selected values all repeat.
UpdateRapportTable.UpdateTable("PlacementAppel",
                                    "B2B2C AS B2
LEFT JOIN EmployerLog AS EL
  ON EL.`B2B2CPoste` = B2.`CalledExtension`
  AND B2.`StartTime` BETWEEN EL.`LogOuverture` AND IFNULL(EL.`LogFermeture`,DATE_FORMAT(ADDDATE(EL.`LogOuverture`, 1),'%Y-%m-%d 00:00:00'))
LEFT JOIN Employers AS E
  ON E.`PKEmployer` = IFNULL(B2.FKEmployer, EL.`FKEmploye`)
LEFT JOIN Employers AS E2
  ON E2.Poste = B2.CalledExtension
LEFT JOIN Employers AS ET
  ON ET.`PKEmployer` = B2.`FKEmployerTransferer`
LEFT JOIN B2B2CPoste AS BFrom  
  ON B2.`Calling` = BFrom.`NoPoste`
LEFT JOIN B2B2CPoste AS BTo
  ON B2.`Called` = BTo.`NoPoste`
JOIN Licences AS L",
UpdateRapportCol.Tables)

    End Sub

End Module
