Imports System.Text.RegularExpressions

Partial Public Module Changement_1_12

    ''' <summary>
    ''' Adds the future and old client address tables, an Employers flag, the AssoTacheSansPapier
    ''' link table and the Polices.FraisDivers column, then registers the
    ''' SP_V_DetailsPolicesAvecAssure procedure definition. Changement_1_12_57 runs it before
    ''' ChangementIxmelix_1_12_57. The helpers receive their SQL only as text, so the statements
    ''' depend on the order of the calls in this method. Statut is made by renaming Applied in the
    ''' table created just before it. FraisDivers is added before the procedure that reads it is
    ''' registered.
    ''' </summary>
    Private Sub ChangementZenmelia_1_12_57()


        ' Holds an address to apply to a client on DateChangement. UpdateDate refreshes on every
        ' row update.
        g_DBConnection.CreateTableWhitSql("ClientChangementAdresseFuture", _
                                          "CREATE TABLE `ClientChangementAdresseFuture`(  
  `PKClientChangementAdresseFuture` INT(11) NOT NULL AUTO_INCREMENT,
  `FKClient` INT(11),
  `Rue` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci,
  `App` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Ville` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Province` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci,
  `CodePostal` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DateChangement` DATE,
  `FKEmployer` INT(11),
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `Applied` TINYINT(1) DEFAULT 0,
  PRIMARY KEY (`PKClientChangementAdresseFuture`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' This one ALTER both renames `Applied` to `Statut` as an ENUM and adds `FKEmployerModif`.
        ' It therefore relies on the table created above still having `Applied`. New rows default
        ' to 'ToChange'.
        g_DBConnection.AddColumnToTable("ClientChangementAdresseFuture", "Statut", "ALTER TABLE `ClientChangementAdresseFuture` 
 CHANGE `Applied` `Statut` ENUM('Applied','Modified','ToVerify','ToChange','Removed') DEFAULT 'ToChange'  NULL,
 ADD COLUMN `FKEmployerModif` INT(11) NULL AFTER `FKEmployer`;", True, "DATABASE()")

        ' Each old address points back to the scheduled change through
        ' FKClientChangementAdresseFuture. Unlike the table above, UpdateDate has no ON UPDATE
        ' clause, so it keeps the insertion time.
        g_DBConnection.CreateTableWhitSql("ClientOldAdress", _
                                          "CREATE TABLE `ClientOldAdress`(  
  `PKClientOldAdress` INT(11) NOT NULL AUTO_INCREMENT,
  `FKClientChangementAdresseFuture` INT(11),
  `Rue` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci,
  `App` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Ville` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Province` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci,
  `CodePostal` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci,
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKClientOldAdress`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        ' The AFTER clause requires `ModeConsultation` to already exist on Employers, otherwise
        ' the ALTER fails.
        g_DBConnection.AddColumnToTable("Employers", "ConsultationOnly", "ALTER TABLE `Employers` ADD COLUMN `ConsultationOnly` TINYINT(1) DEFAULT 0  NULL AFTER `ModeConsultation`;", True, "DATABASE()")


        ' No ENGINE or charset clause is given, so this table takes the server defaults, unlike
        ' the two tables above.
        g_DBConnection.CreateTableWhitSql("AssoTacheSansPapier", _
                                          "CREATE TABLE `AssoTacheSansPapier`(  
  `PKAssoTacheSansPapier` INT(11) NOT NULL AUTO_INCREMENT,
  `FKTacheOri` INT(11),
  `FKTache` INT(11),
  `FKFileSansPapier` INT(11),
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKAssoTacheSansPapier`)
);", "0", "DATABASE()")

        ' The stored procedure's default field list reads `P`.`FraisDivers`, so this column must
        ' exist before the procedure is called without pChamps. The column allows NULL, and a NULL
        ' here makes P_PrimeTotHonoraireFDTaxe NULL.
        g_DBConnection.AddColumnToTable("Polices", "FraisDivers", "ALTER TABLE `Polices` ADD COLUMN `FraisDivers` DECIMAL(12,2) DEFAULT 0.00  NULL AFTER `Honoraire`;", True, "DATABASE()")


        '=================================================================================
        '================== PROC STOCKEE PORTEFEUILLE ====================================
        '=================================================================================


        Dim RoutineDef As Routine
        ' Name under which RoutineDef is handed to AddToDictio at the end of this method. It is
        ' set only once, just before that call.
        Dim NV_VarName As String

        ' ChangeTab, RoutineType, RoutineVariables and RoutineDefinition are each assigned once
        ' here, before RoutineDef goes to AddToDictio.
        RoutineDef.ChangeTab = False
        ' The body gives back the rows from EXECUTE stmt rather than a single returned value,
        ' which fits a stored procedure. Its FROM clause starts at Polices and LEFT JOINs every
        ' other table. Without a pGroup, each policy that passes pWhere therefore gives at least
        ' one row, even when a lookup has no match, and that table's columns come back NULL. The
        ' CieDetails join needs both FKCie and FKMode to match. DroitProducteurs needs FKEmployer,
        ' FKCabinet, FKSuccursale and FKModule. Cies is reached only through CieDetails.
        RoutineDef.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are TEXT and are pasted into the statement as written, not bound as
        ' values.
        RoutineDef.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' The procedure builds one SELECT as text and runs it with PREPARE and EXECUTE. When
        ' pChamps trims to empty, the default column list is used; otherwise pChamps replaces it
        ' entirely. The parts are joined with single spaces in this order: Select, columns, FROM
        ' clause, pWhere, pGroup, pOrder. Each parameter must therefore carry its own keyword, for
        ' example pWhere = 'WHERE P.PKPolice = 7' with the other three empty. An empty string
        ' leaves its clause out, while a NULL argument makes CONCAT return NULL. Each doubled
        ' quote in the VB literal becomes one double quote in the SQL.
        RoutineDef.RoutineDefinition = "BEGIN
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
                     `CI`.`SousFax`           AS `CI_SousFax`,  
                     TRIM(CONCAT(IFNULL(`CI`.`Rue`,''), ' ', IFNULL(`CI`.`App`,'')))       AS `CI_RueApp`,  
                     TRIM(CONCAT(IFNULL(`CI`.`Ville`,''),' ',IFNULL(`CI`.`Province`,''), ' ', IFNULL(`CI`.`CPPostal`,'')))  AS `CI_VilleProvCP`,  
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
                     
SET pRequete = ""FROM ((((((((((`Polices` `P`            
                LEFT JOIN `lstStatusPolice` `SP`              
                    ON ((`P`.`FKStatusPolice` = `SP`.`PKStatusPolice`)))           
                LEFT JOIN `Classes` `CL`             
                    ON ((`P`.`FKClasse` = `CL`.`PKClasse`)))          
                LEFT JOIN `CieDetails` `CI`            
                    ON (((`P`.`FKCie` = `CI`.`PKCieDetail`)                 
                    AND (`P`.`FKMode` = `CI`.`FKMode`))))         
                LEFT JOIN `Genres` `G`           
                    ON ((`P`.`FKGenre` = `G`.`PKGenre`)))        
                LEFT JOIN `LstMode` `M`           
                    ON ((`P`.`FKMode` = `M`.`PKMode`)))       
                LEFT JOIN `Clients` `C`         
                    ON ((`P`.`FKAssure` = `C`.`PKClient`)))      
                LEFT JOIN `FicheClient` `FC`        
                    ON ((`P`.`FKFicheClient` = `FC`.`PKFicheClient`)))     
                LEFT JOIN `Succursales` `S`       
                    ON ((`P`.`FKSuccursales` = `S`.`ID`)))    
                LEFT JOIN `DroitProducteurs` `DP`      
                    ON (((`P`.`FKEmployer` = `DP`.`FKEmployer`)           
                    AND (`P`.`FKCabinet` = `DP`.`FKCabinet`)           
                    AND (`P`.`FKSuccursales` = `DP`.`FKSuccursale`)          
                    AND (`P`.`FKModule` = `DP`.`FKModule`))))   
                LEFT JOIN `Cies` `Cie`     
                    ON ((`Cie`.`PKCie` = `CI`.`FKCie`)))"";
                         
IF TRIM(pChamps) = """" THEN 
    SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);       
ELSE 
    SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);          
END IF;
          
PREPARE stmt FROM @pRequete;
EXECUTE stmt;    
END"

        ' Code reading this procedure depends on the P_, C_, FC_, S_ and date aliases above
        ' keeping their names.
        NV_VarName = "SP_V_DetailsPolicesAvecAssure"
        ' The default columns call MoisTexte, DateDlk, JourTexte and GetEmailsFormated, so those
        ' functions must exist when the procedure runs. P_MontantTotal sums MontantBrut,
        ' Honoraire, MontantTaxe and FDMontant, counting NULL as 0. It uses the most recent 'R'
        ' operation group for the policy's client and NoIARD, taken by latest DateOp, then latest
        ' NumOperation. With no such operation it is ''. Example: amounts 100, 10, 5 and 2 give
        ' 117.00. P_MontantTotal1 instead adds Solde, Taxe and Honoraire from the policy row
        ' itself.
        AddToDictio(NV_VarName, RoutineDef)

    End Sub

    ''' <summary>
    ''' Data corrections. The statement order inside matters, as noted on the eDocs updates.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_57()

        ' Sets each paperless file's branch to the branch of its client file. Rows with no
        ' matching FicheClient are left alone. Because NULL <> x is never true, a NULL
        ' FKSuccursale or a NULL FC.FKSucc is also left unchanged.
        g_DBConnection.ExecuteNonQueryDistant("UPDATE FilesSansPapier AS FSP LEFT JOIN FicheClient AS FC ON `FSP`.`FKFicheClient` = FC.PKFicheClient  SET  `FSP`.`FKSuccursale`= FC.FKSucc WHERE NOT FC.PKFicheClient IS NULL AND `FSP`.`FKSuccursale` <> FC.FKSucc;")

        ' Must run before the eDocs update below. It joins on E.NewFileName = F.FileName, and that
        ' match is lost once NewFileName has its placeholder replaced. The '{0}_{1}_{2}'
        ' placeholder becomes a date from the XML with '-' turned to '_', so YYYY-MM-DD becomes
        ' YYYY_MM_DD. 'TransactionEffectiveDt' is 22 characters long, so +23 skips the name and
        ' one following character to land on the value. '<EffectiveDt' is 12 characters, so +13
        ' does the same. The transaction date is used only when its first character is '2';
        ' otherwise the EffectiveDt value is taken.
        g_DBConnection.ExecuteNonQueryDistant("UPDATE eDocs AS E JOIN FilesSansPapier AS F ON E.NewFileName=F.FileName  SET F.FileName =  REPLACE(F.FileName,'{0}_{1}_{2}', IF(REPLACE(SUBSTRING(XML,INSTR(XML,'TransactionEffectiveDt')+23,1),'-','_') = 2, REPLACE(SUBSTRING(XML,INSTR(XML,'TransactionEffectiveDt')+23,10),'-','_'),  REPLACE(SUBSTRING(XML,INSTR(XML,'<EffectiveDt')+13,10),'-','_') ) ) WHERE E.NewFileName LIKE '%{%' AND F.FileName LIKE '%{%';")
        ' Only names still containing '{' are touched. A name holding a '{' but not this exact
        ' placeholder comes out unchanged.
        g_DBConnection.ExecuteNonQueryDistant("UPDATE eDocs AS E SET E.NewFileName= REPLACE(E.NewFileName,'{0}_{1}_{2}', IF(REPLACE(SUBSTRING(XML,INSTR(XML,'TransactionEffectiveDt')+23,1),'-','_') = 2, REPLACE(SUBSTRING(XML,INSTR(XML,'TransactionEffectiveDt')+23,10),'-','_'),  REPLACE(SUBSTRING(XML,INSTR(XML,'<EffectiveDt')+13,10),'-','_') ) ) WHERE E.NewFileName LIKE '%{%' ;")

    End Sub

    ''' <summary>
    ''' Runs the two 1_12_64 steps in this fixed order.
    ''' </summary>
    Private Sub Changement_1_12_64()

        ' Same order as Changement_1_12_57: the Zenmelia step first, then the Ixmelix step. The
        ' Call keyword is optional in Visual Basic and changes nothing here.
        Call ChangementZenmelia_1_12_64()
        ' Reached only after the Zenmelia call returns; if that call throws, this one does not
        ' run.
        Call ChangementIxmelix_1_12_64()



    End Sub






End Module
