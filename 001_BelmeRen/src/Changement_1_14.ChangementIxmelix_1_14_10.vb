Imports MySql.Data.MySqlClient

Partial Public Module Changement_1_14

#Region "Changement"
    ''' <summary>
    ''' This upgrade step installs the operation procedure with interest totals and switches the
    ''' entre_argent report's columns, source and footer to it. It then adds the FinMoisAvecExcel
    ''' setting to RapportConfig.
    ''' </summary>
    Private Sub ChangementIxmelix_1_14_10()
        ' Builds the procedure that AddToDictio registers below. On each call, the body drops and
        ' rebuilds tmpFraisDiversInteret, which holds one row per operation, client file and
        ' policy with the sum of its 'Intérêt' fees. Only operations with code E, M, J, F or T are
        ' counted. For example, fees of 10.00 and 2.50 on one operation give Interet 12.50. The
        ' primary key repeats the GROUP BY columns, so the insert cannot produce duplicate keys.
        ' The main query joins that table with LEFT JOIN, so operations without interest still
        ' appear with a NULL FDI_Interet. The inner joins drop any operation whose class, genre,
        ' insurer, module, producer right, user, policy or code row is missing.
        Dim tmp As New mEvroren.Routine
        tmp.ChangeTab = False
        ' Marks the definition as a stored procedure body. Its only rows come from the prepared
        ' statement's EXECUTE at the end, because the temporary-table work before it is an INSERT
        ' ... SELECT. A pChamps made only of spaces counts as blank after TRIM and selects the
        ' default field list.
        tmp.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are pasted verbatim into the statement text. pWhere, pGroup and
        ' pOrder must therefore carry their own WHERE, GROUP BY and ORDER BY keywords, and be
        ' empty strings when unused. None may be NULL: CONCAT returns NULL if any argument is
        ' NULL. A NULL pChamps also fails the blank test and takes the second CONCAT, which leaves
        ' PREPARE with a NULL statement.
        tmp.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The procedure body is MySQL text inside a VB string, so each doubled quote becomes a
        ' single double quote in the SQL. The body therefore relies on MySQL reading double-quoted
        ' text as string literals, which holds unless the ANSI_QUOTES SQL mode is on.
        tmp.RoutineDefinition = "BEGIN   
   
DECLARE pRequete TEXT;   
DECLARE pChampsDefault TEXT;   
 
DROP TEMPORARY TABLE IF EXISTS tmpFraisDiversInteret; 
		CREATE TEMPORARY TABLE `tmpFraisDiversInteret`(   
		  `FKOper` INT(11) NOT NULL, 
		  `FKFicheClient` INT(11), 
		  `FKPolice` INT(11), 
		  `Interet` DECIMAL(12,2), 
		  PRIMARY KEY (`FKOper`,`FKFicheClient`,`FKPolice`) 
		); 
		INSERT INTO tmpFraisDiversInteret (FKFicheClient,FKPolice,FKOper,Interet)  
		SELECT F.FKFicheClient,F.FKPolice,F.FKOper,SUM(F.Montant) AS Interet  
		FROM `Frais` AS F 
			JOIN FraisDivers AS FD ON F.FKTypeFrais=FD.PKFraisDivers  
			JOIN Operation AS O ON O.PKOperation = F.FKOper 
			WHERE FD.DescFR='Intérêt'  
			AND O.Code IN ('E','M','J','F','T') 
			GROUP BY F.FKFicheClient,F.FKPolice,F.FKOper;   
   
SET pChampsDefault = ""`O`.`PkOperation`                      AS `O_PkOperation`,   
					`O`.`FKSuccursale`                       AS `O_FKSuccursale`,   
					`O`.`FKCabinet`                          AS `O_FKCabinet`,   
					`O`.`FKClient`                           AS `O_FKClient`,   
					`O`.`FKClasse`                           AS `O_FKClasse`,   
					`O`.`FKGenre`                            AS `O_FKGenre`,   
					`O`.`FKCie`                              AS `O_FKCie`,   
					`O`.`FkPolice`                           AS `O_FkPolice`,   
					`O`.`NumOperation`                       AS `O_NumOperation`,   
					`O`.`FKModule`                           AS `O_FKModule`,   
					`O`.`TypePol`                            AS `O_TypePol`,   
					`O`.`NoIARD`                             AS `O_NoIARD`,   
					`O`.`NoFacture`                          AS `O_NoFacture`,   
					`O`.`DateOp`                             AS `O_DateOp`,   
					`O`.`DateEff`                            AS `O_DateEff`,   
					`O`.`DatePeriode`                        AS `O_DatePeriode`,   
					`O`.`Code`                               AS `O_Code`,   
					`O`.`SousCode`                           AS `O_SousCode`,   
					`O`.`MontantBrut`                        AS `O_MontantBrut`,   
					`O`.`MontantComiComp`                    AS `O_MontantComiComp`,   
					`O`.`TauxComiComp`                       AS `O_TauxComiComp`,   
					`O`.`NonTaxable`                         AS `O_NonTaxable`,   
					`O`.`MontantTaxe`                        AS `O_MontantTaxe`,   
					`O`.`TauxTaxe`                           AS `O_TauxTaxe`,   
					`O`.`PkProducteur`                       AS `O_PkProducteur`,   
					`O`.`TauxComiProd`                       AS `O_TauxComiProd`,   
					`O`.`MontantComiProd`                    AS `O_MontantComiProd`,   
					`O`.`PKUser`                             AS `O_PKUser`,   
					`O`.`TauxComiUser`                       AS `O_TauxComiUser`,   
					`O`.`MontantComiUser`                    AS `O_MontantComiUser`,   
					`O`.`RaisonCode`                         AS `O_RaisonCode`,   
					`O`.`RaisonDesc`                         AS `O_RaisonDesc`,   
					`O`.`Honoraire`                          AS `O_Honoraire`,   
					`O`.`Hon1Type`                           AS `O_Hon1Type`,   
					`O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`,   
					`O`.`Hon1Montant`                        AS `O_Hon1Montant`,   
					`O`.`Hon2Type`                           AS `O_Hon2Type`,   
					`O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`,   
					`O`.`Hon2Montant`                        AS `O_Hon2Montant`,   
					`O`.`Hon3Type`                           AS `O_Hon3Type`,   
					`O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`,   
					`O`.`Hon3Montant`                        AS `O_Hon3Montant`,   
					`O`.`FDMontant`                          AS `O_FDMontant`,   
					`O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`,   
					`O`.`Reference`                          AS `O_Reference`,   
					`O`.`FkDownload`                         AS `O_FkDownload`,   
					`O`.`UpdateDate`                         AS `O_UpdateDate`,   
					`C`.`NomCourtFR`                         AS `C_NomCourtFR`,   
					`C`.`NomCourtEN`                         AS `C_NomCourtEN`,   
					`C`.`NomLongFR`                          AS `C_NomLongFR`,   
					`C`.`NomLongEN`                          AS `C_NomLongEN`,   
					`C`.`Adresse1`                           AS `C_Adresse1`,   
					`C`.`Adresse2`                           AS `C_Adresse2`,   
					`C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`,   
					`C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`,   
					`C`.`TelBurreau`                         AS `C_TelBurreau`,   
					`C`.`TelFax`                             AS `C_TelFax`,   
					`C`.`TelSansFrais`                       AS `C_TelSansFrais`,   
					`C`.`Courriel`                           AS `C_Courriel`,   
					`C`.`Website`                            AS `C_Website`,   
					`S`.`NomCourtFR`                         AS `S_NomCourtFR`,   
					`S`.`NomCourtEN`                         AS `S_NomCourtEN`,   
					`S`.`NomLongFR`                          AS `S_NomLongFR`,   
					`S`.`NomLongEN`                          AS `S_NomLongEN`,   
					`S`.`Adresse1`                           AS `S_Adresse1`,   
					`S`.`Adresse2`                           AS `S_Adresse2`,   
					`S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`,   
					`S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`,   
					`S`.`TelBurreau`                         AS `S_TelBurreau`,   
					`S`.`TelFax`                             AS `S_TelFax`,   
					`S`.`TelSansFrais`                       AS `S_TelSansFrais`,   
					`S`.`Courriel`                           AS `S_Courriel`,   
					`S`.`Website`                            AS `S_Website`,   
					`S`.`Code`                               AS `S_Code`,   
					`S`.`CodeGL`                             AS `S_CodeGL`,   
					`S`.`Proprietaire`                       AS `S_Proprietaire`,   
					`S`.`TauxInteret`                        AS `S_TauxInteret`,   
					`Cli`.`FKCategorie`                      AS `Cli_FKCategorie`,   
					`Cli`.`TypeClient`                       AS `Cli_TypeClient`,   
					`Cli`.`CodeSalut`                        AS `Cli_CodeSalut`,   
					`Cli`.`CodeStatut`                       AS `Cli_CodeStatut`,   
					`Cli`.`NomSalut`                         AS `Cli_NomSalut`,   
					`Cli`.`Nom`                              AS `Cli_Nom`,   
					`Cli`.`Prenom`                           AS `Cli_Prenom`,   
					CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`,   
					`Cli`.`TelCell`                          AS `Cli_TelCell`,   
					`Cli`.`TelTrav`                          AS `Cli_TelTrav`,   
					`Cli`.`Telephone`                        AS `Cli_Telephone`,   
					`Cli`.`Sexe`                             AS `Cli_Sexe`,   
					`Cli`.`PermisConduire`                   AS `Cli_PermisConduire`,   
					`Cli`.`DateNaissance`                    AS `Cli_DateNaissance`,   
					`Cli`.`Occupation`                       AS `Cli_Occupation`,   
					`Cli`.`Employeur`                        AS `Cli_Employeur`,   
					`Cli`.`Adresse`                          AS `Cli_Adresse`,   
					`Cli`.`Rue`                              AS `Cli_Rue`,   
					`Cli`.`App`                              AS `Cli_App`,   
					`Cli`.`Ville`                            AS `Cli_Ville`,   
					`Cli`.`CodePostal`                       AS `Cli_CodePostal`,   
					`Cli`.`Province`                         AS `Cli_Province`,   
					`Cli`.`Pays`                             AS `Cli_Pays`,   
					`Cli`.`Courriel`                         AS `Cli_Courriel`,   
					`Cli`.`Antecedents`                      AS `Cli_Antecedents`,   
					`Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`,   
					`Cli`.`Contrat`                          AS `Cli_Contrat`,   
					`Cli`.`ContratNote`                      AS `Cli_ContratNote`,   
					`Cli`.`Annule`                           AS `Cli_Annule`,   
					`Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`,   
					`Cli`.`Consentement`                     AS `Cli_Consentement`,   
					`Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`,   
					`Cli`.`AttDe`                            AS `Cli_AttDe`,   
					`Ass`.`FKCategorie`                      AS `Ass_FKCategorie`,   
					`Ass`.`TypeClient`                       AS `Ass_TypeClient`,   
					`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`,   
					`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`,   
					`Ass`.`NomSalut`                         AS `Ass_NomSalut`,   
					`Ass`.`Nom`                              AS `Ass_Nom`,   
					`Ass`.`Prenom`                           AS `Ass_Prenom`,   
					CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`,   
					`Ass`.`TelCell`                          AS `Ass_TelCell`,   
					`Ass`.`TelTrav`                          AS `Ass_TelTrav`,   
					`Ass`.`Telephone`                        AS `Ass_Telephone`,   
					`Ass`.`Sexe`                             AS `Ass_Sexe`,   
					`Ass`.`PermisConduire`                   AS `Ass_PermisConduire`,   
					`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`,   
					`Ass`.`Occupation`                       AS `Ass_Occupation`,   
					`Ass`.`Employeur`                        AS `Ass_Employeur`,   
					`Ass`.`Adresse`                          AS `Ass_Adresse`,   
					`Ass`.`Rue`                              AS `Ass_Rue`,   
					`Ass`.`App`                              AS `Ass_App`,   
					`Ass`.`Ville`                            AS `Ass_Ville`,   
					`Ass`.`CodePostal`                       AS `Ass_CodePostal`,   
					`Ass`.`Province`                         AS `Ass_Province`,   
					`Ass`.`Pays`                             AS `Ass_Pays`,   
					`Ass`.`Courriel`                         AS `Ass_Courriel`,   
					`Ass`.`Antecedents`                      AS `Ass_Antecedents`,   
					`Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`,   
					`Ass`.`Contrat`                          AS `Ass_Contrat`,   
					`Ass`.`ContratNote`                      AS `Ass_ContratNote`,   
					`Ass`.`Annule`                           AS `Ass_Annule`,   
					`Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`,   
					`Ass`.`Consentement`                     AS `Ass_Consentement`,   
					`Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`,   
					`Ass`.`AttDe`                            AS `Ass_AttDe`,   
					`Cl`.`Classe`                            AS `Cl_Classe`,   
					`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`,   
					`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`,   
					`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`,   
					`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`,   
					`Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`,   
					`Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`,   
					`G`.`Classe`                             AS `G_Classe`,   
					`G`.`Genre`                              AS `G_Genre`,   
					`G`.`DescCourtFR`                        AS `G_DescCourtFR`,   
					`G`.`DescCourtEN`                        AS `G_DescCourtEN`,   
					`G`.`DescLongFR`                         AS `G_DescLongFR`,   
					`G`.`DescLongEN`                         AS `G_DescLongEN`,   
					`G`.`Orphelin`                           AS `G_Orphelin`,   
					`G`.`CodeCSIO`                           AS `G_CodeCSIO`,   
					`G`.`CustomOrder`                        AS `G_CustomOrder`,   
					`G`.`TauxTaxe`                           AS `G_TauxTaxe`,   
					`G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`,   
					`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`,   
					`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`,   
					`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`,   
					`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`,   
					`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`,   
					`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`,   
					`Ci`.`Code`                              AS `Ci_Code`,   
					`Ci`.`Rue`                               AS `Ci_Rue`,   
					`Ci`.`Ville`                             AS `Ci_Ville`,   
					`Ci`.`UpdateDate`                        AS `Ci_UpdateDate`,   
					`M`.`CodeModule`                         AS `M_CodeModule`,   
					`M`.`ModuleStart`                        AS `M_ModuleStart`,   
					`M`.`ModuleEnd`                          AS `M_ModuleEnd`,   
					`DP`.`NoPermi`                           AS `DP_NoPermi`,   
					`DP`.`Code`                              AS `DP_Code`,   
					`DP`.`Nom`                               AS `DP_Nom`,   
					`E`.`PKEmployer`                         AS `E_PKEmployer`,   
					`E`.`Prenom`                             AS `E_Prenom`,   
					`E`.`Nom`                                AS `E_Nom`,   
					CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`,   
					`E`.`EstActif`                           AS `E_EstActif`,   
					`E`.`DroitAdmin`                         AS `E_DroitAdmin`,   
					`E`.`DroitProd`                          AS `E_DroitProd`,   
					`E`.`DroitUtil`                          AS `E_DroitUtil`,   
					`E`.`CodeUtil`                           AS `E_CodeUtil`,   
					`E`.`Password`                           AS `E_Password`,   
					`E`.`Image`                              AS `E_Image`,   
					`E`.`Langue`                             AS `E_Langue`,   
					`E`.`FKCabinet`                          AS `E_FKCabinet`,   
					`E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`,   
					`E`.`Email`                              AS `E_Email`,   
					`E`.`Telephone`                          AS `E_Telephone`,   
					`E`.`TelBur`                             AS `E_TelBur`,   
					`E`.`TypeEmployer`                       AS `E_TypeEmployer`,   
					`E`.`UpdateDate`                         AS `E_UpdateDate`,   
					`P`.`PKPolice`                           AS `P_PKPolice`,   
					`P`.`PoliceNum`                          AS `P_PoliceNum`,   
					`P`.`FKCabinet`                          AS `P_FKCabinet`,   
					`P`.`FKSuccursales`                      AS `P_FKSuccursales`,   
					`P`.`FKStatusPolice`                     AS `P_FKStatusPolice`,   
					`P`.`FKFicheClient`                      AS `P_FKFicheClient`,   
					`P`.`FKClasse`                           AS `P_FKClasse`,   
					`P`.`FKGenre`                            AS `P_FKGenre`,   
					`P`.`FKModule`                           AS `P_FKModule`,   
					`P`.`FKClient`                           AS `P_FKClient`,   
					`P`.`FKAssure`                           AS `P_FKAssure`,   
					`P`.`FKEmployer`                         AS `P_FKEmployer`,   
					`P`.`FKCie`                              AS `P_FKCie`,   
					`P`.`DateEffective`                      AS `P_DateEffective`,   
					`P`.`DateEcheance`                       AS `P_DateEcheance`,   
					`P`.`DateCreation`                       AS `P_DateCreation`,   
					`P`.`FKMode`                             AS `P_FKMode`,   
					`P`.`Montant`                            AS `P_Montant`,   
					`P`.`PrimeTotal`                         AS `P_PrimeTotal`,   
					`P`.`NonTaxable`                         AS `P_NonTaxable`,   
					`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`,   
					`P`.`Solde`                              AS `P_Solde`,   
					`P`.`Taxe`                               AS `P_Taxe`,   
					`P`.`TaxeTaux`                           AS `P_TaxeTaux`,   
					`P`.`Honoraire`                          AS `P_Honoraire`,   
					`P`.`CommissionPourcent`                 AS `P_CommissionPourcent`,   
					`P`.`CommissionMontant`                  AS `P_CommissionMontant`,   
					`P`.`Notes`                              AS `P_Notes`,   
					`P`.`Groupe`                             AS `P_Groupe`,   
					`P`.`NoPolice`                           AS `P_NoPolice`,   
					`P`.`SoldeTax`                           AS `P_SoldeTax`,   
					`P`.`SoldeHon`                           AS `P_SoldeHon`,   
					`P`.`SoldePrime`                         AS `P_SoldePrime`,   
					`P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`,   
					`P`.`SoldeNonTax`                        AS `P_SoldeNonTax`,   
					`P`.`UpdateDate`                         AS `P_UpdateDate`,   
					`P`.`Hon1Type`                           AS `P_Hon1Type`,   
					`P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`,   
					`P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`,   
					`P`.`Hon1Montant`                        AS `P_Hon1Montant`,   
					`P`.`Hon2Type`                           AS `P_Hon2Type`,   
					`P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`,   
					`P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`,   
					`P`.`Hon2Montant`                        AS `P_Hon2Montant`,   
					`P`.`Hon3Type`                           AS `P_Hon3Type`,   
					`P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`,   
					`P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`,   
					`P`.`Hon3Montant`                        AS `P_Hon3Montant`,   
					`LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`,   
					`LCSC`.`Code`                            AS `LCSC_Code`,   
					`LCSC`.`SousCode`                        AS `LCSC_SousCode`,   
					`LCSC`.`DescFR`                          AS `LCSC_DescFR`,   
					`LCSC`.`DescEN`                          AS `LCSC_DescEN`,   
					`LCSC`.`NotesEN`                         AS `LCSC_NotesEN`,   
					`LCSC`.`NotesFR`                         AS `LCSC_NotesFR`,   
					`LCSC`.`Actif`                           AS `LCSC_Actif`,   
					`LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`,   
					`LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`,   
					`LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`,          
					`LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`,   
					`LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`, 
					FDI.Interet				AS FDI_Interet"";   
   
	SET pRequete = ""FROM  `Operation` `O`   
					LEFT JOIN `Succursales` `S`   
					  ON `S`.`ID` = `O`.`FKSuccursale`   
					LEFT JOIN `Cabinets` `C`   
					  ON `O`.`FKCabinet` = `C`.`ID`   
					JOIN `Polices` `P`   
					  ON `P`.`PoliceNum` = `O`.`FkPolice`   
					  AND `P`.`FKFicheClient` = `O`.`FKClient`   
					LEFT JOIN `Clients` `Cli`   
					  ON `Cli`.`PKClient` = `P`.`FKClient`   
					LEFT JOIN `Clients` `Ass`   
					  ON `Ass`.`PKClient` = `P`.`FKAssure`   
					JOIN `Classes` `Cl`   
					  ON `O`.`FKClasse` = `Cl`.`PKClasse`   
					JOIN `Genres` `G`   
					  ON `O`.`FKGenre` = `G`.`PKGenre`   
					JOIN `CieDetails` `Ci`   
					  ON `Ci`.`PKCieDetail` = `O`.`FKCie`   
					JOIN `Modules` `M`   
					  ON `O`.`FKModule` = `M`.`PkModule`   
					JOIN `DroitProducteurs` `DP`   
					  ON `DP`.`FKEmployer` = `O`.`PkProducteur`   
					  AND `DP`.`FKCabinet` = `O`.`FKCabinet`   
					  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`   
					  AND `DP`.`FKModule` = `O`.`FKModule`   
					JOIN `Employers` `E`   
					  ON `E`.`PKEmployer` = `O`.`PKUser`   
					left JOIN `Employers` `Prod`   
					  ON Prod.`PKEmployer` = `O`.`PkProducteur`   
					JOIN `LstCodeSousCodes` `LCSC`   
					  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`   
					LEFT JOIN OperRaisons AS OperR    
					  ON O.RaisonCode = OperR.PKOperRaison  
				        LEFT JOIN FicheClient AS FC    
					  ON O.FKClient = FC.PKFicheClient 
					LEFT JOIN tmpFraisDiversInteret AS FDI  
					  ON O.`PkOperation` = FDI.FKOper AND O.`FKClient`=FDI.FKFicheClient AND O.`FkPolice`=FDI.FKPolice"";   
   
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   
	END IF;   
   
	PREPARE stmt FROM @pRequete;   
   
	EXECUTE stmt;   
END "
        ' The report entries below name this procedure, so this string must stay identical to the
        ' one passed as the report's table and with its footer.
        AddToDictio("SP_V_OperationDetailInteret", tmp)

        ' These columns use the table aliases defined inside SP_V_OperationDetailInteret (O, Cli,
        ' Ci, Cl, LCSC, DP, FDI), so renaming an alias there breaks the report. Amounts are
        ' multiplied by LCSC.DebitCredit to give them their sign. With DebitCredit = -1,
        ' MontantBrut = 100, MontantTaxe = 9, Honoraire NULL and FDMontant = 5, MontantTotal is -1
        ' * (100 + 9 + 0 + 5) = -114. Only Honoraire is wrapped in IFNULL, so a NULL MontantTaxe
        ' or FDMontant makes that row's total NULL. Interet falls back to 0 for operations the
        ' interest join did not match.
        UpdateRapportTable.UpdateTable("entre_argent", "O.FKCodeSousCode,	  
O.FKClient,	  
TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Client_Nom,  
TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS Client_NomInvert, 
Ci.NomCourtFR as Ci_NomCourtFR,	  
Ci.NomCourtEN as Ci_NomCourtEN,	  
O.NoIARD,	  
O.FkPolice,	  
O.NumOperation,	  
Cl.DescCourtFR as Cl_DescCourtFR,	  
Cl.DescCourtEN as Cl_DescCourtEN,	  
O.RaisonDesc,	  
O.DateOp,	  
O.DateEff,	  
(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal,	  
LCSC.DebitCredit*(O.MontantBrut) as MontantBrut,	  
LCSC.DebitCredit*(O.MontantBrut+MontantTaxe) AS PrimeTx,	  
LCSC.DebitCredit*(IFNULL(O.Honoraire,0)) AS Hon,	  
LCSC.DebitCredit*(O.FDMontant) AS FD,	  
DP.Nom as Prod_Nom,	  
LCSC.DescFR as LCSC_DescFR,	  
LCSC.DescEN as LCSC_DescEN, 
ifnull(FDI.Interet,0) as Interet", UpdateRapportCol.SelectColumns)


        ' Makes the new procedure the source of the entre_argent report in place of a plain table.
        ' The detail and footer column lists only resolve against that procedure's joins.
        UpdateRapportTable.UpdateTable("entre_argent", "SP_V_OperationDetailInteret", UpdateRapportCol.Tables)
        ' The footer lists the same aliases in the same order as the detail columns, with text
        ' columns blanked to '' so each total lines up under its column. The FKClient slot carries
        ' the row count instead of a client. For example, three rows with interest 12.50, none and
        ' 4.00 give Interet = 16.50 and FKClient = 3.
        UpdateRapportTable.UpdateTable("entre_argent", "'' as FKCodeSousCode,	  
Count(*) as FKClient,	  
'' AS Client_Nom,  
'' AS Client_NomInvert,	  
'' as Ci_NomCourtFR,	  
'' as Ci_NomCourtEN,	  
'' as NoIARD,	  
'' as FkPolice,	  
'' as NumOperation,	  
'' as Cl_DescCourtFR,	  
'' as Cl_DescCourtEN,	  
'' as RaisonDesc,	  
'' as DateOp,	  
'' as DateEff,	  
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal,	  
SUM(LCSC.DebitCredit*(O.MontantBrut)) as MontantBrut,	  
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe)) AS PrimeTx,	  
SUM(LCSC.DebitCredit*(IFNULL(O.Honoraire,0))) AS Hon,	  
SUM(LCSC.DebitCredit*((O.FDMontant))) AS FD,	  
'' as Prod_Nom,	  
'' as LCSC_DescFR,	  
'' as LCSC_DescEN, 
SUM(ifnull(FDI.Interet,0)) as Interet", UpdateRapportCol.FooterSum)

        ' Adding the column with DEFAULT 0 fills existing RapportConfig rows with 0, so the
        ' month-end Excel output stays off until a row is set to 1. Per the column comment, 1
        ' means client receivables and insurer payables go to Excel.
        G_DBConnection.AddColumnToTable("RapportConfig", "FinMoisAvecExcel", "ALTER TABLE `RapportConfig` ADD COLUMN `FinMoisAvecExcel` TINYINT(1) DEFAULT 0 NULL COMMENT 'Si 1 recevable client et payable assureur en excel';", True, "DATABASE()")
    End Sub
#End Region


End Module
