Partial Public Module Changement_1_10

#Region "Version 1.10.6"
    ''' <summary>
    ''' Builds the stored procedure SP_V_DetailsPolicesAvecCouleurs, which returns policy rows
    ''' joined to their status, class, company, genre, financier and mode lookups. Before the main
    ''' query it refills two session temporary tables for the one client pFicheClient. SinistreTemp
    ''' counts Sinistres rows per (FKFicheClient, NoPolice). FaceTemp groups the pairs found in
    ''' AutoProp, HabiProp and CommProp. DROP TEMPORARY TABLE IF EXISTS lets the procedure run again
    ''' on the same connection. UNION removes duplicate pairs, so NbProp is 1 for any policy number
    ''' present in at least one of the three tables.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_6()
        ' The default columns carry three text flags. GenreForeColor takes its first string when
        ' NbProp is set or PWLien is non-empty. LigneForeColor takes its first string when NbSin
        ' is above 0, and ImageBackColor when HasScans is true. Policies of other clients, or with
        ' no counted row, get NULL from the LEFT JOINs; NULL > 0 is not true, so they take the
        ' second string. pFicheClient is spliced into the column list as the constant column
        ' SubRequestFicheClient. The Financiers join uses FKFinancier when FKMode = 1 and
        ' PaymentMethod otherwise.
        Dim NewRoutine As New Routine
        NewRoutine.ChangeTab = False
        'Section paramètre pour les storedProcedure et les functions
        '#############################################################
        NewRoutine.RoutineType = e_RoutineType.StoredProc
        'Table à créer si besoin
        NewRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT, pFicheClient INT)"
        'Requete de la StoredProc ou de la function
        NewRoutine.RoutineDefinition = "BEGIN " & vbNewLine &
