Partial Public Module Changement_1_09

    ''' <summary>
    ''' Version steps run in this order. The company code and the added column are in place before
    ''' SP_NewModuleInserted is defined, and its final UPDATE sets rights columns of
    ''' DroitAdministrateurs.
    ''' </summary>
    Private Sub Changements_1_9_7()
        '-----------
        'VERSION 1.9.7
        '----------
        ChangementMaxime_1_9_7()
        ' The ELT company update only writes Cies, so its place between the other two steps does
        ' not affect them.
        ChangementDavid_1_9_7()
        ChangementStoredProc_1_9_7()
    End Sub

    ''' <summary>
    ''' Writes one fixed CodeIBM value on the company row whose Code is 'ELT'. When no row has that
    ''' code, the UPDATE matches nothing and Cies stays unchanged.
    ''' </summary>
    Private Sub ChangementDavid_1_9_7()

        ' This changes only the company whose Code is 'ELT'. Running it again writes the same
        ' value.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM514CGI008' WHERE Code='ELT';")

    End Sub

    ''' <summary>
    ''' Adds the LogEmployer administrator right. Its default of 0 means every existing
    ''' DroitAdministrateurs row gets the right switched off. In this file only the final UPDATE in
    ''' SP_NewModuleInserted sets it to 1, and only for the employer passed to that procedure, on
    ''' the new module's rows.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_7()

        'Ajout de la colonne Log Employer manquante
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--LogEmployer", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--LogEmployer` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--AdminExcel`;", True, "DATABASE()")

    End Sub

    ''' <summary>
    ''' Builds SP_NewModuleInserted as text and registers it under that name; the procedure body
    ''' runs only when a caller invokes it. In its DroitProducteurs insert, the LEFT JOIN with
    ''' DISTINCT gives each employer one row per production type already found for them in any
    ''' module, and type 1 when they have none. An employer with types 2 and 3 gets two rows for the
    ''' new module; one with no prior rows gets a single row of type 1. Names are built from trimmed
    ''' Prenom and Nom joined by one space.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_7()

        ' The body below cross-joins Employers with CommissionTypes once per user type. With 5
        ' employers and 3 commission types, Commissions and CommissionsHistory each receive 5 × 3
        ' × 2 = 30 new rows, all carrying the new module key.
        Dim SpUnique As Routine
        ' Grouping rows are copied from DroitProducteursRegroupement and its History table across
        ' every module, keeping Actif as it is. DISTINCT makes a parent, child and Actif
        ' combination that exists in several modules appear once for the new module. Payable
        ' shares use DISTINCT the same way, over all the columns they copy.
        SpUnique = New Routine

        'StoredProc
        SpUnique.RoutineType = e_RoutineType.StoredProc
        ' The parameter order must match the calls. It is the cabinet, the branch and the employer
        ' who gets full administrator rights, then the module code, start and end.
        SpUnique.RoutineVariables = "(vFKCabinet INT(11),vSucc INT(11), vFKEmployer INT(11),CodeMod VARCHAR(255),ModStart VARCHAR(255),ModEnd VARCHAR(255))"
        ' The module's key is read with LAST_INSERT_ID right after the Modules insert and kept in
        ' @vModule. Later inserts into tables with their own AUTO_INCREMENT keys would change
        ' LAST_INSERT_ID, so that read must stay directly after the Modules insert. Every row
        ' below is tied to the new module through @vModule. Rights rows are created for every
        ' employer, not just vFKEmployer. Commissions and CommissionsHistory get one row per
        ' employer and commission type, because the JOIN has no ON clause. That set is written
        ' twice, once as 'Producteur' and once as 'User'. Payable shares are copied from the rows
        ' of all modules with PartPaye reset to 0.00. The final UPDATE grants full administrator
        ' rights in the new module only to vFKEmployer.
        SpUnique.RoutineDefinition = "BEGIN		INSERT INTO `Modules` SET `FkCabinet`=vFKCabinet,`FkSuccursale`=vSucc,`CodeModule`=CodeMod,`ModuleStart`=ModStart,`ModuleEnd`=ModEnd,`CustomOrder`=0;		#Retrieve pk		SET @vModule = (SELECT LAST_INSERT_ID());		INSERT INTO `DroitProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKTypeProduction`, `Code`,`Nom`) 			(SELECT DISTINCT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKMod, E.PKEmployer, IFNULL(DP.FKTypeProduction,1), E.CodeUtil, TRIM(CONCAT(TRIM(E.Prenom),' ',TRIM(E.Nom))) AS NomComplet FROM Employers AS E LEFT JOIN `DroitProducteurs` AS DP ON DP.FKEmployer = E.PKEmployer);			INSERT INTO `DroitAdministrateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`) 			(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer FROM Employers AS E);		INSERT INTO `DroitRapport` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`) 			(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer FROM Employers AS E);		INSERT INTO `DroitUtilisateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`) 			(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer FROM Employers AS E);		INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`) 			(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'Producteur' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);		INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`) 			(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'Producteur' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);		INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`) 			(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'User' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);			INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`) 			(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'User' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);		INSERT INTO `CommissionPayableProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`,`FKTypeCommission`,`TypeProd`)			(SELECT DISTINCT vFKCabinet AS FKCab, vSucc AS FKSucc, @vModule AS FKModule, CPP.FKProducteur, CPP.FKEmployerPaye, 0.00 AS PartPayer, CPP.TypeUser, CPP.FKTypeCommission, CPP.TypeProd FROM `CommissionPayableProducteurs` AS CPP);		INSERT INTO `DroitProducteursRegroupement` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) 				(SELECT DISTINCT vFKCabinet AS FKCab, vSucc AS FKSucc, @vModule AS FKModule, DPR.FKParent, DPR.FkEnfant, DPR.Actif FROM `DroitProducteursRegroupement` AS DPR);	        INSERT INTO `DroitProducteursRegroupementHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) 			(SELECT DISTINCT vFKCabinet AS FKCab, vSucc AS FKSucc, @vModule AS FKModule, DPRH.FKParent, DPRH.FkEnfant, DPRH.Actif FROM `DroitProducteursRegroupementHistory` AS DPRH);					UPDATE `DroitAdministrateurs` SET 			`HasRights` = 1,			`D_Gestion--Application_Reinitialisation-des-connection` = 1,			`D_Gestion--Modifier_Genres` = 1,			`D_Gestion--Modifier_Cabinet` = 1,			`D_Gestion--Modifier_Categorie` = 1,			`D_Gestion--Modifier_Creancier` = 1,			`D_Gestion--Modifier_Honoraire` = 1,			`D_Gestion--Modifier_Relation-Individue` = 1,			`D_Gestion--Modifier_Frais-Divers` = 1,			`D_Gestion--Modifier_Versement` = 1,			`D_Gestion--Modifier_Module` = 1,			`D_Gestion--Modifier_Succursale` = 1,			`D_Gestion--Modifier_Profils` = 1,			`D_Gestion--Modifier_Utilisateur` = 1,			`D_Gestion--Modifier_Assureur` = 1,			`D_Gestion--Modifier_Taches` = 1,			`D_Gestion--Modifier_Producteur` = 1,			`D_Gestion--Modifier_Compagnie-de-finance` = 1,			`D_Gestion--Model_Facture` = 1,			`D_Gestion--Model_Releve-de-compte` = 1,			`D_Gestion--Ajout_Token` = 1,			`D_Gestion--Modifier_Mot-de-passe` = 1,			`D_Gestion--Modifier_Droit-Utilisateur` = 1,			`D_Gestion--Modifier_Droit-Administrateur` = 1,			`D_Gestion--Modifier_Droit-Rapport` = 1,			`D_Gestion--Modifier_Type-De-Lien` = 1,			`D_Gestion--Fin-de-mois` = 1,			`D_Gestion--Modifier_Group-Rapport` = 1,			`D_Gestion--Update-Licence` = 1,			`D_Gestion--AdminExcel` = 1,			`D_Gestion--LogEmployer` = 1			WHERE `FKEmployer` = vFKEmployer AND FKModule = @vModule;	END"
        SpUnique.ChangeTab = True
        ' The routine is registered under the procedure name that callers use.
        AddToDictio("SP_NewModuleInserted", SpUnique)

    End Sub


    ''' <summary>
    ''' Version 1.9.8 registers the receipt and cheque procedures first, then creates or repairs
    ''' Recu, then extends FinancementTransfertDetails.
    ''' </summary>
    Private Sub Changements_1_9_8()
        '-----------
        'VERSION 1.9.8
        '----------
        ChangementStoredProc_1_9_8()
        ' The procedures above can be defined before the Recu table exists. Their query is built
        ' as text and only prepared when the procedure runs.
        ChangementMaxime_1_9_8()
        ' This step only alters FinancementTransfertDetails, so it has no tie to the Recu work
        ' done before it.
        ChangementKevin_1_9_8()
    End Sub

    ''' <summary>
    ''' Registers two report procedures that spell an amount out in French and English. Each one
    ''' splits the amount into groups of thousands and looks each group up by numeric key in
    ''' EvrorenPublic.ChiffreEnLettre. It joins the group words with scale words, pads the result to
    ''' a fixed width with dashes, and returns it with date digits and other fields. Both build
    ''' their SELECT as text and run it with PREPARE and EXECUTE, so the caller's filter is joined
    ''' in at run time.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_8()
        ' Both definitions pad the spelled-out text with RPAD to GREATEST(55, estimate) using '-'.
        ' For each present group, the estimate adds its LENGTH plus its scale word and a space: 11
        ' for milliards, 10 for millions and 7 for mille, or 9, 9 and 10 in English. It then adds
        ' 1. For an absent group, the IFNULL default cancels its constant to 0. With only a
        ' 10-byte hundreds word, the target is GREATEST(55, 11) = 55, so 45 dashes follow the
        ' text. LENGTH counts bytes, so accented words raise the estimate.
        Dim SpTheChiffreEnLettre As Routine
        ' Each procedure gets its own Routine: type, parameter list and body are set, and then it
        ' is registered under the procedure name.
        SpTheChiffreEnLettre = New Routine

        'StoredProc
        SpTheChiffreEnLettre.RoutineType = e_RoutineType.StoredProc
        ' pWhere is concatenated as text after the last join, with one separating space. A NULL
        ' pWhere would make CONCAT return NULL and leave PREPARE with no statement text, so
        ' callers pass an empty string instead.
        SpTheChiffreEnLettre.RoutineVariables = "(pWhere TEXT)"
        ' For Montant 1234567.89, the billions key is FLOOR(1234567.89 / 1e9) = 0. The millions
        ' key is FLOOR((1234567.89 % 1e9) / 1e6) = 1, the thousands key is FLOOR(234567.89 / 1000)
        ' = 234 and the hundreds key is FLOOR(567.89) = 567. The cents key is the text after the
        ' dot in FORMAT, '89'. A millions key of 1 takes ' million' and any other key takes '
        ' millions'; a thousands key of 1 becomes just 'mille'. A group with no matching row adds
        ' only its separating space, and TRIM removes that space only at the ends.
        SpTheChiffreEnLettre.RoutineDefinition = "BEGIN	    DECLARE pRequete TEXT;	    DECLARE pChampsDefault TEXT;	SET pChampsDefault = ""R.FKFicheClient,	                      R.FKNumOperation,	                      FORMAT(R.Montant,2) AS MontantChq,	                      RPAD(TRIM(CONCAT(	                        IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',	                        IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  	                        IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  	                        IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 	                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ,	                      RPAD(TRIM(CONCAT(	                        IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  	                        IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  	                        IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  	                        IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 	                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN,	                      CONCAT(RPAD(TRIM(CONCAT(	                        IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',	                        IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  	                        IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  	                        IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 	                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00'))AS ValeurCentFR ,	                      CONCAT(RPAD(TRIM(CONCAT(	                        IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  	                        IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  	                        IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  	                        IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 	                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00')) AS ValeurCentEN,	                      SUBSTRING_INDEX(FORMAT(R.Montant,2),'.',-1) AS Cents,	                      IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, 	                      IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN,	                      R.NoCheque, 	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),1,1) AS Annee1, 	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),2,1) AS Annee2, 	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),3,1) AS Annee3, 	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),4,1) AS Annee4,	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%m'),1,1) AS Mois1, 	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%m'),2,1) AS Mois2, 	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%d'),1,1) AS Jour1, 	                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%d'),2,1) AS Jour2, 	                      DATE_FORMAT(R.`DateEffective`,'%y %m %d') AS DateAMJ, 	                      DATE_FORMAT(R.`DateEffective`,'%d %m %y') AS DateJMA, 	                      DATE_FORMAT(R.`DateEffective`,'%d-%m-%Y') AS DateComplete,	                      C.Nom,	                      C.Prenom,	                      TRIM(CONCAT(IFNULL(C.Rue,''),' ', IFNULL(C.App,''))) AS Rue, 	                      C.Ville,	                      C.CodePostal,	                      IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,'')))) AS `S_Adresse1`, 	                      IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,'')))) AS `S_Adresse2`, 	                      S.NomLongFR AS NomSuccFR,	                      S.NomLongEN AS NomSuccEN,	                      LCSC.DescMoyenFR,	                      LCSC.DescMoyenEN,	                      TRIM(CONCAT(IFNULL(E.Prenom,''),' ',IFNULL(E.Nom,''))) AS NomEmployer"";	SET pRequete = ""FROM Recu AS R 	                JOIN Clients AS C	                  ON C.PKClient = R.FKClient	                JOIN Succursales AS S	                  ON S.ID = R.FKSuccursale	                JOIN LstCodeSousCodes AS LCSC	                  ON LCSC.PKCodeSousCode = R.FKCodeSousCode	                JOIN Employers AS E	                  ON E.PKEmployer = R.FKEmployer	                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil	                  ON CELBil.`PKChiffreEnLettre` = FLOOR((R.Montant%1000000000000) / 1000000000)	                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil	                  ON CELMil.`PKChiffreEnLettre` = FLOOR((R.Montant%1000000000) / 1000000)	                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho	                  ON CELTho.`PKChiffreEnLettre` = FLOOR((R.Montant%1000000) / 1000)	                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent	                  ON CELCent.`PKChiffreEnLettre` = FLOOR((R.Montant%1000))	                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous 	                  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(R.Montant,2),'.',-1)"";	        SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere);	                    	        PREPARE stmt FROM @pRequete;	EXECUTE stmt;	END"
        ' Besides the words, each receipt row returns every digit of the year, month and day of
        ' DateEffective as its own column, plus the date in three layouts. It also returns a
        ' branch address that falls back to Adresse1 or Adresse2 when the street and apartment
        ' parts, or the city, province and postal parts, are all blank. ValeurCentFR and
        ' ValeurCentEN append the matched cents key, or '00' when none matched.
        SpTheChiffreEnLettre.ChangeTab = True
        ' The receipt query inner-joins Clients, Succursales, LstCodeSousCodes and Employers, so a
        ' Recu row that lacks any of those matches is left out of the result. A missing
        ' number-word row only blanks its part of the text.
        AddToDictio("SP_V_InfoRecu", SpTheChiffreEnLettre)


        ' A new Routine is assigned here so that the object already passed for SP_V_InfoRecu is
        ' not changed through the reused variable.
        SpTheChiffreEnLettre = New Routine

        'StoredProc
        SpTheChiffreEnLettre.RoutineType = e_RoutineType.StoredProc
        ' This takes the same single text parameter as SP_V_InfoRecu; here the filter follows the
        ' cheque query's last LEFT JOIN.
        SpTheChiffreEnLettre.RoutineVariables = "(pWhere TEXT)"
        ' This uses the same number-to-words and padding rules as SP_V_InfoRecu, applied to
        ' Cheques.Amount. Here there are no inner joins, so every cheque row that matches pWhere
        ' is returned. pWhere must again be empty or start with WHERE.
        SpTheChiffreEnLettre.RoutineDefinition = "BEGIN		    DECLARE pRequete TEXT;	    DECLARE pChampsDefault TEXT;		SET pChampsDefault = ""RPAD(TRIM(CONCAT(	                               IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',	                               IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  	                               IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  	                               IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))	                                   ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ,	                               RPAD(TRIM(CONCAT(	                                 IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  	                                 IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  	                                 IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  	                                 IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 	                                 ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN,	                               CONCAT(RPAD(TRIM(CONCAT(	                                 IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',	                                 IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  	                                 IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  	                                 IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 	                                 ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00'))AS ValeurCentFR ,	                               CONCAT(RPAD(TRIM(CONCAT(	                                 IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  	                                 IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  	                                 IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  	                                 IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 	                                 ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00')) AS ValeurCentEN,	                               DATE_FORMAT(C.`Date`,'%y %m %d') AS DateAMJ, 	                               DATE_FORMAT(C.`Date`,'%d %m %y') AS DateJMA, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),1,1) AS Annee1, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),2,1) AS Annee2, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),3,1) AS Annee3, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%Y'),4,1) AS Annee4, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%m'),1,1) AS Mois1, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%m'),2,1) AS Mois2, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%d'),1,1) AS Jour1, 	                               SUBSTRING(DATE_FORMAT(C.`Date`,'%d'),2,1) AS Jour2, 	                               C.Nom, 	                               C.Rue, 	                               C.Ville,	                               C.CodePostal, 	                               C.NoCheque, 	                               C.NomClient, 	                               C.Amount, 	                               C.NoPolice, 	                               FLOOR(Amount) AS Chiffre, 	                               IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, 	                               IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN, 	                               FORMAT(Amount,2) AS MontantChq, 	                               SUBSTRING_INDEX(FORMAT(C.Amount,2),'.',-1) AS Cents, 	                               CONCAT('$',FORMAT(Amount,2)) AS Montant, 	                               CONCAT(FORMAT(Amount,2),'$') AS MontantApr "";		SET pRequete = ""FROM Cheques AS C 	                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil	                          ON CELBil.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000000000000) / 1000000000)	                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil	                          ON CELMil.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000000000) / 1000000)	                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho	                          ON CELTho.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000000) / 1000)	                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent	                          ON CELCent.`PKChiffreEnLettre` = FLOOR((C.`Amount`%1000))	                        LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous 	                          ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(C.Amount,2),'.',-1)"";		        SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere);	                    	        PREPARE stmt FROM @pRequete;		EXECUTE stmt;	END"
        SpTheChiffreEnLettre.ChangeTab = True
        ' Besides the words, cheque rows return Amount three ways: FLOOR as Chiffre, FORMAT with
        ' '$' before it as Montant, and FORMAT with '$' after it as MontantApr. FORMAT inserts
        ' thousands commas, so 1234.5 gives '1,234.50' and Cents is '50'.
        AddToDictio("SP_V_InfoCheque", SpTheChiffreEnLettre)

    End Sub

    ''' <summary>
    ''' Creates the Recu table read by SP_V_InfoRecu, brings an older copy up to an auto-increment
    ''' primary key, and adds DateDemande.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_8()

        ' Montant is DECIMAL(12,2), so amounts stop at 9,999,999,999.99 and the billions group key
        ' in SP_V_InfoRecu stays between 0 and 9.
        G_DBConnection.CreateTableWhitSql("Recu", "CREATE TABLE `Recu`(`PKRecu` int(11) NOT NULL AUTO_INCREMENT, `FKFicheClient` INT(11), `FKSuccursale` INT(11), `FKNumOperation` INT(11), `FKClient` INT(11), `FKCodeSousCode` INT(11), `FKEmployer` INT(11), `DateEffective` DATE, `NoCheque` VARCHAR(20), `Montant` DECIMAL(12,2),PRIMARY KEY (`PKRecu`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' An existing Recu table whose PKRecu has no AUTO_INCREMENT in information_schema gets it
        ' here, together with the primary key. A table created by the statement above already has
        ' both, so it is left alone.
        If G_DBConnection.GetDataScalar("SELECT IFNULL(EXTRA,'') FROM information_schema.`COLUMNS` WHERE table_Schema = DATABASE() AND table_name = 'Recu' AND column_name = 'PKRecu';") = "" Then
            ' MySQL only allows AUTO_INCREMENT on a key column, so the column change and ADD
            ' PRIMARY KEY go in one statement.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Recu` CHANGE `PKRecu` `PKRecu` INT(11) NOT NULL AUTO_INCREMENT, ADD PRIMARY KEY (`PKRecu`);")
        End If

        ' Création de la colonne DateDemande
        G_DBConnection.AddColumnToTable("Recu", "DateDemande", "ALTER TABLE `Recu` ADD COLUMN `DateDemande` DATETIME NULL AFTER `DateEffective`;", True, "DATABASE()")

    End Sub

    ''' <summary>
    ''' Adds the user columns to FinancementTransfertDetails. Both are nullable INT(11), so rows
    ''' that already exist keep NULL in them.
    ''' </summary>
    Private Sub ChangementKevin_1_9_8()

        ' Both columns are added by one statement, and only the first column's name is passed as
        ' the check. FKCompletedOnByUserID therefore follows whatever is decided for
        ' FKCreatedOnByUserID.
        G_DBConnection.AddColumnToTable("FinancementTransfertDetails", "FKCreatedOnByUserID", "ALTER TABLE `FinancementTransfertDetails` ADD COLUMN `FKCreatedOnByUserID` INT(11) NULL AFTER `CreatedOn`,ADD COLUMN `FKCompletedOnByUserID` INT(11) NULL AFTER `CompletedOn`;", True, "DATABASE()")

    End Sub

    ''' <summary>
    ''' Version 1.9.9 runs two steps in order; the signature tables come from ChangementKevin_1_9_9.
    ''' </summary>
    Private Sub Changements_1_9_9()
        ChangementDavid_1_9_9()
        ChangementKevin_1_9_9()
    End Sub

    Private Sub ChangementDavid_1_9_9()
    End Sub

    Private Sub ChangementKevin_1_9_9()
        ' EmployerID is nullable and not unique, so several signature rows can point at one
        ' employer. UpdateDate is NOT NULL with no default, so every insert must supply it.
        G_DBConnection.CreateTableWhitSql("EmployerSignature", "CREATE TABLE `EmployerSignature` (  `EmployerSignatureID` int(11) NOT NULL AUTO_INCREMENT,  `EmployerID` int(11) DEFAULT NULL,  `Name` varchar(100) DEFAULT NULL,  `UpdateDate` datetime NOT NULL,  PRIMARY KEY (`EmployerSignatureID`))", "0", "DATABASE()")
        ' A signature's file is stored as one or more chunk rows that share EmployerSignatureID.
        ' No foreign key is declared, so deleting a signature leaves its chunks in place. Unlike
        ' Recu, these tables set no engine or charset, so the server defaults apply.
        G_DBConnection.CreateTableWhitSql("EmployerSignatureChunk", "CREATE TABLE `EmployerSignatureChunk` (  `EmployerSignatureChunkID` int(11) NOT NULL AUTO_INCREMENT,  `EmployerSignatureID` int(11) NOT NULL,  `FileSize` int(64) NOT NULL DEFAULT '0',  `FileData` longblob NOT NULL,  PRIMARY KEY (`EmployerSignatureChunkID`))", "0", "DATABASE()")
    End Sub

    ''' <summary>
    ''' Version 1.9.14 has one step.
    ''' </summary>
    Private Sub Changements_1_9_14()
        ChangementDavid_1_9_14()
    End Sub

End Module
