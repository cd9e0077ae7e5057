Partial Public Module Changement_1_14
  ''' <summary>
  ''' Installs the client search and trial balance procedures and the life-policy report with its
  ''' filter columns. Report updates that depend on a column must come after the step that adds it.
  ''' </summary>
  Private Sub ChangementZenmelia_1_14_26()
    ' Holds each routine until it is registered. It is pointed at a new Routine object before the
    ' second procedure is built, so the settings for SP_V_BalanceVerif go on a different object
    ' from the one passed to AddToDictio for SP_V_SimpleSearch.
    Dim pRoutine As mEvroren.Routine

    pRoutine = New mEvroren.Routine
    pRoutine.ChangeTab = False
    ' The text below is a parameter list plus a BEGIN…END body, and callers get the rows of the
    ' statement it prepares and executes. A non-blank pChamps replaces the whole default list, so
    ' a caller that wants one extra column must restate every other column it still needs.
    pRoutine.RoutineType = e_RoutineType.StoredProc
    ' pWhere, pGroup and pOrder are appended verbatim, in that order, after the FROM block. Each
    ' must carry its own keyword (WHERE, GROUP BY, ORDER BY) or be an empty string. A NULL makes
    ' CONCAT return NULL, and PREPARE then fails. A pChamps that trims to empty selects the
    ' default column list.
    pRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' Polices and PoliceVie are both joined on the client file, so a client gets one row per pair:
    ' 2 policies and 3 life policies give 6 rows. Several matching active e-mails multiply the
    ' rows again. PoliceNum and NoPolice come from Polices when a row exists there, otherwise from
    ' PoliceVie. The inner joins to FicheClient and LstRelationIndividu drop clients that lack
    ' either one. Nom_Complet_Client is "Nom, Prenom" when both are non-blank, otherwise whichever
    ' one is non-blank. Addresse_Complete is NULL when any of its parts is NULL. PREPARE needs the
    ' text in the user variable @pRequete, since it does not accept a local variable.
    pRoutine.RoutineDefinition = "BEGIN" & vbCrLf &
                                 "DECLARE pRequete TEXT;" & vbCrLf &
                                 "DECLARE pChampsDefault TEXT;" & vbCrLf &
                                 "SET pChampsDefault = "" `C`.`PKClient`       AS `PKClient`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  Trim(`C`.`Prenom`)         AS `Prenom_Client`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  Trim(`C`.`Nom`)            AS `Nom_Client`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  TRIM(IF(TRIM(`C`.`Nom`) <> '' AND TRIM(`C`.`Prenom`) <> '', CONCAT(`C`.`Nom`,_utf8', ',`C`.`Prenom`), IF(TRIM(`C`.`Nom`) <> '',`C`.`Nom`, `C`.`Prenom`))) AS `Nom_Complet_Client`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  TRIM(IF(TRIM(`C`.`Prenom`) <> '' AND TRIM(`C`.`Nom`) <> '',CONCAT(`C`.`Prenom`,_utf8' ',`C`.`Nom`), IF(TRIM(`C`.`Prenom`) <> '',`C`.`Prenom`, `C`.`Nom`))) AS `Prenom_Complet_Client`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`Telephone`      AS `Telephone`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`Rue`            AS `Rue`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`App`            AS `App`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`Ville`          AS `Ville`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`CodePostal`     AS `CodePostal`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`Province`       AS `Province`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`TelCell`        As `TelCell`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `C`.`TelTrav`        AS `TelTrav`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  CONCAT(`C`.`Rue`,_utf8' ',`C`.`App`,_utf8', ',`C`.`Ville`,_utf8', ',`C`.`CodePostal`,_utf8', ',`C`.`Province`) AS `Addresse_Complete`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  (EM.`eMail`)         AS `Courriel`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `FC`.`FKCabinet`     AS `Cabinet`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `FC`.`FKCabinet`     AS `FkCabinet`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `RI`.`DescFR`        AS `Ri_DescFR`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `RI`.`DescEN`        AS `Ri_DescEN`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `FC`.`PKFicheClient` AS `No_Fiche_Client`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  IF(P.`PKPolice` IS NULL, PV.`PoliceNum`,`P`.`PoliceNum`) AS `PoliceNum`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  IF(P.`PKPolice` IS NULL,PV.`NoPolice`,`P`.`NoPolice`) AS `NoPolice`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `Statut`.`DescFR`    AS `Statut_DescFR`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `Statut`.`DescEN`    AS `Statut_DescEN`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `S1`.`NomLongFR`     AS `S1_NomLongFR`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `S1`.`NomLongEN`     AS `S1_NomLongEN`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `S1`.`ID`            AS `S1_ID`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `S2`.`NomLongFR`     AS `S2_NomLongFR`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `S2`.`NomLongEN`     AS `S2_NomLongEN`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `S2`.`ID`            AS `S2_ID`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `M1`.`CodeModule`    AS `M1_CodeModule`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `M2`.`CodeModule`    AS `M2_CodeModule`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `M1`.`PkModule`      AS `M1_PkModule`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `M2`.`PkModule`      AS `M2_PkModule`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `E1`.`PKEmployer`    AS `E1_PkProd`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  `E2`.`PKEmployer`    AS `E2_PkProd`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  CONCAT(`E1`.`Prenom`,_utf8' ',`E1`.`Nom`) AS `E1_Producteur`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  CONCAT(`E2`.`Prenom`,_utf8' ',`E2`.`Nom`) AS `E2_Producteur`," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  PR.`Code` AS CodeProfil," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  PR.DescFR AS ProfilFR," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  PR.DescEN AS ProfilEN," & vbCrLf &
                                 vbTab & vbTab & vbTab & "  FC.`Reference` AS FC_Reference"";" & vbCrLf &
                                 "SET pRequete = ""FROM  `Clients` `C`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN eMail AS EM" & vbCrLf &
                                 vbTab & vbTab & "  ON EM.FKClient = C.PKClient and EM.Actif AND EM.FaceType = 0 AND EM.FKProp = 0" & vbCrLf &
                                 vbTab & vbTab & "JOIN `FicheClient` `FC`" & vbCrLf &
                                 vbTab & vbTab & "  ON `C`.`FKFicheClient` = `FC`.`PKFicheClient`" & vbCrLf &
                                 vbTab & vbTab & "JOIN `LstRelationIndividu` `RI`" & vbCrLf &
                                 vbTab & vbTab & "  ON `C`.`FKRelIndividu` = `RI`.`PKRelIndividu`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `Polices` `P`" & vbCrLf &
                                 vbTab & vbTab & "  ON `FC`.`PKFicheClient` = `P`.`FKFicheClient`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN PoliceVie AS PV" & vbCrLf &
                                 vbTab & vbTab & "  ON PV.FKFicheClient = FC.PKFicheClient" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `LstStatut` `Statut`" & vbCrLf &
                                 vbTab & vbTab & "  ON `Statut`.`PKStatut` = `P`.`FKStatusPolice`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `Succursales` `S1`" & vbCrLf &
                                 vbTab & vbTab & "  ON `S1`.`ID` = `P`.`FKSuccursales`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `Succursales` `S2`" & vbCrLf &
                                 vbTab & vbTab & "  ON `S2`.`ID` = `FC`.`FKSucc`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `Modules` `M1`" & vbCrLf &
                                 vbTab & vbTab & "  ON `M1`.`PkModule` = `P`.`FKModule`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `Modules` `M2`" & vbCrLf &
                                 vbTab & vbTab & "  ON `M2`.`PkModule` = `FC`.`FKModule`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `Employers` `E1`" & vbCrLf &
                                 vbTab & vbTab & "  ON `E1`.`PKEmployer` = `FC`.`FKEmploye`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN `Employers` `E2`" & vbCrLf &
                                 vbTab & vbTab & "  ON `E2`.`PKEmployer` = `P`.`FKEmployer`" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN Profils AS PR" & vbCrLf &
                                 vbTab & vbTab & "  ON FC.FKProfil = PR.PKProfil" & vbCrLf &
                                 vbTab & vbTab & "LEFT JOIN Factures AS F" & vbCrLf &
                                 vbTab & vbTab & "  ON F.FkFicheClient = P.FKFicheClient" & vbCrLf &
                                 vbTab & vbTab & "  AND F.PKPolice = P.PoliceNum"";" & vbCrLf &
                                 "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
                                 "ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
                                 "END IF;" & vbCrLf &
                                 "  " & vbCrLf &
                                 "  PREPARE stmt FROM @pRequete;" & vbCrLf &
                                 "  EXECUTE stmt;" & vbCrLf &
                                 "  " & vbCrLf &
                                 "END"

    ' Example: pChamps '', pWhere 'WHERE C.PKClient = 5', pGroup '' and pOrder 'ORDER BY
    ' Nom_Client' give Select, the default list, the FROM block, then the WHERE and ORDER BY.
    ' pWhere must use table aliases such as C, FC, P or PV, since MySQL does not let WHERE refer
    ' to select aliases, while pOrder may use names like Nom_Client. Factures F is not in the
    ' default list, yet each invoice that matches a Polices row repeats that row once more.
    AddToDictio("SP_V_SimpleSearch", pRoutine)

    ' Values match the column list by position, so any column added or moved must be matched in
    ' the values. The aliases in SelectColumns must equal the names in ChampsVisibleDefault and
    ' ChampsTotalDispo. Inside the literal, \' and \r\n are MySQL escapes, stored as a quote and a
    ' line break.
    mEvroren.G_DBConnection.addRapport("PoliceVie", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf &
"values('0','PoliceVie','Police Vie','Life policy',NULL,NULL,'FKFicheClient,NoPolice,PoliceNum,NomClient,NomProducteur,Telephone,CategorieFR,CategorieEN,GenreFR,GenreEN,StatusFR,StatusEN,CieFR,CieEN,DateCreation','FKFicheClient,NoPolice,PoliceNum,NomClient,NomProducteur,Telephone,CategorieFR,CategorieEN,GenreFR,GenreEN,StatusFR,StatusEN,CieFR,CieEN,DateCreation','PV.`FKFicheClient`, \r\nPV.`NoPolice`, \r\nPV.`PoliceNum`, \r\nTRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,\'\')), \' \', TRIM(IFNULL(C.`Nom`,\'\')))) AS NomClient,\r\nTRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')), \' \', TRIM(IFNULL(E.`Nom`,\'\')))) AS NomProducteur,\r\nC.`Telephone` AS Telephone,\r\nCV.`DescFR` AS CategorieFR,\r\nCV.`DescEN` AS CategorieEN,\r\nGV.`DescCompletFR` AS GenreFR,\r\nGV.`DescCompletEN` AS GenreEN,\r\nLSP.`NomLongFR` AS StatusFR,\r\nLSP.`NomLongEN` AS StatusEN,\r\nCDV.NomMoyenFR AS CieFR,\r\nCDV.NomMoyenEN AS CieEN,\r\nPV.`DateCreation`','PoliceVie AS PV\r\nLEFT JOIN Employers AS E\r\n  ON E.`PKEmployer` = PV.`FKProducteur`\r\nLEFT JOIN FicheClient AS FC\r\n  ON FC.`PKFicheClient` = PV.`FKFicheClient`\r\nLEFT JOIN Clients AS C\r\n  ON C.`PKClient` = FC.`FKClient`\r\nLEFT JOIN GenreVie AS GV\r\n  ON GV.`PKGenreVie` = PV.`FKGenre`\r\nLEFT JOIN CategorieVie AS CV\r\n  ON CV.`PKCategorieVie` = PV.`FKCategorie`\r\nLEFT JOIN `lstStatusPolice` AS LSP\r\n  ON LSP.`PKStatusPolice` = PV.`FKStatusPolice`\r\nLEFT JOIN CieDetailVie AS CDV\r\n  ON CDV.`PKCieDetailVie` = PV.`FKCieDetailVie`',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEch,DateEff,DateOp','ChampDateEffName','Evroren',NULL,'PV.FKSuccursales','PV.FKModule','PV.DateEff','PV.DateEch','PV.DateCreation',NULL,'PV.FKProducteur',NULL,NULL,'PV.FKStatusPolice',NULL,'PV.FKGenre',NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-07-14 15:50:25');")

    ' These two calls create separate single-column indexes on DroitRapport_Rapports rather than
    ' one index over both columns, so a lookup on either column alone has its own index.
    mEvroren.G_DBConnection.AddIndexToTable("DroitRapport_Rapports", "FKEmployer", "FKEmployer")
    mEvroren.G_DBConnection.AddIndexToTable("DroitRapport_Rapports", "FKSuccursale", "FKSuccursale")

    ' The ENUM list appears twice, as its own argument and inside the ALTER text. These are
    ' separate strings, so editing one does not change the other. In MySQL, an existing
    ' TypeDocument value that is not one of the two members makes the change fail in strict mode,
    ' or is stored as '' otherwise. NULL stays allowed.
    mEvroren.G_DBConnection.AlterColumnToTable("WebDocumentClient", "TypeDocument", "ENUM('CarteRose','PDF')", "ALTER TABLE `WebDocumentClient` CHANGE `TypeDocument` `TypeDocument` ENUM('CarteRose','PDF') CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

    ' AFTER `Terme` requires the Terme column to exist in PoliceVie.
    mEvroren.G_DBConnection.AddColumnToTable("PoliceVie", "Note", "ALTER TABLE `PoliceVie` ADD COLUMN `Note` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Terme`;", True, "DATABASE()")

    ' MySQL stores SET values by member position, so existing members must stay in this order and
    ' none may be dropped; new members only go at the end. This statement also adds
    ' ChampFKCategorieVie, which the PoliceVie update below writes to.
    mEvroren.G_DBConnection.AlterColumnToTable("Rapports", "UI", "SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode','Emetteur','CategorieClient','GenreVie','AssureurVie','CategorieVie')",
"ALTER TABLE `Rapports`" & vbCrLf &
"CHANGE `UI` `UI` SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode','Emetteur','CategorieClient','GenreVie','AssureurVie','CategorieVie') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL COMMENT 'les element UI de selection a voir, si aucun n\'est selectionner le UI ne saffichera pas'," & vbCrLf &
"ADD COLUMN `ChampFKCategorieVie` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ChampFKCategorieClient`," & vbCrLf &
"CHARSET=utf8, COLLATE=utf8_unicode_ci;", False)

    ' This can only run after UI has gained GenreVie, AssureurVie and CategorieVie, which the
    ' report insert could not hold yet. It replaces the UI list written by that insert.
    UpdateRapportTable.UpdateTable("PoliceVie", "Date,DateEch,DateEff,DateOp,GenreVie,AssureurVie,CategorieVie", UpdateRapportCol.UI)

    ' The report row was inserted with ChampFKCIeName NULL and is filled here.
    UpdateRapportTable.UpdateTable("PoliceVie", "PV.FKCieDetailVie", UpdateRapportCol.ChampFKCIeName)

    ' Needs the ChampFKCategorieVie column added by the Rapports change above.
    UpdateRapportTable.UpdateTable("PoliceVie", "PV.FKCategorie", UpdateRapportCol.ChampFKCategorieVie)

    ' A new Routine again, so the assignments below leave the SP_V_SimpleSearch object as it was.
    ' ChangeTab and RoutineType get the same values as for the first procedure.
    pRoutine = New mEvroren.Routine
    pRoutine.ChangeTab = False
    ' As with the search procedure, the result is the row set returned by EXECUTE. Its JOIN to
    ' BenificeNonRep has no ON clause. That table always holds exactly one row, because its INSERT
    ' is an aggregate with no GROUP BY, so each code appears once. ORDER BY Code is paired with a
    ' LIMIT of 2^64−1, which keeps every row.
    pRoutine.RoutineType = e_RoutineType.StoredProc
    ' pWhere is the date from which results codes start counting, pGroup is the exclusive end
    ' date, and pOrder is the FKGLGestion value. pOrder is also appended as raw text after
    ' "GC.FKGLGestion = " in the final query, so it must be a bare value, such as 3.
    pRoutine.RoutineVariables = "(pWhere DATE,pOrder TEXT,pChamps TEXT,pGroup DATE)"
    ' The procedure works in phases on session temporary tables. BenificeNonRep gets one sum for
    ' active type-2 codes of ledger pOrder with Code >= 4000 or HisDividende, before pWhere, with
    ' the source side positive and the destination side negative. The UPDATE then adds the net of
    ' codes flagged BenificeNonRep before pGroup. GLOperBalVerif gets one net per code before
    ' pGroup, where codes >= 4000 or with HisDividende count only from pWhere. A NULL DatePeriode
    ' leaves a row out of the first sum. In the later steps it is read as an early fixed date, so
    ' it falls before both bounds.
    pRoutine.RoutineDefinition = "BEGIN" & vbCrLf &
        vbTab & "DECLARE pRequete TEXT;" & vbCrLf &
        vbTab & "DECLARE pChampsDefault TEXT;" & vbCrLf &
        vbTab & vbCrLf &
        vbTab & "CREATE TEMPORARY TABLE IF NOT EXISTS BenificeNonRep(" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & vbTab & "`BenificeNonRep` DECIMAL(13,2));" & vbCrLf &
        vbTab & vbCrLf &
        vbTab & "TRUNCATE BenificeNonRep;" & vbCrLf &
        vbTab & vbCrLf &
        vbTab & "INSERT INTO BenificeNonRep(SELECT IFNULL(SUM(GO.Amount),0) AS BenificeNonRep" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "FROM GLCode AS GC " & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "JOIN  (" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount  AS Amount, DateOperation, DateEffective, DatePeriode" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "FROM GLOperation" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "WHERE IFNULL(FKCodeSource,0) <> 0" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "AND  DatePeriode < pWhere" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "UNION ALL" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, (Amount * -1), DateOperation, DateEffective, DatePeriode" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "FROM GLOperation" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "WHERE IFNULL(FKCodeDestination,0) <> 0" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "AND  DatePeriode < pWhere" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & ")AS GO" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "WHERE GC.`Active` AND GC.`FKTypeCode` = 2" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "AND GC.`FKGLGestion` = pOrder" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "AND (GC.`Code` >= 4000 OR GC.HisDividende));" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & vbCrLf &
        vbTab & "UPDATE BenificeNonRep AS BNR" & vbCrLf &
        vbTab & "JOIN (SELECT SUM(IFNULL(GO.Amount,0) * IF(GO.FKCodeSource = 0, -1, 1)) AS Amount" & vbCrLf &
        vbTab & vbTab & "FROM GLOperation AS GO" & vbCrLf &
        vbTab & vbTab & "LEFT JOIN GLCode AS GC" & vbCrLf &
        vbTab & vbTab & "  ON GC.PKGLCode = IF(GO.FKCodeSource = 0, GO.FKCodeDestination, GO.FKCodeSource)" & vbCrLf &
        vbTab & vbTab & "WHERE GC.BenificeNonRep" & vbCrLf &
        vbTab & vbTab & "  AND IFNULL(DatePeriode,'1900-01-01') < pGroup" & vbCrLf &
        vbTab & vbTab & "  AND GC.`FKGLGestion` = pOrder)AS G" & vbCrLf &
        vbTab & "SET BNR.BenificeNonRep = BNR.BenificeNonRep + IFNULL(G.Amount,0);" & vbCrLf &
        vbTab & vbCrLf &
        vbTab & "CREATE TEMPORARY TABLE IF NOT EXISTS `GLOperBalVerif`(  " & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "  `FKGLCode` INT(11) NOT NULL," & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "  `Amount` DECIMAL(13,2)," & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & "  PRIMARY KEY (`FKGLCode`)" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;" & vbCrLf &
        vbTab & vbCrLf &
        vbTab & "TRUNCATE GLOperBalVerif;" & vbCrLf &
        vbTab & vbCrLf &
        vbTab & "INSERT INTO GLOperBalVerif (SELECT IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS FKGLCode," & vbCrLf &
        vbTab & "SUM(Amount * IF(FKCodeSource = 0,-1,1)) AS Amount" & vbCrLf &
        vbTab & "FROM GLOperation AS GO" & vbCrLf &
        vbTab & "JOIN GLCode AS GC" & vbCrLf &
        vbTab & "  ON GC.PKGLCode = IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource)" & vbCrLf &
        vbTab & "WHERE IFNULL(DatePeriode,'1900-01-01') < pGroup" & vbCrLf &
        vbTab & "  AND IF(GC.Code >= 4000 OR GC.HisDividende,IFNULL(DatePeriode,'1900-01-01') >= pWhere,TRUE)" & vbCrLf &
        vbTab & "  AND GC.FKGLGestion = pOrder" & vbCrLf &
        vbTab & "GROUP BY GC.PKGLCode);" & vbCrLf &
        vbTab & vbTab & vbTab & vbTab & vbCrLf &
        vbTab & "SET pChampsDefault = ""GC.PKGLCode," & vbCrLf &
        vbTab & "GC.Code, " & vbCrLf &
        vbTab & "GC.Name," & vbCrLf &
        vbTab & "IF(IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount) < 0,IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount) * -1,0) AS Debit," & vbCrLf &
        vbTab & "IF(IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount) >= 0,IF(GC.BenificeNonRep, NR.BenificeNonRep,GO.Amount),0) AS Credit"";" & vbCrLf &
        " " & vbCrLf &
        vbTab & "SET pRequete = ""FROM GLCode AS GC" & vbCrLf &
        vbTab & vbTab & vbTab & "LEFT JOIN GLOperBalVerif AS GO" & vbCrLf &
        vbTab & vbTab & vbTab & "  ON GO.FKGLCode = GC.PKGLCode" & vbCrLf &
        vbTab & vbTab & vbTab & "JOIN BenificeNonRep AS NR" & vbCrLf &
        vbTab & vbTab & vbTab & "WHERE GC.FKTypeCode = 2" & vbCrLf &
        vbTab & vbTab & vbTab & "  AND GC.FKGLGestion = "";" & vbCrLf &
        vbTab & "IF TRIM(pChamps) = """" THEN " & vbCrLf &
        vbTab & vbTab & "SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pOrder,"" ORDER BY GC.`Code` LIMIT 18446744073709551615"");" & vbCrLf &
        vbTab & "ELSE " & vbCrLf &
        vbTab & vbTab & "SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pOrder,"" ORDER BY GC.`Code` LIMIT 18446744073709551615"");" & vbCrLf &
        vbTab & "END IF;" & vbCrLf &
        vbTab & vbCrLf &
        vbTab & "PREPARE stmt FROM @pRequete;" & vbCrLf &
        vbTab & "EXECUTE stmt;    " & vbCrLf &
        "END"

    ' Worked case with start S and end E: code 1000 with net 500 before S and 200 between S and E
    ' shows 700, while code 4100 with the same operations shows only 200, since it restarts at S.
    ' A value v gives Debit −v when negative, else Credit v: −150 gives Debit 150, and 80 gives
    ' Credit 80. Codes flagged BenificeNonRep all show the single NR total. A code with no
    ' operations has a NULL amount, so it shows 0 and 0. Because IF NOT EXISTS keeps the tables
    ' across calls in a session, the TRUNCATEs stop a second BenificeNonRep row from doubling
    ' every code.
    AddToDictio("SP_V_BalanceVerif", pRoutine)
  End Sub

  Private Sub Changement_1_14_30()
    ' The Zenmelia changes run before the Ixmelix ones.
    ChangementZenmelia_1_14_30()

    ' Runs after the Zenmelia step and creates the access-level table before the Employers column
    ' whose values refer to its keys.
    ChangementIxmelix_1_14_30()

  End Sub

  ''' <summary>
  ''' The CREATE and the INSERT of the three rows share one string, so those rows are written only
  ''' when that string runs with the CREATE. The ALTER below gives Employers.NiveauAccesRecevable no
  ''' foreign key to this table, so the database does not reject a level outside 1 to 3, and the
  ''' column also accepts NULL.
  ''' </summary>
  Private Sub ChangementIxmelix_1_14_30()

    ' Keys 1 to 3 are inserted explicitly because Employers.NiveauAccesRecevable stores these
    ' values; 1 means access to all receivables.
    mEvroren.G_DBConnection.CreateTableWhitSql("RecevableNiveauAcces", "CREATE TABLE `RecevableNiveauAcces`(  `PKRecevableNiveauAcces` INT(11) NOT NULL AUTO_INCREMENT,  `DescFR` VARCHAR(50),  `DescEN` VARCHAR(50),  `DisplayFR` VARCHAR(100),  `DisplayEN` VARCHAR(100),  PRIMARY KEY (`PKRecevableNiveauAcces`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;INSERT INTO `RecevableNiveauAcces` (`PKRecevableNiveauAcces`, `DescFR`, `DescEN`, `DisplayFR`, `DisplayEN`) VALUES('1','Tous','All','Accès à tous les recevables','Acces to all'),('2','Mes fiches clients','My clients','Accès à mes fiches clients','Acces to my clients only'),('3','Mes polices','My policies','Accès à mes polices','Acces to my policies only');", "0", "DATABASE()")

    ' The default of 1 and the UPDATE give every existing employee level 1, which matches row 1 of
    ' RecevableNiveauAcces, access to all receivables.
    mEvroren.G_DBConnection.AddColumnToTable("Employers", "NiveauAccesRecevable", "ALTER TABLE `Employers` ADD COLUMN `NiveauAccesRecevable` int(11) DEFAULT 1 NULL;UPDATE Employers SET NiveauAccesRecevable=1;", True, "DATABASE()")

  End Sub

End Module