"DECLARE pRequete TEXT; " & vbNewLine &
"DECLARE pChampsDefault TEXT; " & vbNewLine &
" " & vbNewLine &
"DROP TEMPORARY TABLE IF EXISTS  SinistreTemp;" & vbNewLine &
"CREATE TEMPORARY TABLE SinistreTemp (`FKFicheClient` INT(11)," & vbNewLine &
"  `NoPolice` INT(11)," & vbNewLine &
"  `NbSin` INT(11)," & vbNewLine &
"  INDEX (`FKFicheClient`, `NoPolice`));" & vbNewLine &
" " & vbNewLine &
"INSERT INTO SinistreTemp (FKFicheClient,NoPolice,NbSin) (SELECT `FKFicheClient`, `NoPolice`, COUNT(`FKFicheClient`) AS `NbSin` " & vbNewLine &
"                      FROM `Sinistres` WHERE Sinistres.FKFicheClient = pFicheClient" & vbNewLine &
"                      GROUP BY `FKFicheClient`,`NoPolice`);" & vbNewLine &
" " & vbNewLine &
"DROP TEMPORARY TABLE IF EXISTS  FaceTemp;" & vbNewLine &
"CREATE TEMPORARY TABLE FaceTemp (`FKFicheClient` INT(11)," & vbNewLine &
"  `NoPolice` INT(11)," & vbNewLine &
"  `NbProp` INT(11)," & vbNewLine &
"  INDEX (`FKFicheClient`, `NoPolice`));" & vbNewLine &
"  " & vbNewLine &
"INSERT INTO FaceTemp (FKFicheClient, NoPolice, NbProp)  (SELECT AHCP.`FKFicheClient` AS `FKFicheClient`," & vbNewLine &
"                      AHCP.`NoPolice` AS `NoPolice`," & vbNewLine &
"                      COUNT(AHCP.`FKFicheClient`) AS `NbProp`" & vbNewLine &
"                      FROM ((SELECT AP.`FKFicheClient` AS `FKFicheClient`,AP.`NoPolice` AS `NoPolice` FROM `AutoProp` AS AP WHERE AP.FKFicheClient = pFicheClient) UNION " & vbNewLine &
"                            (SELECT HP.`FKFicheClient` AS `FKFicheClient`,HP.`NoPolice` AS `NoPolice` FROM `HabiProp` AS HP WHERE HP.FKFicheClient = pFicheClient) UNION " & vbNewLine &
"                            (SELECT CP.`FKFicheClient` AS `FKFicheClient`,CP.`NoPolice` AS `NoPolice` FROM `CommProp` AS CP WHERE CP.FKFicheClient = pFicheClient)) AS AHCP" & vbNewLine &
"                      GROUP BY AHCP.`FKFicheClient`,AHCP.`NoPolice`);" & vbNewLine &
"  " & vbNewLine &
"SET pChampsDefault = CONCAT(""" & vbNewLine &
"`P`.`PKPolice`           AS `PKPolice`,   " & vbNewLine &
"`P`.`PoliceNum`          AS `PoliceNumOrder`,   " & vbNewLine &
"CAST(`P`.`PoliceNum` AS CHAR CHARSET utf8) AS `PoliceNum`,   " & vbNewLine &
"`P`.`FKMode`             AS `FKMode`,   " & vbNewLine &
"`P`.`FKCabinet`          AS `FKCabinet`,   " & vbNewLine &
"`P`.`FKSuccursales`      AS `FKSuccursales`,   " & vbNewLine &
"`P`.`FKFicheClient`      AS `FKFicheClient`,   " & vbNewLine &
"`P`.`FKAssure`           AS `FKAssure`,   " & vbNewLine &
"`P`.`FKEmployer`         AS `FKEmployer`,   " & vbNewLine &
"`P`.`FKCie`              AS `FKCie`,   " & vbNewLine &
"`P`.`FKFinancier`        AS `FKFinancier`,   " & vbNewLine &
"`P`.`FKClasse`           AS `FKClasse`," & vbNewLine &
"`P`.`IsMaster`           AS `IsMaster`," & vbNewLine &
"IFNULL(`P`.`NoContractFinancement`,'') AS `F_NoContract`," & vbNewLine &
"CAST(`P`.`DateEffective` AS DATE) AS `DateEffective`,   " & vbNewLine &
"CAST(`P`.`DateEcheance` AS DATE) AS `DateEcheance`,   " & vbNewLine &
"DateDlk(CAST(`P`.`DateEcheance` AS DATE), 1) AS `DateEcheanceDlkEn`,   " & vbNewLine &
"DateDlk(CAST(`P`.`DateEcheance` AS DATE), 0) AS `DateEcheanceDlkFR`,   " & vbNewLine &
"CAST(`P`.`DateCreation` AS DATE) AS `DateCreation`,   " & vbNewLine &
"`P`.`Montant`            AS `Montant`,   " & vbNewLine &
"`P`.`PrimeTotal`         AS `PrimeTotal`,   " & vbNewLine &
"`P`.`PrimeAnnuel`        AS `PrimeAnnuel`,   " & vbNewLine &
"`P`.`SoldePrime`         AS `SoldePrime`,   " & vbNewLine &
"`P`.`SoldeNonTax`        AS `SoldeNonTax`,   " & vbNewLine &
"`P`.`SoldeTax`           AS `SoldeTax`,   " & vbNewLine &
"`P`.`SoldeHon`           AS `SoldeHon`,   " & vbNewLine &
"`P`.`Solde`              AS `Solde`,   " & vbNewLine &
"`P`.`SoldeAcompte`       AS `SoldeAcompte`," & vbNewLine &
"`P`.`Taxe`               AS `Taxe`,   " & vbNewLine &
"`P`.`Honoraire`          AS `Honoraire`,   " & vbNewLine &
"`P`.`CommissionPourcent` AS `CommissionPourcent`,   " & vbNewLine &
"`P`.`CommissionMontant`  AS `CommissionMontant`,   " & vbNewLine &
"`P`.`Notes`              AS `Notes`,   " & vbNewLine &
"`P`.`Groupe`             AS `Groupe`,   " & vbNewLine &
"`P`.`NoPolice`           AS `NoPolice`,   " & vbNewLine &
"`P`.`TaskDate`           AS `TaskDate`,   " & vbNewLine &
"`SP`.`NomCourtFR`        AS `SP_NomCourtFR`,   " & vbNewLine &
"`SP`.`NomCourtEN`        AS `SP_NomCourtEN`,   " & vbNewLine &
"`SP`.`NomLongFR`         AS `SP_NomLongFR`,   " & vbNewLine &
"`SP`.`NomLongEN`         AS `SP_NomLongEN`,   " & vbNewLine &
"`SP`.`Code`              AS `SP_Code`,   " & vbNewLine &
"`CL`.`DescCourtFR`       AS `CL_DescCourtFR`,  " & vbNewLine &
"`CL`.`DescCourtEN`       AS `CL_DescCourtEN`,   " & vbNewLine &
"`CL`.`DescLongFR`        AS `CL_DescLongFR`,  " & vbNewLine &
"`CL`.`DescLongEN`        AS `CL_DescLongEN`,  " & vbNewLine &
"`CL`.`Classe`            AS `CL_Classe`,   " & vbNewLine &
"`CI`.`NomCourtFR`        AS `CI_NomCourtFR`,   " & vbNewLine &
"`CI`.`NomCourtEN`        AS `CI_NomCourtEN`,   " & vbNewLine &
"`CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,   " & vbNewLine &
"`CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,   " & vbNewLine &
"`CI`.`NomLongFR`         AS `CI_NomLongFR`,   " & vbNewLine &
"`CI`.`NomLongEN`         AS `CI_NomLongEN`,   " & vbNewLine &
"`G`.`DescCourtFR`        AS `G_DescCourtFR`,  " & vbNewLine &
"`G`.`DescCourtEN`        AS `G_DescCourtEN`,  " & vbNewLine &
"`G`.`DescLongFR`         AS `G_DescLongFR`,   " & vbNewLine &
"`G`.`DescLongEN`         AS `G_DescLongEN`,   " & vbNewLine &
"`M`.`TextFR`             AS `M_TextFR`,   " & vbNewLine &
"`M`.`TextEN`             AS `M_TextEN`,   " & vbNewLine &
"`M`.`CodeFR`             AS `M_CodeFR`,   " & vbNewLine &
"`M`.`CodeEN`             AS `M_CodeEN`,  " & vbNewLine &
"IFNULL(`F`.`ShortCode`,'')  AS `F_ShortCode`,   " & vbNewLine &
"IF((`NP`.`NbProp` > 0) OR (`P`.`PWLien` IS NOT NULL AND `P`.`PWLien` <> ''),_utf8'0,0,200,0,1',_utf8'0,0,0,0,0') AS `GenreForeColor`,   " & vbNewLine &
"IF((`NS`.`NbSin` > 0),_utf8'0,180,0,0,1',_utf8'0,0,0,0,0') AS `LigneForeColor`,   " & vbNewLine &
"`P`.`PWLien`," & vbNewLine &
"  IF(P.HasScans,_utf8'255,255,255,0',_utf8'0') AS `ImageBackColor`," & vbNewLine &
"    "", pFicheClient, "" AS SubRequestFicheClient"");" & vbNewLine &
"SET pRequete = CONCAT(""FROM `Polices` `P`        " & vbNewLine &
"          LEFT JOIN `lstStatusPolice` `SP`          " & vbNewLine &
"            ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice` " & vbNewLine &
"          LEFT JOIN `Classes` `CL` " & vbNewLine &
"            ON `P`.`FKClasse` = `CL`.`PKClasse` " & vbNewLine &
"          LEFT JOIN `CieDetails` `CI`        " & vbNewLine &
"            ON `P`.`FKCie` = `CI`.`PKCieDetail` " & vbNewLine &
"          LEFT JOIN `Genres` `G` " & vbNewLine &
"            ON `P`.`FKGenre` = `G`.`PKGenre` " & vbNewLine &
"          LEFT JOIN Financiers AS F " & vbNewLine &
"            ON F.PKFInancier = IF(P.FKMode = 1,P.FKFinancier,P.PaymentMethod)    " & vbNewLine &
"          LEFT JOIN `LstMode` `M` " & vbNewLine &
"            ON `P`.`FKMode` = `M`.`PKMode` " & vbNewLine &
"          LEFT JOIN FaceTemp AS `NP` " & vbNewLine &
"            ON  `P`.`FKFicheClient` = `NP`.`FKFicheClient` AND  `P`.`PoliceNum` = `NP`.`NoPolice`      " & vbNewLine &
"          LEFT JOIN SinistreTemp AS `NS` " & vbNewLine &
"            ON `P`.`FKFicheClient` = `NS`.`FKFicheClient` " & vbNewLine &
"            AND `P`.`PoliceNum` = `NS`.`NoPolice`"");                        " & vbNewLine &
"IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere, ""  "",pGroup,"" "",pOrder);         ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere, ""  "",pGroup,"" "",pOrder);        END IF;                    " & vbNewLine &
"PREPARE stmt FROM @pRequete; " & vbNewLine &
"  EXECUTE stmt;     " & vbNewLine &
"  END"


        ' pWhere, pGroup and pOrder are appended verbatim in that order, so each must carry its
        ' own keyword (WHERE, GROUP BY, ORDER BY) or be empty. A blank or all-space pChamps
        ' selects the default column list; any other value replaces that list entirely, and the
        ' temporary tables are rebuilt either way. Callers should pass empty strings rather than
        ' NULL, because CONCAT with any NULL argument returns NULL and leaves nothing to prepare.
        AddToDictio("SP_V_DetailsPolicesAvecCouleurs", NewRoutine)
    End Sub
