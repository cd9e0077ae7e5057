Imports BelmeRen.mEvroren

Partial Module Changement_1_18

    ''' <summary>
    ''' Builds two MySQL stored procedure definitions as Routine objects and passes each to
    ''' AddToDictio with the procedure's name. It then calls UpdateRapportTable.UpdateTable twice
    ''' for the PoliceEnVigueur report: first with its per-row column list, then with a totals row.
    ''' The two procedures share nothing at run time. The first builds and drops its own temporary
    ''' table. The second reads only permanent tables and takes its whole filter from the caller.
    ''' </summary>
    Private Sub ChangementIxmelix_1_18_01()
        ' Reused for both routines. Each block assigns a New Routine before setting properties, so
        ' the second block's assignments never alter the object already handed to AddToDictio for
        ' SP_V_HistoriqueSomme.
        Dim pModule As Routine

        '14 novembre 2018 - Merge les données de l'operation qui sont null avec les données de facture non null sur le RLBO
        pModule = New Routine
        ' Returns Operation rows for one client, combined as the caller's pGroup decides. In the
        ' default columns, Reference joins RaisonDesc and Reference with ' - ' only when both are
        ' non-empty; if only one is filled, that value appears alone. TransactionFR and
        ' TransactionEN left-pad NumOperation to four characters, so 37 becomes '0037', followed
        ' by a space and the code description.
        pModule.ChangeTab = False
        ' TauxComiUsed lists the distinct commission rates in a group, taking NewTauxComiComp
        ' where it is set and TauxComiComp otherwise: rates 10, 10 and 12 give '10,12'.
        ' HonPayedByCie splits Honoraire. A true flag moves the amount into HonoraireCie and out
        ' of the net amount; false or NULL keeps it in Honoraire.
        pModule.RoutineType = e_RoutineType.StoredProc
        ' pFicheClient is spliced as a number into the WHERE clause and also filters the invoice
        ' temporary table. pChamps replaces the default column list unless it is blank after TRIM.
        ' pGroup and pOrder are appended verbatim after the WHERE clause, separated only by
        ' spaces, so they must carry their own GROUP BY and ORDER BY keywords or be empty strings.
        ' MySQL CONCAT returns NULL when any argument is NULL, so a NULL in any parameter leaves
        ' @pRequete NULL and PREPARE gets no statement.
        pModule.RoutineVariables = "(pFicheClient INT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' Inside this VB literal each doubled quote becomes one double quote in the SQL, so the
        ' column list and FROM text are double-quoted MySQL strings. TempFactureUnique is dropped
        ' first to clear any copy left in the session, then refilled with one row per client,
        ' policy and invoice number, which its GROUP BY keeps unique. The LEFT JOIN therefore adds
        ' CodeImp without repeating Operation rows and inflating the SUMs. The statement is built
        ' in the user variable @pRequete because PREPARE accepts that, not a local variable. The
        ' table is dropped again after EXECUTE.
        pModule.RoutineDefinition = "BEGIN 
DECLARE pRequete TEXT; 
DECLARE pChampsDefault TEXT; 
DECLARE pWhere TEXT; 
 
 DROP TEMPORARY TABLE IF EXISTS TempFactureUnique; 
 CREATE TEMPORARY TABLE `TempFactureUnique` ( 
	`FKFicheClient` INT (11), 
	`PKPolice` INT (11), 
	`NoFacture` VARCHAR (64) CHARSET utf8 COLLATE utf8_unicode_ci, 
	`CodeImp` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci, 
	INDEX (`FKFicheClient`,`PKPolice`,`NoFacture`) 
 ) ENGINE = MEMORY CHARSET = utf8 COLLATE = utf8_unicode_ci; 
 
 INSERT INTO TempFactureUnique  
 (SELECT FKFicheClient, PKPolice, NoFacture, CodeImp 
  FROM Factures 
  WHERE FKFicheClient = pFicheClient 
  GROUP BY FKFicheClient, PKPolice, NoFacture); 
 
 SET pChampsDefault = "" 
	`O`.`PkOperation`       AS `PkOperation`, 
	`O`.`FKClient`          AS `FKClient`, 
	CONCAT(IFNULL(`O`.RaisonDesc,''), IF(IFNULL(`O`.`Reference`,'') <> '' AND IFNULL(`O`.RaisonDesc,'')<>'',' - ',''), IFNULL(`O`.`Reference`,''))         AS `Reference`, 
	`O`.`FKCabinet`		  	AS `FKCabinet`, 
	`O`.`FKClasse`		  	AS `FKClasse`, 
	`O`.`FKGenre`		  	AS `FKGenre`, 
	`O`.`FKCie`		  		AS `FKCie`, 
	`O`.`FKFinancier`	  	AS `FKFinancier`, 
	`O`.`Periode`		  	AS `Periode`, 
	SUM(`O`.`MontantBrut`)  AS `MontantBrut`, 
	SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`, 
	`O`.`NumOperation`      AS `NumOperation`, 
	`O`.`PkProducteur`      AS `PkProducteur`, 
	`O`.`RenversementNumOper` AS `RenversementNumOper`, 
	`O`.`Renverse`          AS `Renverse`, 
	`O`.`Code`              AS `Code`, 
	`O`.`SousCode`          AS `SousCode`, 
	`O`.`FKTAF`             AS `FKTAF`, 
	`O`.`FKSuccursale`      AS `Succursale`, 
	`O`.`FKModule`          AS `Module`, 
	`O`.`RaisonCode`        AS `RaisonCode`, 
	`O`.`RaisonDesc`        AS `RaisonDesc`, 
	O.FKVersement		AS FKVersement, 
	GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, 
	O.MontantComiComp       AS MontantCommission, 
	`LCS`.`DescFR`          AS `DescFR`, 
	`LCS`.`DescEN`          AS `DescEN`, 
	CAST(`O`.`DateEff` AS DATE) AS `DateEff`, 
	`O`.`NoFacture`         AS `Fact/Ojc`, 
	CAST(`O`.`DateOp` AS DATE) AS `DateOp`, 
	Pol.NoPolice			AS NoPolice, 
	`O`.`NoIARD`            AS `Police`, 
	`O`.`FkPolice`          AS `Num`, 
	F.CodeImp, 
	CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, 
	CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, 
	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, 
	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, 
	SUM(`O`.`NonTaxable`)   AS `NonTaxable`, 
	SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS `Honoraire`, 
	SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonoraireCie, 
	SUM(`O`.`FDMontant`)    AS `FDMontant`, 
	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, 
	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`, 
	`O`.`TypePol`           AS `TypePol`, 
	E.CodeUtil  AS E_Code, 
	CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom, 
	P.CodeUtil  AS P_Code, 
	CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom, 
	IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; 
 
 SET pRequete = "" 
	FROM `Operation` `O` 
	LEFT JOIN TempFactureUnique AS F 
	  ON F.FKFicheClient = O.FKClient 
	  AND F.NoFacture = O.NoFacture 
	  AND F.PKPolice = O.FkPolice 
	LEFT JOIN `Genres` `G` 
	  ON `O`.`FKGenre` = `G`.`PKGenre` 
	LEFT JOIN `Classes` `C` 
	  ON `O`.`FKClasse` = `C`.`PKClasse` 
	LEFT JOIN `LstCodeSousCodes` `LCS` 
	  ON `O`.`Code` = `LCS`.`Code` 
	  AND `O`.`SousCode` = `LCS`.`SousCode` 
	LEFT JOIN Employers AS E 
	  ON E.PKEmployer = O.PKUser 
	LEFT JOIN Employers AS P 
	  ON P.PKEmployer = O.PkProducteur 
	LEFT JOIN Polices AS Pol 
	  ON Pol.FKFicheClient = O.FKClient 
	  AND Pol.Policenum = O.FkPolice""; 
 
SET pWhere = CONCAT("" WHERE O.FKClient = "", pFicheClient); 
 
 IF TRIM(pChamps) = """" THEN 
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
 ELSE 
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
 END IF; 
 
 PREPARE stmt FROM @pRequete; 
 EXECUTE stmt; 
 DROP TEMPORARY TABLE IF EXISTS TempFactureUnique; 
END"
        ' Registered as SP_V_HistoriqueSomme. Debit and Credit come from one net amount. It is
        ' zero when TypePol is D with Code N, P, Q, R, X, A or DEP, or when Code is ACP or PRE.
        ' Otherwise it is MontantBrut plus MontantTaxe. Honoraire not flagged HonPayedByCie and
        ' FDMontant are then added. A net of 125 (100 + 15 + 10 + 0) gives Debit 125.00 and Credit
        ' NULL; -50 gives Debit NULL and Credit 50.00. The 0.00000001 margins treat near-zero
        ' residues as zero, so both are NULL, as for Code DUP and the excluded codes.
        AddToDictio("SP_V_HistoriqueSomme", pModule)

        '#Tech_Rapports_1_70
        pModule = New Routine
        ' A second, independent Routine. Unlike the first, it creates no temporary table and
        ' leaves the whole filter to the caller. Polices is the base table and every other table
        ' is LEFT JOINed, so a policy with no matching status, class, insured client or branch
        ' still returns a row, with NULL in those columns.
        pModule.ChangeTab = False
        ' CieDetails is matched on both FKCie and FKMode. DroitProducteurs is matched on
        ' FKEmployer, FKCabinet, FKSuccursales and FKModule together. A policy without an exact
        ' match gets NULL in those columns, and also in the Cie columns, since Cie is reached only
        ' through CI.FKCie.
        pModule.RoutineType = e_RoutineType.StoredProc
        ' pWhere is passed whole and must include its own WHERE keyword, or be empty to return
        ' every policy. Like pGroup and pOrder, it is placed after the joins with a single space.
        ' pChamps may name any column of the aliased tables, including Lng, which only the FROM
        ' clause joins and the default list never reads. A NULL in any of these parameters leaves
        ' the CONCAT result NULL, as in the first procedure.
        pModule.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The default columns give each date in several forms. In the aliases, argument 0 of
        ' MoisTexte, DateDlk and JourTexte goes with FR and 1 with EN. F forms are day, month,
        ' year; A forms are month, day, comma, year; Min and Maj variants lower- or upper-case the
        ' text. Heure, JourFR, DateFR and similar columns use NOW(), so they show when the
        ' statement runs. S_Adresse1 and S_Adresse2 fall back to Adresse1 and Adresse2 when the
        ' trimmed street or city parts are empty. P_Taxable is PrimeTotal minus NonTaxable: 500
        ' and 80 give 420.00.
        pModule.RoutineDefinition = "BEGIN 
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
        ' Registered as SP_V_DetailsPolicesAvecAssure. P_MontantTotal runs a subquery over
        ' Operation rows with Code 'R' for the policy's FKFicheClient and NoPolice. It sums
        ' MontantBrut, Honoraire, MontantTaxe and FDMontant per operation, counting NULL parts as
        ' 0. Only the latest group, by DateOp then NumOperation, is kept, so operations on two
        ' dates yield the later one's total. With no such rows, IFNULL returns an empty string.
        ' P_MontantTotal1 instead adds the policy's own Solde, Taxe and Honoraire.
        AddToDictio("SP_V_DetailsPolicesAvecAssure", pModule)

        'PoliceEnVigueur
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "P.`FKFicheClient`   AS P_FKFicheClient, 
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet, 
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert, 
M.`CodeFR`       AS M_CodeFR, 
P.`NoPolice`      AS P_NoPolice, 
P.`PoliceNum`     AS P_PoliceNum, 
P.`FKStatusPolice`   AS P_FKStatusPolice, 
CL.`DescCourtFR`    AS CL_DescCourtFR, 
CL.`DescCourtEN`    AS CL_DescCourtEN, 
SP.`NomCourtFR`    AS SP_NomCourtFR, 
SP.`NomCourtEN`    AS SP_NomCourtEN, 
G.DescCourtFR AS G_DescCourteFR, 
G.DescCourtEN AS G_DescCourteEN, 
P.`DateEcheance`  AS P_DateEcheance, 
P.`DateEffective`  AS P_DateEffective, 
P.`PrimeTotal`     AS P_PrimeTotal, 
P.`CommissionPourcent` AS P_CommissionPourcent, 
P.`CommissionMontant` AS P_CommissionMontant, 
P.`FKEmployer`     AS P_FKEmployer, 
DP.`Code`       AS DP_CodeProducteur, 
P.`PrimeAnnuel`    AS P_PrimeAnnuel, 
IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel, 
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel, 
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel, 
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress, 
IFNULL(C.Rue, '') AS Rue, 
IFNULL(C.App, '') AS App, 
IFNULL(C.Ville,'') AS Ville, 
IFNULL(C.CodePostal,'') AS CodePostal, 
IFNULL(C.Province, '') AS Province, 
CI.NomMoyenFR AS CI_NomAssureur,IFNULL(C.Telephone, '') AS TelR, 
IFNULL(C.TelTrav, '') AS TelT, 
IFNULL(C.TelCell, '') AS TelA, 
Lng.Code as LangueCli ", UpdateRapportCol.SelectColumns)

        ' The preceding call supplies the PoliceEnVigueur row columns; this one supplies its
        ' FooterSum row. Every row alias reappears here in the same order, with text columns as ''
        ' and six amounts summed, so the totals line up under the row columns. TaxeAnnuel removes
        ' the annualised non-taxable part. With PrimeAnnuel 1200, NonTaxable 50 and Periode 6,
        ' that part is 50/6*12 = 100, so TaxeAnnuel is (1200 - 100) * 9% = 99.00 and
        ' PrimeTaxeAnnuel is 1299.00. CommissionMontantAnnuel uses CommissionMontant when
        ' CI.HisCime is true, else PrimeAnnuel * CommissionPourcent / 100. Both lists use aliases
        ' defined in SP_V_DetailsPolicesAvecAssure's FROM clause.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "'' AS P_FKFicheClient, 
'' AS C_NomComplet, 
'' AS C_NomCompletInvert, 
'' AS M_CodeFR, 
'' AS P_NoPolice, 
'' AS P_PoliceNum, 
'' AS P_FKStatusPolice, 
'' AS CL_DescCourtFR, 
'' AS CL_DescCourtEN, 
'' AS SP_NomCourtFR, 
'' AS SP_NomCourtEN, 
'' AS G_DescCourteFR, 
'' AS G_DescCourteEN, 
'' AS P_DateEcheance,  
'' AS P_DateEffective, 
SUM(P.`PrimeTotal`) AS P_PrimeTotal, 
'' AS P_CommissionPourcent, SUM(P.`CommissionMontant`) AS P_CommissionMontant, 
'' AS P_FKEmployer, 
'' AS DP_CodeProducteur, 
SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel, 
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel, 
SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel, 
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel, 
'' AS Adress, 
'' AS Rue, 
'' AS App, 
'' AS Ville, 
'' AS CodePostal, 
'' AS Province, 
'' AS CI_NomAssureur, 
'' AS TelR, 
'' AS TelT, 
'' AS TelA, 
'' AS LangueCli", UpdateRapportCol.FooterSum)
    End Sub

End Module
