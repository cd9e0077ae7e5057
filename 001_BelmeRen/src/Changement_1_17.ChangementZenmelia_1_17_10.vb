Imports Evroren.Database.Updater
Imports Evroren.SQL.ODBC
Imports FonctionSQL

Partial Module Changement_1_17
    ''' <summary>
    ''' This upgrade step creates the accounting, payroll, SMS contact and report-rights tables,
    ''' adjusts existing columns, registers stored procedures and rewrites report query definitions.
    ''' Many steps are guarded by existence or schema checks so the step can be run again.
    ''' </summary>
    Private Sub ChangementZenmelia_1_17_10()


        ' The table is created with eight columns: an auto-increment key, five INT references, an
        ' Amount of DECIMAL(12,2) that holds up to ten digits before the point and two after, and
        ' a Description text. The quantity, price, taxable flag and two tax columns are not in
        ' this CREATE. The next call adds them with an ALTER, which needs the table to exist, so
        ' that call has to stay after this one.
        G_DBConnection.CreateTableWhitSql("GLTransactionOnPause", "CREATE TABLE `GLTransactionOnPause` (
  `PKGLTransactionOnPause` INT (11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT (11),
  `FKGLTransactionType` INT (11),
  `FKCodeSource` INT (11),
  `FKCodeDestination` INT (11),
  `FKPourEntity` INT (11),
  `Amount` DECIMAL (12, 2),
  `Description` text COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKGLTransactionOnPause`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;", "0", "DATABASE()")

        ' The column check names only Quantite, but this statement adds Quantite, Prix, Taxable,
        ' TPS and TVQ together, so the five columns have to stay in this one ALTER.
        G_DBConnection.AddColumnToTable("GLTransactionOnPause", "Quantite",
                                        "ALTER TABLE `GLTransactionOnPause`
  ADD COLUMN `Quantite` INT (11) NULL AFTER `Description`,
  ADD COLUMN `Prix` DECIMAL (12, 2) NULL AFTER `Quantite`,
  ADD COLUMN `Taxable` TINYINT (1) NULL AFTER `Prix`,
  ADD COLUMN `TPS` DECIMAL (12, 2) NULL AFTER `Taxable`,
  ADD COLUMN `TVQ` DECIMAL (12, 2) NULL AFTER `TPS`", True, "DATABASE()")

        ' The same variable is reused for every routine defined in this step. Each block assigns a
        ' new object to it, sets its fields, and passes it to AddToDictio with a procedure name.
        Dim r As Routine
        ' In this procedure's default fields, Reference joins RaisonDesc and Reference with ' - '
        ' only when both are non-empty. So 'Annul' and '123' give 'Annul - 123', and an empty
        ' Reference gives just 'Annul'. TransactionFR and TransactionEN pad NumOperation to four
        ' digits, so 7 becomes '0007' before the description. The '#' column holds '#' when the
        ' operation has a download key or a financing transfer key.
        r = New Routine()
        ' The Factures join matches on client, invoice number, policy, the four amounts and the
        ' effective date. An invoice's CodeImp therefore appears only when every one of these
        ' equals the operation's value, and a NULL in any of them leaves CodeImp NULL.
        r.ChangeTab = False
        r.RoutineType = e_RoutineType.StoredProc
        ' The parameters are declared in the order pWhere, pOrder, pChamps, pGroup, but the body
        ' appends them as pWhere, pGroup, pOrder. A caller passes arguments in the declared order,
        ' so the second argument is the ORDER BY text and the fourth is the GROUP BY text.
        r.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' The statement is SELECT, then the fields, then the FROM block, then pWhere, pGroup and
        ' pOrder joined by spaces. Each of these must therefore carry its own keyword, such as
        ' WHERE, GROUP BY or ORDER BY, or be an empty string. A NULL parameter makes CONCAT return
        ' NULL and the PREPARE fails. A blank pChamps selects the default column list.
        r.RoutineDefinition = "BEGIN  
DECLARE pRequete TEXT;  
DECLARE pChampsDefault TEXT;  
  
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
	O.FKVersement			AS FKVersement, 
	GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed,  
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
	IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0) AS HonoraireCie, 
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
LEFT JOIN Factures AS F
  ON F.FKFicheClient = O.FKClient
  AND F.NoFacture = O.NoFacture
  AND F.PKPolice = O.FkPolice
  AND F.Montant = O.MontantBrut
  AND F.TaxeMontan = O.MontantTaxe
  AND F.Honoraire = O.Honoraire
  AND F.FDMontant = O.FDMontant
  AND F.DateEff = O.DateEff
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
 
 IF TRIM(pChamps) = """" THEN  
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
 ELSE  
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
 END IF; 
  
 PREPARE stmt FROM @pRequete;  
 EXECUTE stmt;  
END"

        ' Debit and Credit split one signed total. That total is SUM(MontantBrut) plus
        ' SUM(MontantTaxe), counted as 0 for TypePol 'D' with codes N, P, Q, R, X, A or DEP and
        ' for ACP or PRE. Fees not paid by the company and SUM(FDMontant) are then added. A total
        ' of 130 gives Debit 130 and Credit NULL, and a total of -50 gives Debit NULL and Credit
        ' 50. A total within 0.00000001 of zero, a DUP code, or one of the excluded codes gives
        ' NULL in both columns.
        AddToDictio("SP_V_HistoriqueSomme", r)

        ' A new object is assigned here, so the fields set below go onto another instance rather
        ' than the one just passed to AddToDictio for the previous procedure.
        r = New Routine()

        ' A pChamps that is given replaces the Diff columns entirely. A HAVING clause on DiffBrut
        ' and the other Diff names, like the one set for Solde_Reporte, therefore needs those
        ' aliases in the select list.
        r.ChangeTab = False
        r.RoutineType = e_RoutineType.StoredProc
        ' The parameter list matches the previous procedure's, so the same four texts can be
        ' passed to either one in the same positions. The default fields put non-aggregated policy
        ' columns next to SUMs, so the caller's group text is what makes each row cover one client
        ' and policy.
        r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Each Diff column is the policy's stored balance minus the sum of its operations. That
        ' sum leaves out TypePol 'D' operations unless their code is E, M, J, T or F, and it
        ' always leaves out the codes DUP, D, ACP and PRE. Fees count unless HonPayedByCie is
        ' true, so a NULL flag counts them. An operation with no matching policy gives NULL
        ' differences.
        r.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	  
	SET pChampsDefault = "" P.`FKFicheClient`,
			  P.`PoliceNum`,
			  P.`SoldePrime` - SUM(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')) ,0,`O`.`MontantBrut`)) AS DiffBrut,
			  P.`SoldeNonTax` - SUM(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')) ,0, O.`NonTaxable`))  AS DiffNoTax,  
			  P.`SoldeTax` - SUM(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')) ,0,(`O`.`MontantTaxe`))) AS DiffTaxe,
			  P.`SoldeHon` - SUM(IF(O.HonPayedByCie,0,O.Honoraire)) AS DiffHon,
			  P.`SoldeFraisDivers` - SUM(O.`FDMontant`) AS DiffFrais"";
	  
	SET pRequete = ""FROM Operation AS O 
			LEFT JOIN Polices AS P 
			  ON P.`FKFicheClient` = O.`FKClient` 
			  AND P.`PoliceNum` = O.`FkPolice`"";

	IF TRIM(pChamps) = """" THEN 
	  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
	ELSE 
	  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
	END IF;

	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
END"

        ' Take a policy with SoldePrime 500 whose operations have MontantBrut 300, 150 and a DUP
        ' of 50. It gives DiffBrut 500 - 450 = 50, because the DUP amount is replaced by 0.
        ' DiffFrais subtracts every FDMontant with no code filter, so a DUP operation's
        ' miscellaneous fees still count there.
        AddToDictio("SP_V_DetectionSoldeReporte", r)

        ' This condition uses the O alias and the same ACP and PRE codes as the detection
        ' procedure's default fields. When these codes are filtered out before grouping, a client
        ' and policy pair whose only operations carry them produces no row at all. The sums alone
        ' would have turned those operations into zeros and still reported the stored balances.
        UpdateRapportTable.UpdateTable("Solde_Reporte", " NOT O.`Code` IN ('ACP', 'PRE')", UpdateRapportCol.Where)
        ' Grouping on FKClient and FkPolice, the same pair the Polices join uses, makes each SUM
        ' cover the operations of one policy. Each P balance column is then read once per pair.
        UpdateRapportTable.UpdateTable("Solde_Reporte", " GROUP BY O.`FKClient`, O.`FkPolice`", UpdateRapportCol.GroupBy)
        ' A client and policy pair is kept only when some difference is nonzero and DiffBrut +
        ' DiffTaxe + DiffHon + DiffFrais is also nonzero. For example, DiffBrut 10 with DiffTaxe
        ' -10 is dropped. DiffNoTax is not part of the sum.
        UpdateRapportTable.UpdateTable("Solde_Reporte", " HAVING (DiffBrut <> 0 OR DiffNoTax <> 0 OR DiffTaxe <> 0 OR DiffHon <> 0 OR DiffFrais <> 0)
  AND DiffBrut + DiffTaxe +DiffHon + DiffFrais <> 0", UpdateRapportCol.Having)
        ' This report's footer-sum entry is given empty text, while DetailsEmp further on gets a
        ' full footer query.
        UpdateRapportTable.UpdateTable("Solde_Reporte", "", UpdateRapportCol.FooterSum)

        ' The select list set by the next call builds several totals. Total sums MontantBrut,
        ' MontantTaxe, Honoraire and FDMontant per operation. Frais sums FDMontant plus Honoraire,
        ' and PrimeNette sums MontantBrut minus MontantComiComp. Brut 1000, tax 90, fees 25,
        ' miscellaneous 10 and commission 150 give Total 1125, Frais 35 and PrimeNette 850.
        ' MaterielText adds ': ' and CC.MaterielText unless CM.Fixed is true. With no CM row,
        ' Fixed is NULL, so the suffix is still added.
        UpdateRapportTable.UpdateTable("BordereauPolice",
                                       "P.FKGenre", UpdateRapportCol.ChampFKGenreName)
        ' Prime removes the Flex percentage and rounds to whole units. A Prime of 1150 with Flex
        ' 15 gives 1150 / 1.15 = 1000. A Flex of -100 divides by zero, which gives NULL. TypePol
        ' is 'A' only when FKMode is 1. Any other value, including NULL, gives 'D'.
        UpdateRapportTable.UpdateTable("BordereauPolice",
                                       "CD.`NomMoyenFR`,  
CD.`NomMoyenEN`,  
IF(P.`FKMode` = 1,'A','D') AS TypePol,  
CL.`DescCourtFR`,  
CL.`DescCourtEN`,  
TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd,  
P.`FKFicheClient`,  
P.`Solde`,  
P.`PoliceNum`,  
L.`NomFR` AS LangueFR,  
L.`NomEN` AS LangueEN,  
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,  
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,  
TRIM(IFNULL(CC.App,'')) AS AppChantier,  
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
C.`Rue`,  
C.`Ville`,  
C.`Province`,  
C.`CodePostal`,  
CONCAT(TRIM(CONCAT(TRIM(IFNULL(C.Telephone,'')), '  ', TRIM(IFNULL(C.`TelTrav`,'')))), '  ',TRIM(IFNULL(C.TelCell,''))) AS InfoTelephone,
CP.`LimParSin`,  
CP.`LimParYear`,  
CP.`Franchise`,  
CP.`FranchiseOriginal`,  
CP.`NbRepresentant`,
CP.Recette,
CRP.DescFR AS RepresantantFR,
CRP.DescEN AS RepresantantEN,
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
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,  
IFNULL(FI.ShortCode,'') AS Financement,  
CP.`CDPSF`,  
CP.NoteInfoSup,  
GetEmailsFormated(C.Courriel) AS Internet,  
S.NomLongFR AS NomSucc, 
G.DescCourtFR AS GenreFR, 
G.DescCourtEN AS GenreEN, 
P.NoContractFinancement",
                                       UpdateRapportCol.SelectColumns)

        ' The emitter reports use P.FKGenre as their genre field, the same as BordereauPolice.
        UpdateRapportTable.UpdateTable("BordereauEmetteur", "P.FKGenre", UpdateRapportCol.ChampFKGenreName)
        ' Each report variant is set by its own call with the same text. A report not named in
        ' these calls is left as it is.
        UpdateRapportTable.UpdateTable("BorderoEmtChantier", "P.FKGenre", UpdateRapportCol.ChampFKGenreName)
        UpdateRapportTable.UpdateTable("BorderoEmtCombineCom", "P.FKGenre", UpdateRapportCol.ChampFKGenreName)
        UpdateRapportTable.UpdateTable("BorderoEmtGCR", "P.FKGenre", UpdateRapportCol.ChampFKGenreName)

        ' Every existing administrator row gets 0, so the new right starts off for everyone.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--AdminComptabilite",
                                        "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--AdminComptabilite` TINYINT (1) DEFAULT 0 NULL AFTER `D_Gestion--B2B2CDemandeAppelManquant`;", True, "DATABASE()")

        ' The first index serves lookups by employer, right and management unit together. The
        ' second index serves lookups by employer and management unit only.
        G_DBConnection.CreateTableWhitSql("GLDroitAdmin", "CREATE TABLE `GLDroitAdmin` (
  `PKGLDroitAdmin` INT (11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT (11),
  `FKGLDroitList` INT (11),
  `FKGLGestion` INT (11),
  `Access` TINYINT (1) DEFAULT 0,
  PRIMARY KEY (`PKGLDroitAdmin`),
  INDEX (`FKEmployer`,`FKGLDroitList`,`FKGLGestion`),
  INDEX (`FKEmployer`,`FKGLGestion`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;", "0", "DATABASE()")

        ' The eleven rights rows are inserted in the same call as the CREATE.
        G_DBConnection.CreateTableWhitSql("GLDroitList", "CREATE TABLE `GLDroitList` (
  `PKGLDroitList` INT (11) NOT NULL AUTO_INCREMENT,
  `NomFR` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  `NomEN` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  `ctrl` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKGLDroitList`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnGLHistoric','Historique comptabilité','Ledger');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnPayer','Entrées payes','Payroll');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnPlanComptable','Plan comptable','Chart of accounts');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnEcritureJournal','Écritures de journal','Record');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnCreationFactureFourn','Factures fournisseurs','Invoicing suppliers');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnCreationFactureCli','Factures clients','Invoicing clients');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnEncaissement','Encaissements','Deposit');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btPaiement','Paiements','Payments');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btnRapports','Rapports','Reports');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btCodeTexteGL','Code texte GL','Text GL code');
INSERT INTO GLDroitList(`ctrl`,`NomFR`,`NomEN`) VALUES('btImpressionCheque','Impression des chèques','Check printing');", "0", "DATABASE()")

        ' Existing cabinets get 0 in the new column.
        G_DBConnection.AddColumnToTable("Cabinets", "MoveHonFraisOnTauxChange",
                                        "ALTER TABLE `Cabinets` ADD COLUMN `MoveHonFraisOnTauxChange` TINYINT (1) DEFAULT 0 NULL AFTER `FinEncaisEnRemb`;", True, "DATABASE()")

        ' The amount in words is built from GH.Amount split into groups by modulo and division.
        ' For 1234567.89 the groups are: CELMil 1, CELTho 234, CELCent 567, and cents '89' read
        ' after the decimal point of FORMAT(Amount,2). A group whose lookup finds no row adds
        ' nothing.
        r = New Routine()

        ' DateAMJ and DateJMA use two-digit years with dashes, while the pay-period columns use
        ' four-digit years. DatePeriodePaye is formatted twice under two names for each order.
        ' Annee1 to Annee4, Mois1, Mois2, Jour1 and Jour2 each hold one character of the cheque
        ' date's year, month or day.
        r.ChangeTab = False
        r.RoutineType = e_RoutineType.StoredProc
        ' pWhere is the only parameter and is appended last, so any GROUP BY, HAVING or ORDER BY
        ' has to travel inside it. The default fields mix SUM and GROUP_CONCAT with plain cheque
        ' columns. Without a GROUP BY in pWhere, MySQL folds all matching cheques into one row, or
        ' rejects the query when ONLY_FULL_GROUP_BY is on.
        r.RoutineVariables = "(pWhere TEXT)"
        ' The words are padded on the right with dashes to a width of at least 55. Each part that
        ' is present adds its length plus room for its suffix and separator: 11 for billions, 10
        ' for millions, 7 for thousands and 1 for hundreds. The -11+11 style pairs cancel to 0
        ' when a lookup found nothing. A thousands word of length 4 and a hundreds word of length
        ' 20 give 4+7+20+1 = 32, so GREATEST keeps 55. Longer text raises the width, so RPAD never
        ' cuts the words.
        r.RoutineDefinition = "BEGIN 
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
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00'))AS ValeurCentFR , 
			  CONCAT(RPAD(TRIM(CONCAT( 
 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  
 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00')) AS ValeurCentEN, 
			  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ,  
			  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ,  
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%d-%m-%Y') AS DateDebutPayeJMA,  
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%Y-%m-%d') AS DateDebutPayeAMJ,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`, 
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2, 
			  FLOOR(GH.Amount) AS Chiffre,  
			  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, 
			  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN, 
			  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents, 
			  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant,  
			  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr, 
			  GH.`NoCheque`, 
			  GH.`OrderTo`, 
			  GH.`Amount`, 
			  GH.`Rue`, 
			  GH.`App`, 
			  GH.`Ville`, 
			  GH.`Province`, 
			  GH.`CodePostal`, 
  			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,0)) AS MontantBrut, 
			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet, 
			  SUM(IF(GCF.ComptePayeCommission = GC.PKGLCode, GO.Amount,0)) AS MontantCommission,
			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode AND GPTC.DescFR = 'Vacance', GO.Amount,0)) AS MontantVacance,
			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE, 
			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP, 
			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ, 
			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed, 
 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv, 
			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,			   
			  IFNULL(GT.`NombreHeure`,0) AS NombreHeure, 
			GROUP_CONCAT(DISTINCT CONCAT(REPLACE(REPLACE(IFNULL(GI.Numero,''),'@','#'),';',','),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture""; 
			   
	SET pRequete = ""FROM GLCheque AS GH 
			JOIN GLOperation AS GO 
			  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`) 
			JOIN GLTransaction AS GT 
			  ON GO.`FKGLTransaction` = GT.PKGLTransaction 
			JOIN GLCode AS GC 
			  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination) 
			JOIN GLConfiguration AS GCF 
			  ON GCF.FKGLGestion = GC.FKGLGestion
			LEFT JOIN GLConfigurationPayeTypeCompte AS GPTC
			  ON GPTC.PKGLConfigurationPayeTypeCompte = GO.FKGLConfigurationPayeTypeCompte
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil 
			  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil 
			  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho 
			  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent 
			  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000)) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous  
			  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) 
           LEFT JOIN GLInvoice AS GI 
             ON GI.PKGLInvoice = GT.FKGLInvoice""; 
			   
	SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere);
                     
        PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
END"

        ' In the French text, a thousands group of 1 prints 'mille' alone, and a millions or
        ' billions group of 1 takes the singular. A hundreds word gets an 's' when it ends in
        ' 'cent' with a group above 199, or when it ends in 'quatre-vingt'. So a group of 300
        ' ending in 'cent' gains the 's', and 100 does not. ValeurCentFR and ValeurCentEN append
        ' the cents key right after the dashes, or '00' when no cents row matched.
        AddToDictio("SP_V_InfoChequeGL", r)


        ' PhoneNumber is indexed so contacts can be looked up by number.
        G_DBConnection.CreateTableWhitSql("SMSContact", "CREATE TABLE `SMSContact` (
  `PKSMSContact` INT (11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT (11),
  `PhoneNumber` VARCHAR (15) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Prenom` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Nom` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  `ExtraInfo` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKSMSContact`),
  INDEX (`PhoneNumber`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;", "0", "DATABASE()")

        ' The table may not exist, and an ALTER on a missing table fails, so the column is added
        ' only when the table is found.
        If G_DBConnection.TableExist("FicheClientDelete", "DATABASE()") Then
            ' AFTER `TPA` also requires a TPA column in this table. Without it, the ALTER fails
            ' even though the table exists.
            G_DBConnection.AddColumnToTable("FicheClientDelete", "SansPapier",
                                            "ALTER TABLE `FicheClientDelete` ADD COLUMN `SansPapier` VARCHAR(1) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `TPA`;", True, "DATABASE()")
        End If


        ' The keys 0, 1 and 2 are the values written into the DroitUserRapport columns below.
        G_DBConnection.CreateTableWhitSql("VisionRapport", "CREATE TABLE `VisionRapport` (
  `PKVisionRapport` SMALLINT (3) NOT NULL,
  `Nom` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKVisionRapport`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO VisionRapport VALUES(0,'Innactif');
INSERT INTO VisionRapport VALUES(1,'LuiMeme');
INSERT INTO VisionRapport VALUES(2,'Tous');", "0", "DATABASE()")

        ' The report-rights table is built only when it does not exist yet, so running this step
        ' again does not add rows or columns a second time.
        If Not G_DBConnection.TableExist("DroitUserRapport", "DATABASE()") Then
            ' ListColonnes collects one column definition per active report, in the order the rows
            ' come back. It is later joined with commas into the CREATE.
            Dim ListColonnes As List(Of String) = New List(Of String)
            ' ListColRapports maps each report's Ident, which becomes its column name, to the
            ' PKRapport whose DroitRapport_Rapports rows fill that column once the table has rows.
            Dim ListColRapports As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            ' Each active report gets its own SMALLINT column. Its default of 0 is the 'Innactif'
            ' key in VisionRapport.
            Dim LineSQL As String = "`{0}` SMALLINT(3) DEFAULT 0"
            Dim xRapports As DataRow
            ' String.Format fills only {0}, so any literal brace added to this text would have to
            ' be doubled, or Format throws. The fixed columns come first, then the report columns,
            ' then the primary key and an index on FKEmployer.
            Dim sqlregroupementrapportInsert As String = "CREATE TABLE `DroitUserRapport` (
`PKDroitUserRapport` INT(11) NOT NULL AUTO_INCREMENT,
`FKEmployer` INT(11) DEFAULT NULL,
`FKModule` INT(11) DEFAULT NULL,
`FKSuccursale` INT(11) DEFAULT NULL,
{0},
PRIMARY KEY (`PKDroitUserRapport`),
INDEX (`FKEmployer`))
ENGINE=INNODB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;"
            ' VisionProducteur 'Tous' is stored as 2, 'LuiMeme' as 1, and anything else as 0. An
            ' inactive DroitRapport_Rapports row gives 0. These numbers are the VisionRapport
            ' keys.
            Dim sqlUpdateEachRapport As String = "UPDATE `DroitRapport_Rapports` AS DRR
JOIN Rapports AS R
  ON DRR.`FKRapport` = R.`PKRapport`
JOIN DroitUserRapport AS DUS
  ON DUS.`FKEmployer` = DRR.`FKEmployer`
  AND DUS.`FKModule` = DRR.`FKModule`
SET DUS.`{0}` = IF(DRR.Actif, IF(VisionProducteur = 'Tous',2,IF(VisionProducteur = 'LuiMeme',1,0)),0)
WHERE DRR.`FKRapport` = {1};"

            ' GROUP BY Ident gives one row per Ident, so Dictionary.Add never sees a duplicate
            ' key. Which PKRapport is kept for a shared Ident is whichever row MySQL returns for
            ' the group.
            For Each xRapports In G_DBConnection.GetDataTable("SELECT Ident, PKRapport FROM Rapports WHERE Actif GROUP BY Ident", False).Rows
                ' LineSQL wraps the Ident between backticks, so it becomes the column name exactly
                ' as stored. The same text names the column again in each UPDATE.
                ListColonnes.Add(String.Format(LineSQL, xRapports.Item("Ident")))
                ' Item returns Object, so Ident and PKRapport are converted to String and Integer
                ' as they are added.
                ListColRapports.Add(xRapports.Item("Ident"), xRapports.Item("PKRapport"))
            Next

            ' The column list fills the {0} slot. With no active report the slot is empty and the
            ' CREATE leaves a stray comma, so at least one active report is needed here.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(sqlregroupementrapportInsert, Join(ListColonnes.ToArray, "," & vbCrLf)))

            ' Employers are not joined to branches or modules, so every 'Normal' employer gets one
            ' row per module. For example, 3 employers and 4 modules give 12 rows.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `DroitUserRapport`(`FKSuccursale`,`FKModule`,`FKEmployer`)
(SELECT ID, PkModule, PKEmployer
FROM Succursales AS S
JOIN Modules AS M
  ON M.`FkSuccursale` = S.`ID`
JOIN Employers AS E
  ON E.`TypeEmployer` = 'Normal'
ORDER BY PKEmployer, ID, PkModule);")

            ' The updates join onto DroitUserRapport rows, so they must run after the insert
            ' above. Employers with no row there are skipped.
            For Each xRapport As KeyValuePair(Of String, Integer) In ListColRapports
                ' For PKRapport 42, {0} becomes that report's column and {1} becomes 42, so only
                ' DroitRapport_Rapports rows for that report write into that column. The join
                ' matches on employer and module, not branch, so every matching DroitUserRapport
                ' row for that pair is set. One statement runs per dictionary entry.
                G_DBConnection.ExecuteNonQueryDistant(String.Format(sqlUpdateEachRapport, xRapport.Key, xRapport.Value))
            Next

        End If

        ' The nullable check on CodeUtil means this ALTER runs only while CodeUtil is still NOT
        ' NULL, so it applies only once.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM information_schema.columns WHERE table_name = 'Employers' AND column_name = 'CodeUtil' AND TABLE_SCHEMA = DATABASE() AND is_nullable = 'NO';") > 0 Then
            ' The check reads only CodeUtil, while Prenom, Nom and Password are redefined in the
            ' same ALTER. CHANGE restates each column in full, so a default or attribute not
            ' written here is dropped. The quote in the CodeUtil comment is escaped with a
            ' backslash inside the SQL literal.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Employers`
  CHANGE `Prenom` `Prenom` VARCHAR (60) CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Nom` `Nom` VARCHAR (60) CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Password` `Password` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'Mot de pass',
  CHANGE `CodeUtil` `CodeUtil` VARCHAR (10) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'Code d\'utilisateur';")
        End If

        ' This runs only while PKDroitAdmin is still unsigned. Stored keys above 2,147,483,647 do
        ' not fit the signed INT it changes to.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM information_schema.columns WHERE table_name = 'DroitAdministrateurs' AND column_name = 'PKDroitAdmin' AND TABLE_SCHEMA = DATABASE() AND column_type = 'int(11) unsigned';") > 0 Then
            ' Besides the key, the four FK columns are restated as nullable INT(11). Any unsigned
            ' flag they carried is removed with that restatement, so they end up signed like the
            ' key.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `DroitAdministrateurs`
  CHANGE `PKDroitAdmin` `PKDroitAdmin` INT (11) NOT NULL AUTO_INCREMENT COMMENT 'Gestion des droit Administrateur',
  CHANGE `FKCabinet` `FKCabinet` INT (11) NULL,
  CHANGE `FKSuccursale` `FKSuccursale` INT (11) NULL,
  CHANGE `FKModule` `FKModule` INT (11) NULL,
  CHANGE `FKEmployer` `FKEmployer` INT (11) NULL;")
        End If

        ' This runs only while D_Gestion--Server-Update is NOT NULL. The ALTER and the UPDATE are
        ' sent together as two statements in one string.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM information_schema.columns WHERE table_name = 'DroitAdministrateurs' AND column_name = 'D_Gestion--Server-Update' AND TABLE_SCHEMA = DATABASE() AND is_nullable = 'NO';") > 0 Then
            ' Zero dates such as '0000-00-00' compare below '1900-01-01', so they are rewritten to
            ' that value. The UPDATE sets UpdateDate explicitly, so the ON UPDATE
            ' CURRENT_TIMESTAMP clause does not replace it with the current time on those rows.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `DroitAdministrateurs`
  CHANGE `D_Gestion--Server-Update` `D_Gestion--Server-Update` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `D_Gestion--ModifierDateContratEnConsultation` `D_Gestion--ModifierDateContratEnConsultation` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `D_Gestion--Modifier_Quick_Message` `D_Gestion--Modifier_Quick_Message` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP NULL;
UPDATE DroitAdministrateurs SET UpdateDate = '1900-01-01' WHERE UpdateDate < '1900-01-01'")
        End If

        ' This routine fills rights, commission and grouping rows for a newly inserted module. A
        ' new instance keeps its fields apart from the cheque procedure registered before it.
        r = New Routine()

        ' DroitProducteurs rows come from a LEFT JOIN of Employers to existing DroitProducteurs
        ' rows with DISTINCT. An employer with no earlier row gets FKTypeProduction 1, and one
        ' with rows of two types gets two rows. Code and Nom are copied from Employers, with Nom
        ' made of the trimmed first and last names.
        r.ChangeTab = False
        ' The DroitAdministrateurs insert names only key columns, so every right column takes its
        ' default. D_Gestion--AdminComptabilite, added in this step with default 0, is also absent
        ' from the final UPDATE, so even the creating employer starts without it. The
        ' DroitUserRapport insert covers only the new module and 'Normal' employers.
        r.RoutineType = e_RoutineType.StoredProc
        ' The module's key is not a parameter; the procedure gets it from its own insert.
        ' vFKEmployer only chooses which employer receives the administrator rights at the end.
        ' The other inserts read every employer or copy existing rows.
        r.RoutineVariables = "(vFKCabinet INT(11),vSucc INT(11), vFKEmployer INT(11),CodeMod VARCHAR(255),ModStart VARCHAR(255),ModEnd VARCHAR(255))"
        ' The new module's key is read with LAST_INSERT_ID() straight after the Modules insert and
        ' kept in @vModule. Every later insert in this procedure goes into other tables, and any
        ' of those with an auto-increment key would replace LAST_INSERT_ID(), so the read must
        ' stay directly after the Modules insert.
        r.RoutineDefinition = "BEGIN

-- Ajout du nouveau Module
INSERT INTO `Modules` SET `FkCabinet` = vFKCabinet,
			`FkSuccursale` = vSucc,
			`CodeModule` = CodeMod,
			`ModuleStart` = ModStart,
			`ModuleEnd` = ModEnd,
			`CustomOrder` = 0;

-- Retrieve pk
SET @vModule = (SELECT LAST_INSERT_ID());

-- Ajout Droit Producteurs
INSERT INTO `DroitProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKTypeProduction`, `Code`,`Nom`) 
(SELECT DISTINCT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKMod, E.PKEmployer, IFNULL(DP.FKTypeProduction,1), E.CodeUtil, TRIM(CONCAT(TRIM(E.Prenom),' ',TRIM(E.Nom))) AS NomComplet FROM Employers AS E LEFT JOIN `DroitProducteurs` AS DP ON DP.FKEmployer = E.PKEmployer);

-- ajout Droit Administrateur
INSERT INTO `DroitAdministrateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`) 
(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer FROM Employers AS E);

-- Ajout Droit Rapport
INSERT INTO `DroitUserRapport`(`FKSuccursale`,`FKModule`,`FKEmployer`)
(SELECT ID, PkModule, PKEmployer
FROM Succursales AS S
JOIN Modules AS M
  ON M.`FkSuccursale` = S.`ID`
JOIN Employers AS E
  ON E.`TypeEmployer` = 'Normal'
WHERE M.PkModule = @vModule
ORDER BY PKEmployer, ID, PkModule);

-- Ajout Droit Utilisateur
INSERT INTO `DroitUtilisateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`) 
(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer FROM Employers AS E);

-- Ajout info Commission
INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`) 
(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'Producteur' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);

INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`)
(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'Producteur' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);

INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`) 
(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'User' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);

INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`TypeUser`)
(SELECT vFKCabinet AS FKCabinet, vSucc AS FKSucc, @vModule AS FKModule, E.PKEmployer, CT.PKTypeCommission, 'User' AS TypeUser FROM Employers AS E JOIN `CommissionTypes` AS CT);

INSERT INTO `CommissionPayableProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`,`FKTypeCommission`,`TypeProd`)
(SELECT DISTINCT vFKCabinet AS FKCab, vSucc AS FKSucc, @vModule AS FKModule, CPP.FKProducteur, CPP.FKEmployerPaye, 0.00 AS PartPayer, CPP.TypeUser, CPP.FKTypeCommission, CPP.TypeProd 
FROM `CommissionPayableProducteurs` AS CPP);

-- Finalisation des droits Producteurs
INSERT INTO `DroitProducteursRegroupement` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`)
(SELECT DISTINCT vFKCabinet AS FKCab, vSucc AS FKSucc, @vModule AS FKModule, DPR.FKParent, DPR.FkEnfant, DPR.Actif 
FROM `DroitProducteursRegroupement` AS DPR);

INSERT INTO `DroitProducteursRegroupementHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`)
(SELECT DISTINCT vFKCabinet AS FKCab, vSucc AS FKSucc, @vModule AS FKModule, DPRH.FKParent, DPRH.FkEnfant, DPRH.Actif 
FROM `DroitProducteursRegroupementHistory` AS DPRH);

-- Ajout des Droits Administrateur a l'employer qui le cree.
UPDATE `DroitAdministrateurs` SET 
`HasRights` = 1,
`D_Gestion--Application_Reinitialisation-des-connection` = 1,
`D_Gestion--Modifier_Genres` = 1,
`D_Gestion--Modifier_Cabinet` = 1,
`D_Gestion--Modifier_Categorie` = 1,
`D_Gestion--Modifier_Creancier` = 1,
`D_Gestion--Modifier_Honoraire` = 1,
`D_Gestion--Modifier_Relation-Individue` = 1,
`D_Gestion--Modifier_Frais-Divers` = 1,
`D_Gestion--Modifier_Versement` = 1,
`D_Gestion--Modifier_Module` = 1,
`D_Gestion--Modifier_Succursale` = 1,
`D_Gestion--Modifier_Profils` = 1,
`D_Gestion--Modifier_Utilisateur` = 1,
`D_Gestion--Modifier_Assureur` = 1,
`D_Gestion--Modifier_Taches` = 1,
`D_Gestion--Modifier_Producteur` = 1,
`D_Gestion--Modifier_Compagnie-de-finance` = 1,
`D_Gestion--Model_Facture` = 1,
`D_Gestion--Model_Releve-de-compte` = 1,
`D_Gestion--Ajout_Token` = 1,
`D_Gestion--Modifier_Mot-de-passe` = 1,
`D_Gestion--Modifier_Droit-Utilisateur` = 1,
`D_Gestion--Modifier_Droit-Administrateur` = 1,
`D_Gestion--Modifier_Droit-Rapport` = 1,
`D_Gestion--Modifier_Type-De-Lien` = 1,
`D_Gestion--Fin-de-mois` = 1,
`D_Gestion--Modifier_Group-Rapport` = 1,
`D_Gestion--Update-Licence` = 1,
`D_Gestion--AdminExcel` = 1,
`D_Gestion--LogEmployer` = 1
WHERE `FKEmployer` = vFKEmployer AND FKModule = @vModule;
END"

        ' Commissions and CommissionsHistory each get Employers crossed with CommissionTypes, once
        ' with TypeUser 'Producteur' and once with 'User'. So 5 employers and 3 types give 15 rows
        ' per insert and 60 in all. CommissionPayableProducteurs and the two grouping tables are
        ' copied from their existing rows with DISTINCT over the new module's keys. Copies coming
        ' from several modules therefore collapse into one, and paid shares restart at 0.00.
        ' @vModule is a session variable, so the new key stays on the connection after the call.
        AddToDictio("SP_NewModuleInserted", r)

        ' This registers SP_V_InfoChequeGL under the same name as the definition above. It adds
        ' RetenuSupp: the sum of operations whose pay section is 'RetenuesEtDroits' and whose
        ' FKCodeSource is 0. The other columns match the earlier definition.
        r = New Routine()

        ' In this definition, as in the first, GH.FKGLTransaction holds a comma-separated list of
        ' transaction keys. FIND_IN_SET joins every operation of every listed transaction, so
        ' '12,15' brings in the operations of transactions 12 and 15. Each operation's account is
        ' its destination code, or its source code when the destination is 0, which is the reverse
        ' of the choice made in DetailsEmp.
        r.ChangeTab = False
        ' AE, RQAP and RRQ each add the amounts on the total account and subtract those on the
        ' employer-share account. For example, 50 on the AE total account and 30 on the AE
        ' employer account give AE 20. ImpotFed and ImpotProv only add their total accounts.
        r.RoutineType = e_RoutineType.StoredProc
        ' Retenu is the gross amount on the regular-pay and commission accounts minus the amount
        ' on the pay source code. Gross 1000 and net 750 give Retenu 250. MontantVacance also
        ' needs the pay type's DescFR to be 'Vacance'. An operation with no pay type compares as
        ' NULL there and adds 0.
        r.RoutineVariables = "(pWhere TEXT)"
        ' RetenuSupp reads SectionPaye through IFNULL, so an operation without a pay type adds 0.
        ' An amount of 40 on a 'RetenuesEtDroits' pay type counts when FKCodeSource is 0, and is
        ' skipped when FKCodeSource is 7.
        r.RoutineDefinition = "BEGIN 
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
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00'))AS ValeurCentFR , 
			  CONCAT(RPAD(TRIM(CONCAT( 
 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  
 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00')) AS ValeurCentEN, 
			  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ,  
			  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ,  
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%d-%m-%Y') AS DateDebutPayeJMA,  
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%Y-%m-%d') AS DateDebutPayeAMJ,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`, 
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2, 
			  FLOOR(GH.Amount) AS Chiffre,  
			  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, 
			  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN, 
			  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents, 
			  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant,  
			  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr, 
			  GH.`NoCheque`, 
			  GH.`OrderTo`, 
			  GH.`Amount`, 
			  GH.`Rue`, 
			  GH.`App`, 
			  GH.`Ville`, 
			  GH.`Province`, 
			  GH.`CodePostal`, 
  			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,0)) AS MontantBrut, 
			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet, 
			  SUM(IF(GCF.ComptePayeCommission = GC.PKGLCode, GO.Amount,0)) AS MontantCommission,
			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode AND GPTC.DescFR = 'Vacance', GO.Amount,0)) AS MontantVacance,
			  SUM(IF(IFNULL(GPTC.`SectionPaye`,'') = 'RetenuesEtDroits' AND GO.FKCodeSource = 0, GO.Amount,0)) AS RetenuSupp,
			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE, 
			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP, 
			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ, 
			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed, 
 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv, 
			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,			   
			  IFNULL(GT.`NombreHeure`,0) AS NombreHeure, 
			GROUP_CONCAT(DISTINCT CONCAT(REPLACE(REPLACE(IFNULL(GI.Numero,''),'@','#'),';',','),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture""; 
			   
	SET pRequete = ""FROM GLCheque AS GH 
			JOIN GLOperation AS GO 
			  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`) 
			JOIN GLTransaction AS GT 
			  ON GO.`FKGLTransaction` = GT.PKGLTransaction 
			JOIN GLCode AS GC 
			  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination) 
			JOIN GLConfiguration AS GCF 
			  ON GCF.FKGLGestion = GC.FKGLGestion
			LEFT JOIN GLConfigurationPayeTypeCompte AS GPTC
			  ON GPTC.PKGLConfigurationPayeTypeCompte = GO.FKGLConfigurationPayeTypeCompte
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil 
			  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil 
			  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho 
			  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent 
			  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000)) 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous  
			  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) 
           LEFT JOIN GLInvoice AS GI 
             ON GI.PKGLInvoice = GT.FKGLInvoice""; 
			   
	SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere);
                     
        PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
END"

        ' InfoFacture lists each distinct invoice as its number, then ' @ ', then Montant + TPS +
        ' TVQ, with items separated by ';'. In the number, '@' becomes '#' and ';' becomes ',',
        ' which keeps the two separators unambiguous. An invoice 'A;1' with 100, 5 and 9.98 gives
        ' 'A,1 @ 114.98', and a NULL in any of the three amounts gives '0.00'. RetenuSupp sits
        ' between MontantVacance and AE, so code that reads columns by position finds AE and the
        ' later columns shifted by one compared with the first definition.
        AddToDictio("SP_V_InfoChequeGL", r)


        ' This is one header row per employee. Its DateEffective is set 50 years back so it sorts
        ' above that employee's detail rows. The two display-date columns carry the employee's
        ' name, and the row is flagged bold.
        UpdateRapportTable.UpdateTable("DetailsEmp",
                                       "GO.FKPourEntity,
ADDDATE(NOW(),INTERVAL -50 YEAR) AS DateEffective,
TRIM(CONCAT(TRIM(IFNULL(GE.Prenom,'')),' ',TRIM(IFNULL(GE.Nom,'')))) AS DisplayDateFR,
TRIM(CONCAT(TRIM(IFNULL(GE.Prenom,'')),' ',TRIM(IFNULL(GE.Nom,'')))) AS DisplayDateEN,
NULL AS NoCheque,
NULL AS MontantBrut,
NULL AS MontantCommission,
NULL AS MontantRetenu,
NULL AS MontantRetenuSupp,
NULL AS MontantNet,
NULL AS MontantAE,
NULL AS MontantRRQ,
NULL AS MontantRQAP,
NULL AS MontantImpotFed,
NULL AS MontantImpotProv,
1 AS NeeToBeBold ", UpdateRapportCol.SelectColumns)

        ' The header part and the detail part are joined by UNION ALL, and both are filtered by
        ' {0}. In the subquery the GL code is the source, or the destination when the source is 0.
        ' Amounts on codes {4}, {6} and {8} change sign, and a NoReference starting with 'REV-'
        ' changes the sign again. For example, 20 on code {4} with 'REV-1' stays 20.
        UpdateRapportTable.UpdateTable("DetailsEmp",
                                       "GLOperation AS GO
JOIN GLTransaction AS GT 
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
JOIN GLEmployer AS GE
  ON GE.`PKGLEmployer` = GO.`FKPourEntity`
WHERE {0}
GROUP BY GO.`FKPourEntity`
UNION ALL
SELECT 
GO.FKPourEntity,
GO.DateEffective,
DateDlk(GO.DateEffective,0) AS DisplayDateFR,
DateDlk(GO.DateEffective,1) AS DisplayDateEN,
GO.NoCheque,
SUM(IF(GO.CodeGL = {1} OR IFNULL(GO.SectionPaye,'RetenuesEtDroits') <> 'RetenuesEtDroits' OR GO.CodeGL = {11}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission,
SUM(IF(GO.CodeGL = {1}, GO.Amount, IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.SectionPaye = 'RetenuesEtDroits', GO.Amount, 0)) AS MontantRetenuSupp,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
0 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction,
       GPTC.SectionPaye
FROM GLOperation
LEFT JOIN `GLConfigurationPayeTypeCompte` AS GPTC
  ON GPTC.PKGLConfigurationPayeTypeCompte = FKGLConfigurationPayeTypeCompte) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
WHERE {0}", UpdateRapportCol.Tables)


        ' The footer's DateEffective is one day after the latest operation, so it sorts after the
        ' detail rows. Unlike the detail rows, it also requires CodeGL to exist in GLCode.
        UpdateRapportTable.UpdateTable("DetailsEmp",
                                       "SELECT 
GO.FKPourEntity,
ADDDATE(MAX(GO.DateEffective),1) AS DateEffective,
'Total' AS DisplayDateFR,
'Total' AS DisplayDateEN,
'' AS NoCheque,
SUM(IF(GO.CodeGL = {1} OR IFNULL(GO.SectionPaye,'RetenuesEtDroits') <> 'RetenuesEtDroits' OR GO.CodeGL = {11}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission,
SUM(IF(GO.CodeGL = {1}, GO.Amount, IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.SectionPaye = 'RetenuesEtDroits', GO.Amount, 0)) AS MontantRetenuSupp,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
1 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction,
       GPTC.SectionPaye
FROM GLOperation
LEFT JOIN `GLConfigurationPayeTypeCompte` AS GPTC
  ON GPTC.PKGLConfigurationPayeTypeCompte = FKGLConfigurationPayeTypeCompte) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
JOIN GLCode AS GC
  ON GC.PKGLCode = GO.CodeGL
WHERE {0}", UpdateRapportCol.FooterSum)


        ' This routine reads only the Cheques table and keyed lookups, with no aggregate in its
        ' fields, so pWhere needs no GROUP BY.
        r = New Routine()

        r.ChangeTab = False
        r.RoutineType = e_RoutineType.StoredProc
        ' As in the GL version, pWhere is appended last after the FROM block. It can filter on the
        ' C, FC or S aliases, since all three are in scope.
        r.RoutineVariables = "(pWhere TEXT)"
        ' This builds the same amount in words as the GL cheque procedure, but from
        ' Cheques.Amount. Its dates use spaces instead of dashes. The branch address comes through
        ' the client's file, and when there is no branch each field is empty.
        r.RoutineDefinition = "BEGIN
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
                               TRIM(CONCAT(TRIM(IFNULL(C.Rue,'')),' ',TRIM(IFNULL(C.App,'')))) AS Rue, 
                               C.Ville,
                               C.Province,
                               C.CodePostal, 
                               C.NoCheque, 
                               C.NomClient,
                               C.Amount,
                               C.NoPolice,
                               C.FKFicheClient,
                               IFNULL(S.NomLongFR,'') AS NomSucc,
                               TRIM(CONCAT(TRIM(IFNULL(S.Rue,'')),' ',TRIM(IFNULL(S.App,'')))) AS RueSucc,
                               IFNULL(S.Ville,'') AS VilleSucc,
                               IFNULL(S.Province,'') AS ProvinceSucc,
                               IFNULL(S.CodePostal,'') AS CodePostalSucc,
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
                          ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(C.Amount,2),'.',-1)
                        LEFT JOIN FicheClient AS FC
                          ON FC.PKFicheClient = C.FKFicheClient
                        LEFT JOIN Succursales AS S
                          ON S.ID = FC.FKSucc"";

        SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere);
                    
        PREPARE stmt FROM @pRequete;

EXECUTE stmt;
END"

        ' DateAMJ gives two-digit year, month and day separated by spaces, and DateJMA gives them
        ' in the reverse order. LPAD turns a cents key of 5 into '05' before it is appended, so
        ' 0.05 ends the words with '05'. MontantChq is FORMAT(Amount,2) alone, so 1234.5 shows as
        ' '1,234.50'; Montant puts '$' before that text and MontantApr puts it after. Rue and
        ' RueSucc join street and apartment with one space and then trim, so an empty apartment
        ' leaves just the street.
        AddToDictio("SP_V_InfoCheque", r)
    End Sub
End Module