#End Region

#Region "Version 1.10.10"
    ''' <summary>
    ''' Version 1.10.10 consists only of index creation.
    ''' </summary>
    Private Sub Changement_1_10_10()

        'Index SQL
        ChangementDavid_1_10_10()

    End Sub
    ''' <summary>
    ''' These indexes serve the per-client lookups of SP_V_DetailsPolicesAvecCouleurs. Its
    ''' SinistreTemp fill filters Sinistres on FKFicheClient and groups by FKFicheClient and
    ''' NoPolice, which the composite FKFicheClientNoPol index matches column for column. Each
    ''' FaceTemp branch filters AutoProp, HabiProp or CommProp on FKFicheClient. The arguments are
    ''' table, index name and column list. The name FKFicheClient is reused on several tables, which
    ''' MySQL allows because index names are scoped to their table.
    ''' </summary>
    Private Sub ChangementDavid_1_10_10()
        G_DBConnection.AddIndexToTable("Sinistres", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("Sinistres", "FKFicheClientNoPol", "FKFicheClient, NoPolice")
        G_DBConnection.AddIndexToTable("AutoProp", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("HabiProp", "FKFicheClient", "FKFicheClient")
        G_DBConnection.AddIndexToTable("CommProp", "FKFicheClient", "FKFicheClient")
    End Sub
#End Region

#Region "Version 1.10.11"
    ''' <summary>
    ''' The indexes are created first, including the DroitProducteurs index on FKEmployer, FKCabinet
    ''' and FKSuccursale. The procedure registered next joins DroitProducteurs on exactly those
    ''' three columns.
    ''' </summary>
    Private Sub Changement_1_10_11()
        ChangementDavid_1_10_11()
        ChangementStoreProc_1_10_16()

    End Sub

    ''' <summary>
    ''' The AlterColumnToTable call states the enum list twice, once as the column type and once
    ''' inside the ALTER statement, so a value added to one must be added to the other. The ALTER
    ''' also fixes the column to utf8 with utf8_unicode_ci collation and lets it be NULL.
    ''' </summary>
    Private Sub ChangementDavid_1_10_11()
        'Sans papier qui permet de savoir si la fiche client contient des fichiers sans papiers
        G_DBConnection.AddIndexToTable("FilesSansPapier", "FKFicheClient", "FKFicheClient")

        'Pour le load des conditions générales par groupe dans l'édition de documents
        G_DBConnection.AddIndexToTable("EvrorenPublic.CodeNonCSIO", "Groupe", "Groupe")
        'Pour le load des conditions générales par groupe et code dans l'édition de documents
        G_DBConnection.AddIndexToTable("EvrorenPublic.CodeNonCSIO", "GroupeCode", "Groupe, Code")
        'Pour fiche client
        G_DBConnection.AddIndexToTable("DroitProducteurs", "FKEmployerCabinetSuccursale", "FKEmployer, FKCabinet, FKSuccursale")

        'Enum avezs Facture en int alors que la macro s'en servait
        G_DBConnection.AlterColumnToTable("QuickMessage", "Type", "enum('Facture','TitreDeTacheSuivis','TitreTacheToutSaufSuivis','ReleveDeCompte','Transfert','Encaissement','Remboursement','ContenuDeTache','Ajustement')", "alter table `QuickMessage` change `Type` `Type` enum('Facture','TitreDeTacheSuivis','TitreTacheToutSaufSuivis','ReleveDeCompte','Transfert','Encaissement','Remboursement','ContenuDeTache','Ajustement') character set utf8 collate utf8_unicode_ci NULL ", False)
    End Sub
    ''' <summary>
    ''' Builds SP_V_DownloadFindClientSansPol, which lists client records from FicheClient with
    ''' their Clients contact fields. Unlike the policy procedure it takes no client id, so pWhere
    ''' alone narrows the rows. Each FicheClient row yields one row per matching Clients row, or one
    ''' row with NULL contact fields when none match. The default list ends with constant columns
    ''' (-1 and 'N') that are the same on every row. P_PKPolice is text: PKFicheClient 42 gives '42
    ''' -  -1'.
    ''' </summary>
    Private Sub ChangementStoreProc_1_10_16()
        ' The string pieces are joined without line breaks, so each one starts or ends with a
        ' space; removing one would run two SQL tokens together. Succursales and DroitProducteurs
        ' are not read by the default columns. They matter only when pWhere, pGroup or pChamps
        ' refer to S or DP, or when several DroitProducteurs rows match and repeat a client.
        Dim NewRoutine As New mEvroren.Routine
        NewRoutine.RoutineType = e_RoutineType.StoredProc
        'Table à créer si besoin
        NewRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        'Requete de la StoredProc ou de la function
        NewRoutine.RoutineDefinition = "BEGIN DECLARE pRequete TEXT; DECLARE pChampsDefault TEXT; " &
           " SET pChampsDefault = "" CAST(CONCAT(`FC`.`PKFicheClient`,' - ',' -1') AS CHAR CHARSET utf8) AS `P_PKPolice`, " &
           " `C`.`Nom` AS `C_Nom`, `C`.`Prenom` AS `C_Prenom`, `C`.`Telephone` AS `C_Telephone`, " &
           " `C`.`Adresse` AS `C_Adresse`, `C`.`Ville` AS `C_Ville`, `C`.`CodePostal` AS `C_CodePostal`, " &
           " `C`.`Rue` AS `C_Rue`, `C`.`App` AS `C_App`, `C`.`Province` AS `C_Province`, " &
           " `FC`.`PKFicheClient` AS `FC_PKFicheClient`, " &
           " -1 AS `P_PoliceNum`, 'N' AS `SP_Code`, -1 AS `CL_Classe`, -1 AS `CI_PKCieDetail` " &
           " ""; " &
           " SET pRequete = ""FROM (((       " &
           " `FicheClient` `FC`               " &
           " LEFT JOIN `Clients` `C`        " &
           " ON (`FC`.`PKFicheClient` = `C`.`FKFicheClient`))     " &
           " LEFT JOIN `Succursales` `S`       " &
           " ON ((`FC`.`FKSucc` = `S`.`ID`)))    " &
           " LEFT JOIN `DroitProducteurs` `DP`      " &
           " ON (((`FC`.`FKEmploye` = `DP`.`FKEmployer`)           " &
           " AND (`FC`.`FKCabinet` = `DP`.`FKCabinet`)           " &
           " AND (`FC`.`FKSucc` = `DP`.`FKSuccursale`))))"";" &
           "  IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);         " &
           "ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);           END IF;                     " &
           " PREPARE stmt FROM @pRequete;   EXECUTE stmt; END"
        ' ChangeTab is True here, while both other routines in this module set it False; it is
        ' assigned after RoutineDefinition but still before AddToDictio receives the routine.
        NewRoutine.ChangeTab = True
        AddToDictio("SP_V_DownloadFindClientSansPol", NewRoutine)


    End Sub
#End Region

#Region "Version  1.10.19"
    ''' <summary>
    ''' Version 1.10.19 registers only SP_V_InfoCheque.
    ''' </summary>
    Private Sub Changement_1_10_19()
        'StoredProc
        ChangementStoredProc_1_10_19()

    End Sub
    ''' <summary>
    ''' SP_V_InfoCheque reads the Cheques table directly, producing one row per cheque that pWhere
    ''' keeps, with no SUM and no GROUP BY. It uses the same amount-to-words columns as
    ''' SP_V_InfoChequeGL. pWhere is its only parameter, so the column list cannot be changed by
    ''' callers. For 1234.05, FORMAT gives '1,234.05' and SUBSTRING_INDEX keeps '05'. MySQL compares
    ''' that text with the integer key as 5, and LPAD turns the matched key back into '05' at the
    ''' end of ValeurCentFR and ValeurCentEN. Chiffre is 1234, Montant '$1,234.05' and MontantApr
    ''' '1,234.05$'.
    ''' </summary>
    Private Sub ChangementStoredProc_1_10_19()
        Dim NewRoutine As mEvroren.Routine
        ' The date columns split C.Date into single characters: Annee1 to Annee4 are the four year
        ' digits, Mois1 and Mois2 the zero-padded month, and Jour1 and Jour2 the zero-padded day.
        ' DateAMJ and DateJMA use a two-digit year instead.
        NewRoutine.ChangeTab = False
        'Section paramètre pour les storedProcedure et les functions
        '#############################################################
        NewRoutine.RoutineType = e_RoutineType.StoredProc

        'Table à créer si besoin
        NewRoutine.RoutineVariables = "(pWhere TEXT)"
        'Requete de la StoredProc ou de la function
        NewRoutine.RoutineDefinition = "BEGIN
    DECLARE pRequete TEXT;
    DECLARE pChampsDefault TEXT;

SET pChampsDefault = ""RPAD(TRIM(CONCAT(
                               IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',
                               IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  
                               IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  
                               IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))
                                   ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ,
                               RPAD(TRIM(CONCAT(
                                 IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  
                                 IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  
                                 IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  
                                 IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 
                                 ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN,
                               CONCAT(RPAD(TRIM(CONCAT(
                                 IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',
                                 IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  
                                 IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  
                                 IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 
                                 ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00'))AS ValeurCentFR ,
                               CONCAT(RPAD(TRIM(CONCAT(
                                 IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  
                                 IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  
                                 IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  
                                 IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 
                                 ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00')) AS ValeurCentEN,
                               DATE_FORMAT(C.`Date`,'%y %m %d') AS DateAMJ, 
                               DATE_FORMAT(C.`Date`,'%d %m %y') AS DateJMA, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),1,1) AS Annee1, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),2,1) AS Annee2, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),3,1) AS Annee3, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),4,1) AS Annee4, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%m'),1,1) AS Mois1, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%m'),2,1) AS Mois2, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%d'),1,1) AS Jour1, 
                               SUBSTRING(DATE_FORMAT(C.`Date`,'%d'),2,1) AS Jour2, 
                               C.Nom, 
                               C.Rue, 
                               C.Ville,
                               C.Province,
                               C.CodePostal, 
                               C.NoCheque, 
                               C.NomClient, 
                               C.Amount, 
                               C.NoPolice,
                               C.FKFicheClient, 
                               FLOOR(Amount) AS Chiffre, 
                               IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, 
                               IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN, 
                               FORMAT(Amount,2) AS MontantChq, 
                               SUBSTRING_INDEX(FORMAT(C.Amount,2),'.',-1) AS Cents, 
                               CONCAT('$',FORMAT(Amount,2)) AS Montant, 
                               CONCAT(FORMAT(Amount,2),'$') AS MontantApr "";

SET pRequete = ""FROM Cheques AS C 
                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil
                          ON CELBil.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000000000000) / 1000000000)
                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil
                          ON CELMil.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000000000) / 1000000)
                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho
                          ON CELTho.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000000) / 1000)
                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent
                          ON CELCent.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000))
                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous 
                          ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(C.Amount,2),'.',-1)"";

        SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere);
                    
        PREPARE stmt FROM @pRequete;

EXECUTE stmt;
END"

        AddToDictio("SP_V_InfoCheque", NewRoutine)
    End Sub
#End Region

#Region "Version 1.10.23"
    Private Sub changement_1_10_23()
        ChangementMaxime_1_10_23()

    End Sub
    ''' <summary>
    ''' Moves every Taches row whose FkType is -1 to FkType 4. The count runs first, so the UPDATE
    ''' is only sent when at least one such row exists. After one successful pass no row has -1
    ''' left, so a later run finds a count of 0 and sends nothing.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_23()


        ' The UPDATE repeats the FkType = -1 condition itself, so it touches only those rows even
        ' if the table changed between the count and the update.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Taches WHERE FkType = -1", 0) > 0 Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET FkType = 4 WHERE FkType = -1;")
        End If
    End Sub
#End Region

#Region "Version 1.10.25"
    ''' <summary>
    ''' Runs the two 1.10.25 steps in the order written.
    ''' </summary>
    Private Sub Changement_1_10_25()
        ChangementMaxime_1_10_25()
        ChangementDavid_1_10_25()
    End Sub
#End Region


End Module
