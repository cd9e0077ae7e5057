' Applies one schema upgrade step to the MySQL database through the shared G_DBConnection object.
' It adds columns, tables, an index, lookup rows and a report definition, and registers two stored
' procedures and one function. It also copies the three free-text phone columns of Clients into
' the new PhoneNumber table. The order of steps matters: a column is added before any routine that
' reads it, and PhoneNumberType, PhoneNumber and ExtractNumber are in place before the copy runs.
' The data inserts are guarded by COUNT checks so that a second run does not add the same rows
' again.
Partial Module Changement_1_19

    ''' <summary>
    ''' Runs every step of this upgrade in source order, with no branching except the existence
    ''' checks around the seed inserts. Each G_DBConnection call gets a complete SQL statement. The
    ''' helper is handed the table and column or table name alongside that statement.
    ''' </summary>
    Private Sub ChangementMaxime_1_19_20()
      ' New flag on user rights. DEFAULT 0 means existing rights rows get 0 when the column is
      ' added, so no user gains the new right through this change.
      G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_SansPapierVoirDeleted", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_SansPapierVoirDeleted` TINYINT (1) DEFAULT 0 NULL;")

      ' Lookup of form names. The INDEX on FormName supports finding a form's row by its name. The
      ' table is created with utf8mb4 so names are stored with the full Unicode range.
      G_DBConnection.CreateTableWhitSql("PossibleFormNameSizePreference", "CREATE TABLE `PossibleFormNameSizePreference` (
  `PKPossibleFormNameSizePreference` INT NOT NULL AUTO_INCREMENT,
  `FormName` VARCHAR (200) CHARSET utf8mb4 COLLATE utf8mb4_unicode_ci,
  PRIMARY KEY (
    `PKPossibleFormNameSizePreference`
  ),
  INDEX (`FormName`)
) ENGINE = INNODB CHARSET = utf8mb4 COLLATE = utf8mb4_unicode_ci;")
      ' One row per employer and form, holding the window state: full-screen flag, size and
      ' position. The composite index (FKEmployer, FKPossibleFormNameSizePreference) serves
      ' lookups by employer alone or by employer plus form. No foreign-key constraints are
      ' declared, so the links are kept only by the code that writes them. SMALLINT limits each
      ' dimension and coordinate to -32768..32767.
      G_DBConnection.CreateTableWhitSql("FormSizePreference", "CREATE TABLE `FormSizePreference` (
  `PKFormSizePreference` INT NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT,
  `FKPossibleFormNameSizePreference` INT,
  `IsFullScreen` TINYINT (1) DEFAULT 0,
  `Height` SMALLINT,
  `Width` SMALLINT,
  `PositionX` SMALLINT,
  `PositionY` SMALLINT,
  PRIMARY KEY (`PKFormSizePreference`),
  INDEX (
    `FKEmployer`,
    `FKPossibleFormNameSizePreference`
  )
) ENGINE = INNODB CHARSET = utf8mb4 COLLATE = utf8mb4_unicode_ci;")

      ' The AFTER clause needs B2B2CTransfertTacheManuel to exist already in Succursales, or the
      ' ALTER fails. DEFAULT 0 leaves existing branches with the flag off.
      G_DBConnection.AddColumnToTable("Succursales", "B2B2CNoCommentWhenIgnored", "ALTER TABLE `Succursales` ADD COLUMN `B2B2CNoCommentWhenIgnored` TINYINT (1) DEFAULT 0 NULL AFTER `B2B2CTransfertTacheManuel`;")

      ' One statement adds two columns, but the helper is given only PermisPerduNote as the column
      ' name, so both columns are handled as a single unit keyed on that name. PermisPerdu starts
      ' at 'N/A' for every existing client. PermisPerduNote is placed after PermisConduire and
      ' PermisPerdu after it, so PermisPerduNote must be added first.
      G_DBConnection.AddColumnToTable("Clients", "PermisPerduNote", "ALTER TABLE `Clients`
  ADD COLUMN `PermisPerduNote` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `PermisConduire`,
  ADD COLUMN `PermisPerdu` VARCHAR (5) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'N/A' NULL AFTER `PermisPerduNote`;")

        ' Builds the definition of the SP_V_DetailsPolicesAvecAssure stored procedure. It is then
        ' registered by name through AddToDictio rather than executed here.
        Dim Routine As New Routine
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        ' Four TEXT parameters that are pasted verbatim into the final query. pWhere, pGroup and
        ' pOrder must therefore carry their own keywords (WHERE, GROUP BY, ORDER BY), or be empty
        ' strings. The procedure only puts single spaces between the pieces.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        Routine.RoutineDefinition = "BEGIN 
   DECLARE pRequete TEXT; 
   DECLARE pChampsDefault TEXT; 
SET pChampsDefault =""`P`.`PKPolice`           AS `P_PKPolice`, 
                     `P`.`PoliceNum`          AS `PoliceNumOrder`, 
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
					   `P`.`PWLien`             AS `P_PWLien`, 
                     CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveF`, 
                     CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveA`, 
                     LOWER(CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinF`, 
                     LOWER(CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinA`, 
                     DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`, 
                     CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`, 
                     `MoisTexte`(`P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`, 
                     YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`, 
                     `DateDlk`(`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`, 
                     `DateDlk`(`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`, 
                     LOWER(`DateDlk`(`P`.`DateEffective`,0))  AS `P_DateEffectiveMinFR`, 
                     LOWER(`DateDlk`(`P`.`DateEffective`,1))  AS `P_DateEffectiveMinEN`, 
                     `P`.`DateEcheance`       AS `P_DateEcheance`, 
                     CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceF`, 
                     CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceA`, 
                     LOWER(CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinF`, 
                     LOWER(CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinA`, 
                     `DateDlk`(`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`, 
                     `DateDlk`(`P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`, 
                     LOWER(`DateDlk`(`P`.`DateEcheance`,0))  AS `P_DateEcheanceMinFR`, 
                     LOWER(`DateDlk`(`P`.`DateEcheance`,1))  AS `P_DateEcheanceMinEN`, 
                     `P`.`DateCreation`       AS `P_DateCreation`, 
                     `P`.`FKMode`             AS `P_FKMode`, 
                     `P`.`Montant`            AS `P_Montant`, 
                     ROUND(`P`.`PrimeTotal`,2)         AS `P_PrimeTotal`, 
                     ROUND(`P`.`NonTaxable`,2)         AS `P_NonTaxable`, 
                     `P`.`PrimeAnnuel`        AS `P_PrimeAnnuel`, 
                     ROUND(`P`.`Solde`,2)              AS `P_Solde`, 
                     ROUND(`P`.`Taxe`,2)               AS `P_Taxe`, 
                     ROUND(`P`.`TaxeTaux`,2)  AS `P_TaxeTaux`, 
                     ROUND(`P`.`Honoraire`,2)          AS `P_Honoraire`, 
                     ROUND(`P`.`FraisDivers`,2)          AS `P_FraisDivers`, 
                     `P`.`CommissionPourcent` AS `P_CommissionPourcent`, 
                     `P`.`CommissionMontant`  AS `P_CommissionMontant`, 
                     `P`.`Notes`              AS `P_Notes`, 
                     `P`.`Groupe`             AS `P_Groupe`, 
                     `P`.`NoPolice`           AS `P_NoPolice`, 
                     `P`.`SoldeTax`           AS `P_SoldeTax`, 
                     `P`.`SoldeHon`           AS `P_SoldeHon`, 
                     ROUND(`P`.`SoldePrime`,2)         AS `P_SoldePrime`, 
                     `P`.`SoldeNonTax`        AS `P_SoldeNonTax`, 
                     ROUND((`P`.`PrimeTotal` + `P`.`Honoraire`),2) AS `P_PrimeTotHonoraire`, 
                     ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`),2) AS `P_PrimeTotHonoraireTaxe`, 
                     ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire` + P.FraisDivers) + `P`.`Taxe`),2) AS `P_PrimeTotHonoraireFDTaxe`, 
                     ROUND((`P`.`PrimeTotal` - `P`.`NonTaxable`),2) AS `P_Taxable`, 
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
                     `CI`.`CodeAgent`         AS `CI_CodeAgent`, 
                     CI.AdminTel 	      AS CI_AdminTel, 
					   CI.AdminSansFraisTel     AS CI_AdminSansFraisTel, 
					   CI.AdminFax 	      AS CI_AdminFax, 
					   CI.AdminEmail 	      AS CI_AdminEmail, 
					   CI.SousTel 	      AS CI_SousTel, 
					   CI.SousSansFraisTel      AS CI_SousSansFraisTel, 
					   CI.SousFax 	      AS CI_SousFax, 
					   CI.SousEmail 	      AS CI_SousEmail, 
					   CI.SinTel 		      AS CI_SinTel, 
					   CI.SinSansFraisTel       AS CI_SinSansFraisTel, 
					   CI.SinFax 		      AS CI_SinFax, 
					   CI.SinEmail 	      AS CI_SinEmail, 
					   CI.AddSecondTel 	      AS CI_AddSecondTel, 
					   CI.AddSecondSansFraisTel AS CI_AddSecondSansFraisTel, 
					   CI.AddSecondFax 	      AS CI_AddSecondFax, 
					   CI.AddSecondEmail 	      AS CI_AddSecondEmail, 
                     TRIM(CONCAT(IFNULL(`CI`.`Rue`,''), ' ', IFNULL(`CI`.`App`,'')))       AS `CI_RueApp`, 
                     TRIM(CONCAT(IFNULL(`CI`.`Ville`,''),' ',IFNULL(`CI`.`Province`,''), ' ', IFNULL(`CI`.`CPPostal`,'')))  AS `CI_VilleProvCP`, 
					   TRIM(CONCAT(IFNULL(`CI`.`RueSec`,''), ' ', IFNULL(`CI`.`AppSec`,'')))       AS `CI_RueAppSec`, 
                     TRIM(CONCAT(IFNULL(`CI`.`VilleSec`,''),' ',IFNULL(`CI`.`ProvinceSec`,''), ' ', IFNULL(`CI`.`CPPostalSec`,'')))  AS `CI_VilleProvCPSec`, 
                     `Cie`.`Fax`              AS `Cie_Fax`, 
                     `Cie`.`Rue`              AS `Cie_Rue`, 
                     `Cie`.`Ville`            AS `Cie_Ville`, 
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
                     CAST(CONCAT(`C`.`Prenom`,' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`, 
                     `C`.`Telephone`          AS `C_Telephone`, 
                     `C`.`TelTrav`            AS `C_TelTrav`, 
                     `C`.`TelCell`            AS `C_TelCell`, 
                     `C`.`Sexe`               AS `C_Sexe`, 
                     `C`.`PermisConduire`     AS `C_PermisConduire`,
					   `C`.`PermisPerduNote`    AS `C_PermisPerduNote`,
					   `C`.`PermisPerdu`	    AS `C_PermisPerdu`,
					   `C`.`PermisConduire`     AS `C_PermisConduire`,
                     `C`.`DateNaissance`      AS `C_DateNaissance`, 
                     `C`.`Occupation`         AS `C_Occupation`, 
                     `C`.`Employeur`          AS `C_Employeur`, 
                     `C`.`Adresse`            AS `C_Adresse`, 
                     `C`.`Ville`              AS `C_Ville`, 
                     `C`.`CodePostal`         AS `C_CodePostal`, 
                     `C`.`Rue`                AS `C_Rue`, 
                     `C`.`App`                AS `C_App`, 
                     `C`.`Province`           AS `C_Province`, 
                     GetEmailsFormated(`C`.`Courriel`) AS `C_Courriel`, 
                     `C`.`Antecedents`        AS `C_Antecedents`, 
                     `C`.`AntecedentsNote`    AS `C_AntecedentsNote`, 
                     `C`.`Contrat`            AS `C_Contrat`, 
                     `C`.`ContratNote`        AS `C_ContratNote`, 
                     `C`.`Annule`             AS `C_Annule`, 
                     `C`.`AnnuleNote`         AS `C_AnnuleNote`, 
                     `C`.`Consentement`       AS `C_Consentement`, 
                     `C`.`ConsentementNote`   AS `C_ConsentementNote`, 
                     `C`.`AttDe`              AS `C_AttDe`, 
                     `C`.`CodeStatut`         AS `C_CodeStatut`, 
                     `C`.`PermisConduire`     AS `C_PermisConduire`, 
                     `C`.`NomSalut`           AS `C_NomSalut`, 
					   `Sa_Cli`.`DescFR`        AS `Sa_Cli_DescFR`, 
					   `Sa_Cli`.`DescEN`        AS `Sa_Cli_DescEN`, 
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
                     IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))                                      AS `S_Adresse1`, 
                     IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))   AS `S_Adresse2`, 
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
                     `DP`.`Code`              AS `DP_CodeProducteur`, 
                     `DP`.`Nom`               AS `DP_Nom`, 
                     IFNULL((SELECT ROUND((SUM(IFNULL(`Operation`.`MontantBrut`,0)) + SUM(ifNULL(`Operation`.`Honoraire`,0))) + SUM(IFNULL(`Operation`.`MontantTaxe`,0)) + SUM(IFNULL(`Operation`.`FDMontant`,0)),2) AS `Total` 
                             FROM `Operation` 
                             WHERE ((`Operation`.`Code` = 'R') AND (`Operation`.`FKClient` = `P`.`FKFicheClient`) AND (`Operation`.`NoIARD` = `P`.`NoPolice`)) 
                             GROUP BY `Operation`.`FKClient` , `Operation`.`NumOperation` , `Operation`.`DateOp` 
                             ORDER BY `Operation`.`DateOp` DESC , `Operation`.`NumOperation` DESC 
                     LIMIT 1),'') AS `P_MontantTotal`, 
                     ROUND(`P`.`Solde` + `P`.`Taxe` + `P`.`Honoraire`, 2) AS `P_MontantTotal1`, 
                     CAST(NOW() AS TIME)      AS `Heure`, 
                     DATE_FORMAT(NOW(),'%T') AS `HeureF`, 
                     DATE_FORMAT(NOW(),'%r') AS `HeureA`, 
                     `JourTexte`(NOW(),0)   AS `JourFR`, 
                     `JourTexte`(NOW(),1)   AS `JourEN`, 
                     UCASE(`JourTexte`(NOW(),0)) AS `JourMajFR`, 
                     UCASE(`JourTexte`(NOW(),1)) AS `JourMajEN`, 
                     LCASE(`JourTexte`(NOW(),0)) AS `JourMinFR`, 
                     LCASE(`JourTexte`(NOW(),1)) AS `JourMinEN`, 
                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',LCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinF`, 
                     CONCAT(LCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinA`, 
                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',UCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajF`, 
                     CONCAT(UCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajA`, 
                     `DateDlk`(NOW(),0)     AS `DateFR`, 
                     `DateDlk`(NOW(),1)     AS `DateEN`, 
                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateF`, 
                     CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateA`""; 
 
SET pRequete = ""FROM `Polices` `P` 
                LEFT JOIN `lstStatusPolice` `SP` 
                    ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice` 
                LEFT JOIN `Classes` `CL` 
                    ON `P`.`FKClasse` = `CL`.`PKClasse` 
                LEFT JOIN `CieDetails` `CI` 
                    ON `P`.`FKCie` = `CI`.`PKCieDetail` 
                    AND `P`.`FKMode` = `CI`.`FKMode` 
                LEFT JOIN `Genres` `G` 
                    ON `P`.`FKGenre` = `G`.`PKGenre` 
                LEFT JOIN `LstMode` `M` 
                    ON `P`.`FKMode` = `M`.`PKMode` 
                LEFT JOIN `Clients` `C` 
                    ON `P`.`FKAssure` = `C`.`PKClient` 
				 LEFT JOIN `LstSalutation` `Sa_Cli` 
				     ON `Sa_Cli`.`Code` = `C`.`CodeSalut` 
                LEFT JOIN `FicheClient` `FC` 
                    ON `P`.`FKFicheClient` = `FC`.`PKFicheClient` 
                LEFT JOIN `Succursales` `S` 
                    ON `P`.`FKSuccursales` = `S`.`ID` 
                LEFT JOIN `DroitProducteurs` `DP` 
                    ON `P`.`FKEmployer` = `DP`.`FKEmployer` 
                    AND `P`.`FKCabinet` = `DP`.`FKCabinet` 
                    AND `P`.`FKSuccursales` = `DP`.`FKSuccursale` 
                    AND `P`.`FKModule` = `DP`.`FKModule` 
                LEFT JOIN `Cies` `Cie` 
                    ON `Cie`.`PKCie` = `CI`.`FKCie` 
                LEFT JOIN `Langues` `Lng` 
                    ON `FC`.`FKLangue` = `Lng`.`PKLangue`""; 
 
IF TRIM(pChamps) = """" THEN 
    SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
ELSE 
    SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
END IF; 
 
PREPARE stmt FROM @pRequete; 
EXECUTE stmt; 
END"

        ' Registers the routine under the name the server will use. The definition itself holds no
        ' CREATE header; the name and parameter list are supplied separately.
        AddToDictio("SP_V_DetailsPolicesAvecAssure", Routine)

      ' SP_V_DocumentConciliation below selects ConcilierElsewhere, so this column is added before
      ' that routine is defined. DEFAULT 0 marks every existing conciliation line as not
      ' reconciled elsewhere.
      G_DBConnection.AddColumnToTable("ConciliationTable", "ConcilierElsewhere", "ALTER TABLE `ConciliationTable` ADD COLUMN `ConcilierElsewhere` TINYINT (1) DEFAULT 0 NULL AFTER `IsConsolidated`;")

        ' Reuses the same variable for a new Routine object. The previous one has already been
        ' handed to AddToDictio.
        Routine = New Routine
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        ' vPK identifies one ConciliationTableLog import. Every branch of the query filters
        ' ConciliationTable on it.
        Routine.RoutineVariables = "(vPK INTEGER)"
        Routine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pGroupBy TEXT;
	DROP TEMPORARY TABLE IF EXISTS `NomClient`;
	
	CREATE TEMPORARY TABLE NomClient(
	PKClient INT(11),
	FullName VARCHAR(400),
	INDEX (`FullName`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	
	INSERT INTO NomClient
	(SELECT PKClient,
	TRIM(CONCAT(TRIM(IFNULL(C.Nom, '')),' ',TRIM(IFNULL(C.Prenom, ''))))
	FROM Clients AS C);
	

	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice`;
	CREATE TEMPORARY TABLE NbUniquePolice(
	NoPolice VARCHAR(20),
	NbCopy INT(11),
	INDEX (`NoPolice`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	INSERT INTO NbUniquePolice
   (SELECT NoPolice, SUM(IF(NumCombine IS NULL,1,0))
	 FROM ConciliationTable 
	 WHERE FKConciliationTableLog = vPK
	 GROUP BY NoPolice);
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice1`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice2`;
	CREATE TEMPORARY TABLE NbUniquePolice1 AS SELECT * FROM NbUniquePolice;
	CREATE TEMPORARY TABLE NbUniquePolice2 AS SELECT * FROM NbUniquePolice;
	SET pRequete = CONCAT(""SELECT PKConciliationTable,
				NomClient,
				NoPolice,
				DateEff,
				PrimeFacture,
				Honoraire,
				MontantCommission,
				TauxCommission,
				IsConsolidated,
				GROUP_CONCAT(DISTINCT StatusPolice) AS StatusPolice,
				GROUP_CONCAT(FCPolice) AS FCPolice, 
				GROUP_CONCAT(PoliceNum) AS PoliceNum,
				NomAssu,
				NbCopy,
			        NumCombine,
			        IFNULL(NumCombine,PKConciliationTable) AS OrderPK,
			        1 AS Ordre,
			        ConcilierElsewhere
				FROM (
				SELECT CT.`PKConciliationTable`,
				TRIM(CT.`NomClient`) AS NomClient,
				CT.`NoPolice`,
				CT.DateEff,
				CT.`PrimeFacture`,
				CT.`Honoraire`,
				CT.`MontantCommission`,
				CT.`TauxCommission`,
				CT.IsConsolidated,
				CONCAT(P.FKFicheClient,'-',P.PoliceNum) AS StatusPolice,
				P.FKFicheClient AS FCPolice, 
				P.PoliceNum AS PoliceNum,
				CA.NomAssu,
				NbCopy,
				NumCombine,
				CT.ConcilierElsewhere
				FROM `ConciliationTable` AS CT
				LEFT JOIN Polices AS P
				  ON P.NoPolice = TRIM(LEADING '0' FROM CT.NoPolice)  
				JOIN ConciliationTableLog AS CTL
				  ON CTL.PKConciliationTableLog = CT.FKConciliationTableLog
				JOIN ConciliationAssureur AS CA
				  ON CA.PKConciliationAssureur = CTL.FKConciliationAssureur
				JOIN NbUniquePolice AS NUP
				  ON NUP.NoPolice = CT.NoPolice
				WHERE CT.`FKConciliationTableLog` = "", vPK,""
				UNION 
				SELECT CT.`PKConciliationTable`,
				TRIM(CT.`NomClient`) AS NomClient,
				CT.`NoPolice`,
				CT.DateEff,
				CT.`PrimeFacture`,
				CT.`Honoraire`,
				CT.`MontantCommission`,
				CT.`TauxCommission`,
				CT.IsConsolidated,
				CONCAT(P.FKFicheClient,'-',P.PoliceNum) AS StatusPolice,
				P.FKFicheClient AS FCPolice, 
				P.PoliceNum AS PoliceNum,
				CA.NomAssu,
				NbCopy,
				NumCombine,
				ConcilierElsewhere
				FROM `ConciliationTable` AS CT
				LEFT JOIN Polices AS P
				  ON P.NoPolice = CONCAT('D_',TRIM(LEADING '0' FROM CT.NoPolice))
				JOIN ConciliationTableLog AS CTL
				  ON CTL.PKConciliationTableLog = CT.FKConciliationTableLog
				JOIN ConciliationAssureur AS CA
				  ON CA.PKConciliationAssureur = CTL.FKConciliationAssureur
				JOIN NbUniquePolice1 AS NUP
				  ON NUP.NoPolice = CT.NoPolice
				WHERE CT.`FKConciliationTableLog` = "", vPK,""
				UNION
				SELECT CT.`PKConciliationTable`,
				TRIM(CT.`NomClient`) AS NomClient,
				CT.`NoPolice`,
				CT.DateEff,
				CT.`PrimeFacture`,
				CT.`Honoraire`,
				CT.`MontantCommission`,
				CT.`TauxCommission`,
				CT.IsConsolidated,
				CONCAT(P.FKFicheClient,'-',P.PoliceNum) AS StatusPolice,
				P.FKFicheClient AS FCPolice, 
				P.PoliceNum AS PoliceNum,
				CA.NomAssu,
				NbCopy,
				NumCombine,
				ConcilierElsewhere
				FROM `ConciliationTable` AS CT
				LEFT JOIN Polices AS P
				  ON P.NoPolice = CONCAT(TRIM(LEADING '0' FROM CT.NoPolice)  ,'_A')
				JOIN ConciliationTableLog AS CTL
				  ON CTL.PKConciliationTableLog = CT.FKConciliationTableLog
				JOIN ConciliationAssureur AS CA
				  ON CA.PKConciliationAssureur = CTL.FKConciliationAssureur
				JOIN NbUniquePolice2 AS NUP
				  ON NUP.NoPolice = CT.NoPolice
				WHERE CT.`FKConciliationTableLog` = "", vPK,"") AS O"");
	SET pGroupBy = ""GROUP BY PKConciliationTable"";
	SET @pRequete = CONCAT(pRequete,' ', pGroupBy);
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
	DROP TEMPORARY TABLE IF EXISTS `NomClient`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice1`;
	DROP TEMPORARY TABLE IF EXISTS `NbUniquePolice2`;
END"

        ' Registers the conciliation procedure under its server-side name, the same way as the
        ' policy-details procedure above.
        AddToDictio("SP_V_DocumentConciliation", Routine)

        ' Inserts log type 74 with its explicit key only when that key is absent. This lets the
        ' step run more than once without a duplicate-key error.
        If G_DBConnection.GetDataScalar("SELECT COUNT(PKLogType) FROM LogType WHERE PKLogType = 74", 1) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("insert into `LogType` (`PKLogType`, `DescFR`, `DescEN`) values('74','Modification Taux Producteur','Change producer commission');")
        End If

      ' Creates the phone type lookup and seeds six locked types in one call. On a fresh
      ' AUTO_INCREMENT, the insert order gives keys 1 Home, 2 Fax, 3 Work, 4 Mobile, 5 Pager and 6
      ' international. The phone copy below relies on keys 1, 3 and 4 by number. Ordre sets the
      ' display order instead: Home 1, Work 2, Mobile 3, Fax 4, Pager 5, international 6. Only the
      ' Fax row sets IsFax, and only the Mobile row sets IsMobile.
      G_DBConnection.CreateTableWhitSql("PhoneNumberType", "CREATE TABLE `PhoneNumberType` (
  `PKPhoneNumberType` INT NOT NULL AUTO_INCREMENT,
  `DescFR` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DescEN` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci,
  `IsMobile` TINYINT (1) DEFAULT 0,
  `IsFax` TINYINT (1) DEFAULT 0,
  `Locked` TINYINT (1) DEFAULT 0,
  `Ordre` int DEFAULT NULL,
  PRIMARY KEY (`PKPhoneNumberType`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO PhoneNumberType(DescFR, DescEN, Locked, Ordre)
VALUES('Maison','Home', 1, 1);
INSERT INTO PhoneNumberType(DescFR, DescEN, IsFax, Locked, Ordre)
VALUES('Télécopieur','Fax', 1, 1, 4);
INSERT INTO PhoneNumberType(DescFR, DescEN, Locked, Ordre)
VALUES('Travail','Work', 1, 2);
INSERT INTO PhoneNumberType(DescFR, DescEN, Locked, IsMobile, Ordre)
VALUES('Cellullaire','Mobile', 1, 1, 3);
INSERT INTO PhoneNumberType(DescFR, DescEN, Locked, Ordre)
VALUES('Pagette','Pager', 1, 5);
INSERT INTO PhoneNumberType(DescFR, DescEN, Locked, Ordre)
VALUES('international','international', 1, 6);")

      ' One row per client phone number. Number holds digits only, Poste holds any extension
      ' digits, NumberFormated holds a display form, and ConvertValue keeps the original text it
      ' came from. The (FKClient, Actif) key serves listing a client's active numbers. Actif
      ' defaults to 1 and Main to 0, so new rows are active and not primary unless set.
      G_DBConnection.CreateTableWhitSql("PhoneNumber", "CREATE TABLE `PhoneNumber` (
  `PKPhoneNumber` int NOT NULL AUTO_INCREMENT,
  `FKPhoneNumberType` int DEFAULT NULL,
  `FKClient` int DEFAULT NULL,
  `Number` varchar(15) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL,
  `NumberFormated` varchar(15) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL,
  `ConvertValue` varchar(25) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL,
  `Poste` varchar(10) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL,
  `Actif` tinyint(1) DEFAULT '1',
  `Main` tinyint(1) DEFAULT '0',
  PRIMARY KEY (`PKPhoneNumber`),
  KEY `FKClient` (`FKClient`,`Actif`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci")

      ' Gives Clients a column for a reference to a PhoneNumber row. AFTER needs ShowInSearch to
      ' exist in Clients already.
      G_DBConnection.AddColumnToTable("Clients", "FKPhoneNumber", "ALTER TABLE `Clients` ADD COLUMN `FKPhoneNumber` INT NULL AFTER `ShowInSearch`;")

        ' Defines the ExtractNumber SQL function that the phone copy below depends on.
        Routine = New Routine
        Routine.ChangeTab = False
        ' Declared as a function, not a procedure, so it can be called inside SELECT expressions.
        Routine.RoutineType = e_RoutineType.Fonction
        ' NO SQL states that the body reads and writes no tables. MySQL accepts this
        ' characteristic when binary logging restricts function creation. Results longer than 50
        ' characters cannot be returned.
        Routine.RoutineVariables = "(in_string VARCHAR(50)) RETURNS VARCHAR(50) NO SQL"
        ' Returns only the digit characters of the input, in their original order. Each character
        ' is looked up with FIND_IN_SET in the list '0,...,9', and any nonzero position counts as
        ' a digit. For example, '(514) 555-0199' becomes '5145550199'. For NULL or empty input,
        ' LENGTH > 0 is not true, so the ELSE branch returns '' rather than NULL.
        Routine.RoutineDefinition = "BEGIN
    DECLARE ctrNumber VARCHAR(50);
    DECLARE finNumber VARCHAR(50) DEFAULT '';
    DECLARE sChar VARCHAR(1);
    DECLARE inti INTEGER DEFAULT 1;

    IF LENGTH(in_string) > 0 THEN
        WHILE(inti <= LENGTH(in_string)) DO
            SET sChar = SUBSTRING(in_string, inti, 1);
            SET ctrNumber = FIND_IN_SET(sChar, '0,1,2,3,4,5,6,7,8,9');
            IF ctrNumber > 0 THEN
                SET finNumber = CONCAT(finNumber, sChar);
            END IF;
            SET inti = inti + 1;
        END WHILE;
        RETURN finNumber;
    ELSE
        RETURN '';
    END IF;
END"
      ' Passed straight to GenerateRoutineDictio instead of AddToDictio, because the INSERT below
      ' calls ExtractNumber in this same run and needs the function on the server first.
      G_DBConnection.GenerateRoutineDictio(New Dictionary(Of String, Routine) From {{"ExtractNumber", Routine}})

      ' The copy, formatting and Main marking run only while PhoneNumber is empty. After the first
      ' successful run, the step adds no rows again.
      If G_DBConnection.GetDataScalar("SELECT COUNT(PKPhoneNumber) FROM PhoneNumber", 1) = 0 Then
        ' Copies each client's non-blank Telephone, TelTrav and TelCell into separate rows with
        ' type keys 1, 3 and 4, keeping the raw text in ConvertValue. Leading '1' characters are
        ' trimmed before the digits are extracted. The first ten digits become Number and any
        ' digits beyond ten become Poste. For example, '1-514-555-0199 ext 42' trims to
        ' '-514-555-0199 ext 42', extracts to '5145550199' plus '42', and is stored as Number
        ' '5145550199' with Poste '42'. A value with ten digits or fewer gives Poste ''.
        ' Whitespace-only values are skipped by the TRIM/IFNULL filter.
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO PhoneNumber(FKClient, `ConvertValue`, `FKPhoneNumberType`, `Number`, `Poste`)
SELECT C.PKClient,`Telephone` AS ValeurOriginal,
1 AS FKPhoneType,
CONVERT(IF(LENGTH(ExtractNumber(TRIM(LEADING '1' FROM Telephone))) > 10, SUBSTRING(ExtractNumber(TRIM(LEADING '1' FROM Telephone)),1,10), ExtractNumber(TRIM(LEADING '1' FROM Telephone))) USING utf8) AS PhoneNumber, 
CONVERT(IF(LENGTH(ExtractNumber(TRIM(LEADING '1' FROM Telephone))) > 10, SUBSTRING(ExtractNumber(TRIM(LEADING '1' FROM Telephone)),11),'') USING utf8) AS Poste
FROM Clients AS C
WHERE TRIM(IFNULL(Telephone,'')) <> ''
UNION ALL
SELECT C.PKClient, C.`TelTrav` AS  ValeurOriginal,
3 AS FKPhoneType,
CONVERT(IF(LENGTH(ExtractNumber(TRIM(LEADING '1' FROM TelTrav))) > 10, SUBSTRING(ExtractNumber(TRIM(LEADING '1' FROM TelTrav)),1,10), ExtractNumber(TRIM(LEADING '1' FROM TelTrav))) USING utf8) AS PhoneNumber, 
CONVERT(IF(LENGTH(ExtractNumber(TRIM(LEADING '1' FROM TelTrav))) > 10, SUBSTRING(ExtractNumber(TRIM(LEADING '1' FROM TelTrav)),11),'') USING utf8) AS Poste
FROM Clients AS C
WHERE TRIM(IFNULL(TelTrav,'')) <> ''
UNION ALL
SELECT C.PKClient, C.`TelCell` AS  ValeurOriginal,
4 AS FKPhoneType,
CONVERT(IF(LENGTH(ExtractNumber(TRIM(LEADING '1' FROM TelCell))) > 10, SUBSTRING(ExtractNumber(TRIM(LEADING '1' FROM TelCell)),1,10), ExtractNumber(TRIM(LEADING '1' FROM TelCell))) USING utf8) AS PhoneNumber, 
CONVERT(IF(LENGTH(ExtractNumber(TRIM(LEADING '1' FROM TelCell))) > 10, SUBSTRING(ExtractNumber(TRIM(LEADING '1' FROM TelCell)),11),'') USING utf8) AS Poste
FROM Clients AS C
WHERE TRIM(IFNULL(TelCell,'')) <> ''
ORDER BY PKClient;")

        ' Builds the display form only for numbers of exactly ten digits. For example,
        ' '5145550199' becomes '(514)555-0199', which is 13 characters and fits in varchar(15).
        ' Other lengths keep NumberFormated NULL, and rows that already have one are left alone.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE PhoneNumber
SET NumberFormated = CONCAT('(',SUBSTRING(`Number`,1,3),')',SUBSTRING(`Number`,4,3),'-',SUBSTRING(`Number`,7))
WHERE NumberFormated IS NULL
  AND LENGTH(`Number`) = 10;")

        ' Marks as Main the row with the lowest PKPhoneNumber for each client, which is the first
        ' row inserted for that client. Every client with at least one copied number ends up with
        ' exactly one Main row.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE PhoneNumber AS PN
JOIN (SELECT MIN(PKPhoneNumber) AS PKPhoneNumber
	FROM `PhoneNumber`
	GROUP BY FKClient) AS MP
  ON MP.PKPhoneNumber = PN.PKPhoneNumber
SET PN.Main = TRUE;")
      End If

      ' Runs after the PhoneNumber table, its data and ExtractNumber are in place.
      ChangementSPForNewNumber()

      ' Inserts insurer key 4 with its name only when absent, so conciliation logs can refer to
      ' that fixed key. The explicit key is set in the field dictionary rather than left to
      ' auto-increment.
      If G_DBConnection.GetDataScalar("SELECT COUNT(PKConciliationAssureur) FROM ConciliationAssureur WHERE PKConciliationAssureur = 4") = 0 Then
        Dim fields = New Dictionary(Of String, Object)
        fields.Add("PKConciliationAssureur", 4)
        fields.Add("NomAssu", "Novapro")
        G_DBConnection.Insert("ConciliationAssureur", fields)
      End If

      ' DEFAULT 1 makes every existing conciliation log active when the column is added. The AFTER
      ' clause needs Path to exist.
      G_DBConnection.AddColumnToTable("ConciliationTableLog", "Actif", "ALTER TABLE `ConciliationTableLog` ADD COLUMN `Actif` TINYINT (1) DEFAULT 1 NULL AFTER `Path`;")

      ' License flag that starts at 0 for every existing license. AFTER needs AccesComptabilite.
      G_DBConnection.AddColumnToTable("Licences", "ComptabiliteOnly", "ALTER TABLE `Licences` ADD COLUMN `ComptabiliteOnly` TINYINT (1) DEFAULT 0 NULL AFTER `AccesComptabilite`;")

      ' Adds the report definition 'somprodProducteurAct', which groups production by producer
      ' name over SP_V_PayableProducteur. It keeps only rows where LCSC.GroupEncaisser = 1 and
      ' DP.FKTypeProduction = 1. The agency columns take TypePol 'A', the direct columns take
      ' every other TypePol, and the _AD columns take 'A' and 'D' together. Premiums are weighted
      ' by the producer's PartPaye percentage. For example, MontantBrut 1000 at PartPaye 40 adds
      ' 400.00. Commission uses MontantComiProd when Ci.HisCIME is set. Otherwise it uses
      ' MontantComiComp, or MontantBrut times TauxComiComp percent when the rate differs from that
      ' amount, then multiplies by TauxComiProd percent. The result is then weighted by PartPaye.
      ' For example, 1000 at 15%, 50% producer rate and PartPaye 40 gives 150, then 75, then
      ' 30.00. Fees add F.Montant to the PartPaye share of the first of Hon1, Hon2 or Hon3 whose
      ' type is 2. The footer repeats the same sums with '' as Nom to produce the grand total row.
      G_DBConnection.addRapport("somprodProducteurAct", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)
values('0','somprodProducteurAct','Sommaire de production - Producteurs (actualisé)','Production summary - Producer (actualized)','Sommaire de production - Producteurs (actualisé)','Summary of production - Producers (actualized)','Nom,Prime_Agence,Commission_Agence,Prime_Direct,Commision_Direct',NULL,'DP.Nom, \r\nSUM(IF(O.TypePol = \'A\', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Agence,  \r\nSUM(IF(O.TypePol = \'A\', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,  \r\nSUM(IF(O.TypePol = \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commission_Agence,  \r\nSUM(IF(O.TypePol = \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,  \r\nSUM(IF(O.TypePol <> \'A\', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Direct,  \r\nSUM(IF(O.TypePol <> \'A\', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,  \r\nSUM(IF(O.TypePol <> \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_Direct,  \r\nSUM(IF(O.TypePol <> \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct,  \r\nSUM(IF(O.TypePol IN (\'A\',\'D\'), round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_AD,  \r\nSUM(IF(O.TypePol IN (\'A\',\'D\'), CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_AD','SP_V_PayableProducteur','LCSC.GroupEncaisser = 1 AND DP.FKTypeProduction = 1','Group By DP.Nom','','LIMIT 18446744073709551615',' \'\' AS Nom, \r\nSUM(IF(O.TypePol = \'A\', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Agence,  \r\nSUM(IF(O.TypePol = \'A\', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence,  \r\nSUM(IF(O.TypePol = \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commission_Agence,  \r\nSUM(IF(O.TypePol = \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence,  \r\nSUM(IF(O.TypePol <> \'A\', round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_Direct,  \r\nSUM(IF(O.TypePol <> \'A\', CAST(((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct,  \r\nSUM(IF(O.TypePol <> \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_Direct,  \r\nSUM(IF(O.TypePol <> \'A\', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (PP.PartPaye / 100.0)*(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct,  \r\nSUM(IF(O.TypePol IN (\'A\',\'D\'), round(MontantBrut * (PP.PartPaye / 100.0),2), 0)) AS Prime_AD,  \r\nSUM(IF(O.TypePol IN (\'A\',\'D\'), CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_AD',NULL,NULL,NULL,'Date,DatePer,Producteur,TypePol,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,'','O.FKCie','O.FKGenre','O.FKCodeSousCode',NULL,'O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0','0','Prime_Agence,Prime_Direct','Prime agence, Prime direct','Nom',NULL,NULL,'1','2012-03-15 11:54:40');")

      ' Adds an index on EmployerLog.FKEmploye, passing the table, the index name and the indexed
      ' column, so log lookups by employee can use it.
      G_DBConnection.AddIndexToTable("EmployerLog", "FKEmploye", "FKEmploye")

      ' Keyed on CreatedDate, though the statement also adds DeactivatedDate, so the two columns
      ' are handled together. This runs after the phone copy above, so that copy's INSERT does not
      ' need to name these columns. New rows get CreatedDate from CURRENT_TIMESTAMP, and
      ' DeactivatedDate stays NULL until something sets it.
      G_DBConnection.AddColumnToTable("PhoneNumber", "CreatedDate", "ALTER TABLE `PhoneNumber`
  ADD COLUMN `CreatedDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP NULL AFTER `Main`,
  ADD COLUMN `DeactivatedDate` DATETIME NULL AFTER `CreatedDate`;")
    End Sub

End Module
