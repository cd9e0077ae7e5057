' Applies database schema and data changes for steps 70 to 87 of the 1.9 series, each step being a
' Changements_1_9_NN routine that calls one or more named sub-steps in a fixed order. Most
' sub-steps first read the current state (information_schema counts, existing rows or values) and
' change the database only when that state differs, so a second run skips them. AddColumnToTable
' and AlterColumnToTable receive the target table, a column name and the complete ALTER text.
' Stored procedures are not run here: each is described in a Routine value and passed to
' AddToDictio under its procedure name. All database access goes through the shared
' G_DBConnection.
Partial Public Module Changement_1_09
    ''' <summary>
    ''' Step 70 adds the eMail index and then the user-rights column; the two changes do not depend
    ''' on each other.
    ''' </summary>
    Private Sub Changements_1_9_70()
        ChangementIndex_1_9_70()
        ChangementKevin_1_9_70()
    End Sub

    Private Sub ChangementIndex_1_9_70()
        ' information_schema.statistics holds one row per indexed column, so an existing FKClient
        ' index gives a count of 4, not 1; only a count of zero lets the ALTER run, and that keeps
        ' a rerun from failing on a duplicate index name.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) AS index_exists FROM information_schema.statistics WHERE TABLE_SCHEMA = DATABASE() AND Table_Name = 'eMail' AND INDEX_NAME = 'FKClient';") = 0 Then
            ' FKClient is the leading column, so queries filtering on FKClient alone, or on
            ' FKClient plus FaceType, can use this index.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `eMail` ADD  INDEX `FKClient` (`FKClient`,`FaceType`,`FKProp`,`Actif`);")
        End If
    End Sub

    Private Sub ChangementKevin_1_9_70()
        ' The new right defaults to 0, so every existing user starts without it; the second
        ' argument names the column that the ALTER text adds, so keep the two in step if either is
        ' renamed.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Client_Tache_CompleteDirect", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Client_Tache_CompleteDirect` TINYINT(1) DEFAULT 0  NULL AFTER `D_Client_Tache`;", True, "DATABASE()")
    End Sub

    Private Sub Changements_1_9_72()
        ChangementMaxime_1_9_72()
        ChangementsKevin_1_9_72()
    End Sub

    Private Sub ChangementMaxime_1_9_72()
        ' Before each update, @TypeProdOri reads the row's current stored type. When the type
        ' changes, every commission row for the same module and employer whose Fin is '3000-01-01'
        ' is copied with the new type and Debut set to now; the UPDATE then sets Fin to now only
        ' on rows of the old type. The INSERT must come first and the TypeProd filter is needed:
        ' the copies also carry Fin '3000-01-01' but the new type, so they stay open. Example:
        ' type 2 changed to 5 closes the type-2 rows and adds type-5 copies. A NULL old type makes
        ' the comparison NULL, so nothing happens.
        G_DBConnection.GenerateTrigger("DroitProducteurs", "DroitProducteurs_BeforeUpdate", "BEFORE UPDATE", "BEGIN
	SET @DateUpdate = NOW();
	SET new.UpdateDate = @DateUpdate;
	SET @TypeProdOri = (SELECT FKTypeProduction FROM DroitProducteurs WHERE PKDroitProducteur = new.PKDroitProducteur);
	IF new.FKtypeProduction <> @TypeProdOri THEN
	  SET @FKEmployer = new.FKEmployer;
	  SET @FKModule = new.FKModule;	  
	  INSERT INTO CommissionPayableProducteurs (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`,`TypeProd`,`FKTypeCommission`,`FKCodeFact`,`FKCOdeEnc`,`TauxCom`,`Debut`,`Fin`)
	  (SELECT `FKCabinet`, `FKSuccursale`, `FKModule`, `FKProducteur`, `FKEmployerPaye`, `PartPaye`, `TypeUser`, new.FKtypeProduction, `FKTypeCommission`, `FKCodeFact`, `FKCOdeEnc`, `TauxCom`, @DateUpdate, `Fin` 
            FROM `CommissionPayableProducteurs` WHERE FKModule = @FKModule AND FKEmployerPaye = @FKEmployer AND `Fin` = '3000-01-01');
          UPDATE `CommissionPayableProducteurs` SET `Fin` = @DateUpdate WHERE FKModule = @FKModule AND FKEmployerPaye = @FKEmployer AND `Fin` = '3000-01-01' AND TypeProd = @TypeProdOri;
	END IF;
    END", False)

        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'Depot'") <> " GROUP_CONCAT(DISTINCT O.FKClient  SEPARATOR ' | ') AS FKClient,
 GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) SEPARATOR ' | ') AS Nom,
 GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) SEPARATOR ' | ') AS NomInvert,
 O.DateEff,
 LCSC.DescCourteFR as LCSC_DescCourteFR,
 LCSC.DescCourteEN as LCSC_DescCourteEN,
 O.FKCodeSousCode,
 Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut,
 SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, O.Reference" Then
            ' Maps column name to new value for G_DBConnection.Update; SelectColumns is the only
            ' column this step writes.
            Dim Rapport As New Dictionary(Of String, String)

            Rapport.Add("SelectColumns", " GROUP_CONCAT(DISTINCT O.FKClient  SEPARATOR ' | ') AS FKClient,
 GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) SEPARATOR ' | ') AS Nom,
 GROUP_CONCAT(DISTINCT TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) SEPARATOR ' | ') AS NomInvert,
 O.DateEff,
 LCSC.DescCourteFR as LCSC_DescCourteFR,
 LCSC.DescCourteEN as LCSC_DescCourteEN,
 O.FKCodeSousCode,
 Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut,
 SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, O.Reference")

            ' The WHERE text limits the change to the Depot report row.
            G_DBConnection.Update("Rapports", Rapport, "Ident = 'Depot'", False)
        End If
    End Sub

    Private Sub ChangementsKevin_1_9_72()
        ' The rename runs only when no Operation_Nouvelle row has the new French description yet,
        ' so a second run does nothing.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE DescFR = 'Opérations de nouvelle affaire' AND Ident = 'Operation_Nouvelle';", 0) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET DescFR = 'Opérations de nouvelle affaire', DescEn = 'New policy operations' WHERE Ident = 'Operation_Nouvelle';")
        End If

        ' TABLE_CATALOG is always 'def' in MySQL, so that filter excludes nothing; the check
        ' matches the one in step 70.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM INFORMATION_SCHEMA.STATISTICS WHERE `TABLE_CATALOG` = 'def' AND `TABLE_SCHEMA` = DATABASE() AND `TABLE_NAME` = 'Taches' AND `INDEX_NAME` = 'TacheLink'", 0) = 0 Then
            ' The composite index starts with FkSousType, so it helps only queries that filter on
            ' that column first.
            G_DBConnection.ExecuteNonQueryDistantWithVariable("ALTER TABLE `Taches` ADD  INDEX `TacheLink` (`FkSousType`, `FkType`, `FkEmployerDeQui`, `FkConcernat`, `FKFicheClient`, `FKPolice`, `FkEmployerModifi`);", True)
        End If

        ' The key 67 is inserted explicitly, so the existence check keeps a second run from
        ' failing on a duplicate primary key.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType = 67", 0) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LogType` (`PKLogType`, `DescFR`, `DescEN`) VALUES ('67', 'Créé un courriel de contact Vellatix', 'Vellatix contact email creation');")
        End If
    End Sub

    Private Sub Changements_1_9_74()
        ChangementMaxime_1_9_74()
        ChangementStoredProc_1_9_74()
    End Sub

    Private Sub ChangementMaxime_1_9_74()
        ' The single statement adds three columns, but only FactIntFinFR is passed as the column
        ' name; FactIntFinActif defaults to 0, so the label starts hidden.
        G_DBConnection.AddColumnToTable("Cabinets", "FactIntFinFR", "ALTER TABLE `Cabinets` ADD COLUMN `FactIntFinFR` VARCHAR(30) NULL  COMMENT 'Texte francais du label interet finacement' AFTER `FactFraisEN`, ADD COLUMN `FactIntFinEN` VARCHAR(30) NULL  COMMENT 'Texte anglais du label interet finacement' AFTER `FactIntFinFR`, ADD COLUMN `FactIntFinActif` TINYINT(1) DEFAULT 0 NULL  COMMENT 'Savoir si on doit afficher le texte des interet de financement dans les paiement' AFTER `FactIntFinEN`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("eMail", "C28", "ALTER TABLE `eMail` ADD COLUMN `C28` TINYINT(1) DEFAULT 0 NULL  COMMENT 'Savoir si la loi C28 est accepte' AFTER `Main`;", True, "DATABASE()")

        G_DBConnection.AddIndexToTable("LstSalutation", "Codes", "Code")
        ' The LEFT JOIN on a constant condition pairs every client with the CodeCSIO 'O' relation.
        ' Clients whose relation is 1 and who are not their file's FKClient take that relation's
        ' key. If no 'O' row exists, they get NULL. A client without a matching file compares
        ' against NULL and is skipped. Updated rows leave the value 1, so a rerun touches only new
        ' cases, unless the 'O' key is itself 1.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Clients AS C LEFT JOIN FicheClient AS FC ON FC.PKFicheClient = C.FKFicheClient LEFT JOIN `LstRelationIndividu` AS LRI ON LRI.CodeCSIO = 'O' SET C.FKRelIndividu = LRI.PKRelIndividu WHERE C.FKRelIndividu = 1 AND C.PKClient <> FC.FKClient;")

        ' The statement also redefines FicheClientDisplay as a nullable TINYINT(1) before adding
        ' RechercheDisplay after it; step 76 later widens both columns.
        G_DBConnection.AddColumnToTable("EmployesPreference", "RechercheDisplay", "ALTER TABLE `EmployesPreference` CHANGE `FicheClientDisplay` `FicheClientDisplay` TINYINT(1) NULL, ADD COLUMN `RechercheDisplay` TINYINT(1) NULL AFTER `FicheClientDisplay`;", True, "DATABASE()")
    End Sub

    Private Sub ChangementStoredProc_1_9_74()
        Dim r As Routine
        r.RoutineType = e_RoutineType.StoredProc
        ' Callers must pass full clauses, including the WHERE, GROUP BY and ORDER BY keywords or
        ' empty strings, because the procedure joins them with spaces after its FROM block.
        r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The body first adds each qualifying new or renewal operation (N or R, or DEP/DUP whose
        ' SousCode is neither X nor Y) to TempDuplicataPossible when it is not already there; the
        ' LEFT JOIN plus HAVING tesFK IS NULL keeps out duplicates. It then stores per client and
        ' policy counts in TempNbNouvNRen, adding missing pairs and filling counts of 0. Each
        ' client and policy's latest cancellation is then matched to a new operation with the same
        ' client, effective date and class, a policy number at least as high and, for the same
        ' policy, a later DateOp. A blank pChamps selects pChampsDefault.
        r.RoutineDefinition = "BEGIN		DECLARE pRequete TEXT;	DECLARE pChampsDefault TEXT;		INSERT INTO `TempDuplicataPossible`	(SELECT AssureurNouv, DateEff, DateOp, FKClient, NoIARD, FKClasse, FkPolice, Total, PKUser, PKProducteur, NomClientNouv, NomEmployerNouv, NomProdNouv FROM 	(SELECT 	      TDP.FKClient AS tesFK,	      CD.NomMoyenFR AS AssureurNouv,	      DATE(O.DateEff) AS DateEff,	      O.DateOp, 	      O.FKClient, 	      O.NoIARD, 	      O.FKClasse, 	      O.FkPolice, 	      SUM(O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant) AS Total, 	      O.PKUser, 	      O.PKProducteur, 	      TRIM(CONCAT(IFNULL(Cl.Nom, ''),' ',IFNULL(Cl.Prenom, ''))) AS NomClientNouv, 	      TRIM(CONCAT(IFNULL(E.Nom, ''),' ',IFNULL(E.Prenom, ''))) AS NomEmployerNouv, 	      TRIM(CONCAT(IFNULL(P.Nom, ''),' ',IFNULL(P.Prenom, ''))) AS NomProdNouv 	    FROM	      Operation AS O	      LEFT JOIN Employers AS E 	        ON E.PKEmployer = O.PKUser 	      LEFT JOIN Employers AS P 	        ON P.PKEmployer = O.PKProducteur	      LEFT JOIN CieDetails AS CD	        ON CD.PKCieDetail = O.FKCie	      LEFT JOIN Polices AS Pol	        ON Pol.FKFicheClient = O.FKClient	        AND Pol.PoliceNum = O.FkPolice	      LEFT JOIN Clients AS Cl	        ON Cl.PKClient = Pol.FKAssure	      LEFT JOIN TempDuplicataPossible AS TDP	        ON TDP.FKClient = O.FKClient	        AND TDP.FkPolice = O.FkPolice	        AND TDP.FKClasse = O.FKClasse	        AND TDP.DateEff = DATE(O.DateEff)	    WHERE (O.`Code` IN ('N', 'R') 	      OR (O.`Code` IN ('DEP', 'DUP') AND O.SousCode NOT IN ('X', 'Y'))) 	      GROUP BY O.FKClient, O.FkPolice, O.NumOperation	      HAVING tesFK IS NULL) AS O);	   	   INSERT INTO TempNbNouvNRen (SELECT FKClient,FkPolice, NBCopy FROM (SELECT TNR.`NBNouvNRen`, O.FKClient, O.FkPolice, COUNT(*) AS NBCopy FROM Operation AS O LEFT JOIN TempNbNouvNRen AS TNR ON TNR.FKFicheClient = O.FKClient AND TNR.FKPolice = O.FkPolice WHERE `Code` IN ('R','N') OR (`Code` IN ('DUP','DEP') AND SousCode = 'N') GROUP BY O.FKClient, O.FkPolice HAVING TNR.`NBNouvNRen` IS NULL) AS O);	   UPDATE TempNbNouvNRen AS TNR JOIN (SELECT TNR.`NBNouvNRen`, O.FKClient, O.FkPolice, COUNT(*) AS NBCopy FROM Operation AS O LEFT JOIN TempNbNouvNRen AS TNR ON TNR.FKFicheClient = O.FKClient AND TNR.FKPolice = O.FkPolice WHERE `Code` IN ('R','N') OR (`Code` IN ('DUP','DEP') AND SousCode = 'N') GROUP BY O.FKClient, O.FkPolice HAVING TNR.`NBNouvNRen` = 0) AS O ON TNR.FKFicheClient = O.FkClient AND TNR.FKPolice = O.FkPolice SET TNR.NBNouvNRen = O.NBCopy;		SET pChampsDefault = ""O.`RaisonDesc`,	  C.DescCourtFR AS Classe,	  CD.NomMoyenFR AS AssureurAnnul,	  TRIM(CONCAT(IFNULL(Cl.Nom, ''),' ',IFNULL(Cl.Prenom, ''))) AS NomAssureAnnul,	  TRIM(CONCAT(IFNULL(E.Nom, ''),' ',IFNULL(E.Prenom, ''))) AS NomEmployerAnnul,	  TRIM(CONCAT(IFNULL(P.Nom, ''),' ',IFNULL(P.Prenom, ''))) AS NomProdAnnule,	  O.FKClient AS FCAnnule,	  O.FkPolice AS PoliceAnnule,	  O.NoIARD AS NoContratAnnule,	  O.DateOp AS DateOpAnnule,	  O.DateEff AS DateEffAnnule,	  (O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant) AS MontantAnnule,	  OO.AssureurNouv,  	  OO.NomClientNouv,	  OO.NomEmployerNouv,	  OO.NomProdNouv,  	  OO.FKClient AS FCNouveau,	  OO.FkPolice AS PoliceNouveau,	  OO.NoIARD AS NoContratNouveau,	  OO.DateOp AS DateOpNouveau,	  OO.DateEff AS DateEffNouveau,	  OO.Total AS MontantNouveau "";		SET pRequete = ""FROM	  Operation AS O 	  LEFT JOIN TempDuplicataPossible AS OO	    ON OO.FKClient = O.FKClient 	    AND OO.DateEff = DATE(O.DateEff) 	    AND OO.FKClasse = O.FKClasse 	    AND OO.FkPolice >= O.FkPolice	    AND OO.`DateOp` > IF(OO.FkPolice = O.FkPolice, O.`DateOp`,'1900-01-01')	  LEFT JOIN Employers AS E 	    ON E.PKEmployer = O.PKUser 	  LEFT JOIN Employers AS P 	    ON P.PKEmployer = O.PKProducteur 	  LEFT JOIN Classes AS C 	    ON C.PKClasse = O.FKClasse	  LEFT JOIN CieDetails AS CD	    ON CD.PKCieDetail = O.FKCie	  LEFT JOIN Polices AS Pol	    ON Pol.FKFicheClient = O.FKClient	    AND Pol.PoliceNum = O.FkPolice	  LEFT JOIN Clients AS Cl	    ON Cl.PKClient = Pol.FKAssure	  LEFT JOIN TempNbNouvNRen AS TNR	    ON TNR.FKFicheClient = O.FKClient	    AND TNR.FKPolice = O.FkPolice	  JOIN (SELECT O.`FKClient`, O.`FkPolice`, MAX(O.NumOperation) AS PkOperation FROM Operation AS O WHERE (O.`Code` = 'X' OR (O.`Code` IN ('DEP', 'DUP') AND O.SousCode = 'X')) GROUP BY O.FKClient, O.FkPolice HAVING PkOperation <> 0) AS AN	    ON AN.PkOperation = O.`NumOperation`	    AND AN.FKClient = O.FKClient	    AND AN.FkPolice = O.`FkPolice`"";		  IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	         ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	  END IF;	          	  PREPARE stmt FROM @pRequete;		  EXECUTE stmt;	END"
        r.ChangeTab = True
        ' The procedure is registered under this name rather than created here.
        AddToDictio("SP_V_DeplacePossible", r)
    End Sub

    Private Sub Changements_1_9_76()
        ChangementMaxime_1_9_76()
        ChangementStoredproc_1_9_76()
    End Sub

    Private Sub ChangementMaxime_1_9_76()
        ' One statement adds both subtotal bounds with a default of 0; only SousTotalDe is passed
        ' as the column name.
        G_DBConnection.AddColumnToTable("GLCode", "SousTotalDe", "ALTER TABLE `GLCode` ADD COLUMN `SousTotalDe` SMALLINT(5) DEFAULT 0 NULL AFTER `FKCode`, ADD COLUMN `SousTotalA` SMALLINT(5) DEFAULT 0 NULL AFTER `SousTotalDe`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("GLCode", "IncludeInSousTotal", "ALTER TABLE `GLCode` ADD COLUMN `IncludeInSousTotal` TINYINT(1) DEFAULT 0 NULL AFTER `DeepPrequel`;", True, "DATABASE()")

        ' This widens FicheClientDisplay and RechercheDisplay to SMALLINT(2), so it depends on
        ' step 74 having added RechercheDisplay.
        G_DBConnection.AlterColumnToTable("EmployesPreference", "FicheClientDisplay", "SMALLINT(2)", "ALTER TABLE `EmployesPreference` CHANGE `FicheClientDisplay` `FicheClientDisplay` SMALLINT(2) NULL,CHANGE `RechercheDisplay` `RechercheDisplay` SMALLINT(2) NULL;", False)
    End Sub

    Private Sub ChangementStoredproc_1_9_76()
        Dim r As Routine
        r.ChangeTab = False
        r.RoutineType = e_RoutineType.StoredProc
        r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Every CarteRose field falls back to an empty string. A missing date gives '1753-01-01'
        ' in year-first form, while a present date is formatted day-month-year, for example
        ' '05-03-2024'. Vehicle years of 0 show as blank. The inner JOIN drops cards with no
        ' matching Succursales row. Logo is always returned empty. Field selection and clause
        ' joining work as in SP_V_DeplacePossible.
        r.RoutineDefinition = "BEGIN

DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;

SET pChampsDefault = ""
				IFNULL(CR.`SuccursaleDisplay`,'') AS SuccursaleDisplay,
				IFNULL(CR.`NomAssure1`,'') AS NomAssure1,
				IFNULL(CR.`NomAssure2`,'') AS NomAssure2,
				IFNULL(CR.`Rue`,'') AS Rue,
				IFNULL(CR.`App`,'') AS App,
				IFNULL(CR.`Ville`,'') AS Ville,
				IFNULL(CR.`Province`,'') AS Province,
				IFNULL(CR.`CodePostal`,'') AS CodePostal,
				IFNULL(TRIM(CONCAT(IFNULL(CR.`Rue`,''),' ',IFNULL(CR.`App`,''))),'') AS RueApp,
				IFNULL(TRIM(CONCAT(IFNULL(CR.`Ville`,''),', ', IFNULL(CR.`Province`,''),' ', IFNULL(CR.`CodePostal`,''))),'') AS VilProvCP,
				IFNULL(CR.`FKPolice`,'') AS FKPolice,
				IFNULL(CR.`NoPolice`,'') AS NoPolice,
				IFNULL(DATE_FORMAT(CR.`DateDebut`,'%d-%m-%Y'),'1753-01-01') AS DateDebut,
				IFNULL(DATE_FORMAT(CR.`DateFin`,'%d-%m-%Y'),'1753-01-01') AS DateFin,
				IFNULL(CR.`FKAssureur`,'') AS FKAssureur,
				IFNULL(IF(CR.`AutoAnnee1` = 0,'', CR.AutoAnnee1),'') AS AutoAnnee1,
				IFNULL(CR.`AutoMarque1`,'') AS AutoMarque1,
				IFNULL(CR.`AutoSerie1`,'') AS AutoSerie1,
				IFNULL(CR.`AutoVhCode1`,'') AS AutoVhCode1,
				IFNULL(IF(CR.`AutoAnnee2` = 0,'', CR.AutoAnnee2),'') AS AutoAnnee2,
				IFNULL(CR.`AutoMarque2`,'') AS AutoMarque2,
				IFNULL(CR.`AutoSerie2`,'') AS AutoSerie2,
				IFNULL(CR.`AutoVhCode2`,'') AS AutoVhCode2,
				IFNULL(IF(CR.`AutoAnnee3` = 0,'', CR.AutoAnnee3),'') AS AutoAnnee3,
				IFNULL(CR.`AutoMarque3`,'') AS AutoMarque3,
				IFNULL(CR.`AutoSerie3`,'') AS AutoSerie3,
				IFNULL(CR.`AutoVhCode3`,'') AS AutoVhCode3,
				IFNULL(IF(CR.`AutoAnnee4` = 0,'', CR.AutoAnnee4),'') AS AutoAnnee4,
				IFNULL(CR.`AutoMarque4`,'') AS AutoMarque4,
				IFNULL(CR.`AutoSerie4`,'') AS AutoSerie4,
				IFNULL(CR.`AutoVhCode4`,'') AS AutoVhCode4,
				IFNULL(CR.`FKCieDetail`,'') AS FKCieDetail,
				IFNULL(CR.`NomCie`,'') AS NomCie,
				IFNULL(CR.`AddresseCie`,'') AS AddresseCie,
				IFNULL(S.TelBurreau,'') AS TelBurreau,
				IFNULL(S.TelFax,'') AS TelFax,
				IFNULL(S.TelSansFrais,'') AS TelSansFrais,
				TRIM(S.NomLongFR) AS NomSucc_FR,
				TRIM(S.NomLongEN) AS NomSucc_EN,
				TRIM(CONCAT(TRIM(IFNULL(Adresse1,'')),' ',TRIM(IFNULL(Adresse2,'')))) AS AdressSuc,
				TRIM(IFNULL(MsgEnTeteFR,'')) SuccEnTete_FR,
				TRIM(IFNULL(MsgEnTeteEN,'')) SuccEnTete_EN,
				'' AS Logo"";

SET pRequete = ""FROM CarteRose AS CR
                JOIN Succursales AS S 
                ON S.ID = CR.FKSuccursale"";

IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""SELECT "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
END IF;          
        PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"
        AddToDictio("SP_V_CarteRoses", r)
    End Sub

    Private Sub Changements_1_9_81()
        ' CONCAT builds 'Code-SousCode', so Code P with SousCode N matches 'P-N'; a NULL SousCode
        ' makes CONCAT NULL and leaves that row out. The count guard skips the UPDATE when every
        ' listed code is already 0.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `LstCodeSousCodes` WHERE ChangeState <> 0 AND (`Code` IN ('M','E') OR CONCAT(`Code`,'-',`SousCode`) IN ('P-N','Q-N','N-N'))") > 0 Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET ChangeState = 0 WHERE ChangeState <> 0 AND (`Code` IN ('M','E') OR CONCAT(`Code`,'-',`SousCode`) IN ('P-N','Q-N','N-N'))")
        End If
    End Sub

    Private Sub Changements_1_9_87()
        ChangementMaxime_1_9_87()
        ChangementDavid_1_9_87()
        ChangementStoredProc_1_9_87()
    End Sub

    Private Sub ChangementMaxime_1_9_87()
        ' Only the F/C flag is read, but both F/C and F/Y are set; once F/C is set, F/Y is never
        ' updated again by this step.
        If Not G_DBConnection.GetDataScalar("SELECT AfficherDansDepotJournalier FROM LstCodeSousCodes WHERE `Code` = 'F' AND SousCode = 'C'") Then G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET AfficherDansDepotJournalier = 1 WHERE `Code` = 'F' AND SousCode IN ('C','Y')")
        ' Existing NULL values stay NULL; the default 0 applies only to rows inserted later.
        G_DBConnection.AlterColumnToTable("FilesSansPapier", "Deleted", "TINYINT(1)", "ALTER TABLE `FilesSansPapier` CHANGE `Deleted` `Deleted` TINYINT(1) DEFAULT 0 NULL;", False)

        G_DBConnection.AddColumnToTable("Cabinets", "MAJDateFacade", "ALTER TABLE `Cabinets` ADD COLUMN `MAJDateFacade` SMALLINT(2) DEFAULT 0 NULL  COMMENT 'savoir si on met a jours les date dans les facade active' AFTER `NouvelPolPlusDunAnTousPareil`;", True, "DATABASE()")
        ' Besides adding FactureClient and FactureFournisseur, the statement moves NameFR, NameEN
        ' and the table's default character set to utf8 with utf8_unicode_ci; FactureFournisseur,
        ' the last column added, is the name passed.
        G_DBConnection.AddColumnToTable("GLPaiementMethod", "FactureFournisseur", "ALTER TABLE `GLPaiementMethod` CHANGE `NameFR` `NameFR` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL, CHANGE `NameEN` `NameEN` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL, ADD COLUMN `FactureClient` TINYINT(1) DEFAULT 0 NULL AFTER `NameEN`, ADD COLUMN `FactureFournisseur` TINYINT(1) DEFAULT 0 NULL AFTER `FactureClient`, CHARSET=utf8, COLLATE=utf8_unicode_ci;;", True, "DATABASE()")
        ' The same statement moves FKGLEmployerVendeur after PKGLInvoice, places FKInvoiceType
        ' after it and converts the address and message columns and the table default to utf8 with
        ' utf8_unicode_ci.
        G_DBConnection.AddColumnToTable("GLInvoice", "FKInvoiceType", "ALTER TABLE `GLInvoice` CHANGE `FKGLEmployerVendeur` `FKGLEmployerVendeur` INT(11) NULL  AFTER `PKGLInvoice`, ADD COLUMN `FKInvoiceType` INT(11) NULL AFTER `FKGLEmployerVendeur`, CHANGE `Rue` `Rue` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL  AFTER `InHouse`, CHANGE `App` `App` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL, CHANGE `Ville` `Ville` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL, CHANGE `Province` `Province` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL, CHANGE `CodePostal` `CodePostal` VARCHAR(20) CHARSET utf8 COLLATE utf8_unicode_ci NULL, CHANGE `Message` `Message` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci NULL,CHARSET=utf8, COLLATE=utf8_unicode_ci;", True, "DATABASE()")
    End Sub

    Private Sub ChangementDavid_1_9_87()
        ' The text holds two statements, the ALTER and then an UPDATE that sets the new right to 0
        ' on every row; the backticks are needed because the AFTER column name contains hyphens.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Client_CacherInfoPol", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Client_CacherInfoPol` TINYINT(1) DEFAULT 0  NULL AFTER `D_Client_Changer-Producteur-Si-Prospect`;UPDATE DroitUtilisateurs SET D_Client_CacherInfoPol=0;", True, "DATABASE()")
    End Sub

End Module
