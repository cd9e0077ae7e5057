Partial Public Module Changement_1_09

#Region "1.9.87"

    ''' <summary>
    ''' Builds two dynamic-query stored procedures, a summed operation history and a user-log
    ''' listing, and hands each to AddToDictio under its procedure name. Both take the same four
    ''' text parameters and run the same select-then-prepare logic.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_87()
        Dim Routine As New Routine
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        ' The four parameters are raw SQL fragments. A non-blank pChamps replaces the default
        ' select list. pWhere, pGroup and pOrder are appended verbatim in that order, so callers
        ' must write the WHERE, GROUP BY and ORDER BY keywords themselves. Pass '' rather than
        ' NULL: MySQL CONCAT returns NULL when any argument is NULL, and a NULL pChamps also fails
        ' the blank test, so PREPARE would receive no statement.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' Debit and Credit share one total. The premium part is 0 for TypePol 'D' with codes N, P,
        ' Q, R, X, A or DEP, and for ACP or PRE; otherwise it is
        ' SUM(MontantBrut)+SUM(MontantTaxe). SUM(Honoraire)+SUM(FDMontant) is then added. Debit
        ' shows the total when it is at least 0.00000001, and Credit shows its negation when it is
        ' at most -0.00000001. Both are NULL for a zero total, for DUP and for the excluded codes.
        ' Brut 100, taxe 9, hon 10, FD 0 gives Debit 119.00; brut -50, taxe -4.5 gives Credit
        ' 54.50.
        Routine.RoutineDefinition = "BEGIN 
" &
        "
" &
        "DECLARE pRequete TEXT; 
" &
        "DECLARE pChampsDefault TEXT; 
" &
        " 
" &
        "SET pChampsDefault = ""  " & _
        "
" & _
        "`O`.`PkOperation`         AS `PkOperation`, 
" & _
        "`O`.`FKClient`            AS `FKClient`, 
" & _
        "`O`.`Reference`           AS `Reference`, 
" & _
        "SUM(`O`.`MontantBrut`)    AS `MontantBrut`, 
" & _
        "SUM(`O`.`MontantTaxe`)    AS `MontantTaxe`, 
" & _
        "`O`.`NumOperation`        AS `NumOperation`, 
" & _
        "`O`.`RenversementNumOper` AS `RenversementNumOper`, 
" & _
        "`O`.`Renverse`            AS `Renverse`, 
" & _
        "`O`.`Code`                AS `Code`, 
" & _
        "`O`.`SousCode`            AS `SousCode`, 
" & _
        "`O`.`FKSuccursale`        AS `Succursale`, 
" & _
        "`O`.`FKModule`            AS `Module`, 
" & _
        "`O`.`RaisonCode`          AS `RaisonCode`,
" & _
        "GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, 
" & _
        "`LCS`.`DescFR`            AS `DescFR`, 
" & _
        "`LCS`.`DescEN`            AS `DescEN`, 
" & _
        "CAST(`O`.`DateEff` AS DATE) AS `DateEff`, 
" & _
        "`O`.`NoFacture`           AS `Fact/Ojc`, 
" & _
        "CAST(`O`.`DateOp` AS DATE) AS `DateOp`, 
" & _
        "`O`.`NoIARD`              AS `Police`, 
" & _
        "`O`.`FkPolice`            AS `Num`, 
" & _
        "CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, 
" & _
        "CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, 
" & _
        "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, 
" & _
        "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, 
" & _
        "SUM(`O`.`NonTaxable`)     AS `NonTaxable`, 
" & _
        "SUM(`O`.`Honoraire`)      AS `Honoraire`, 
" & _
        "SUM(`O`.`FDMontant`)      AS `FDMontant`, 
" & _
        "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, 
" & _
        "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`,
" & _
        "`O`.`TypePol`             AS `TypePol`, 
" & _
        "E.CodeUtil  AS E_Code,
" & _
        "CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom,
" & _
        "P.CodeUtil  AS P_Code,
" & _
        "CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom,
" & _
        "IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; 

SET pRequete = "" 
FROM `Operation` `O` 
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
  ON P.PKEmployer = O.PkProducteur"";

 IF TRIM(pChamps) = """" THEN 
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 ELSE 
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 END IF;                     
 
 PREPARE stmt FROM @pRequete; 
 EXECUTE stmt; 
 END"
        ' Registered as SP_V_HistoriqueSomme. TransactionFR/EN left-pads NumOperation to four
        ' characters, so 7 becomes '0007' followed by a space and the description; LPAD also cuts
        ' longer values, so 12345 gives '1234'. The '#' column holds '#' when either FkDownload or
        ' FKFinancementTransfertDetails is set, and '' otherwise.
        AddToDictio("SP_V_HistoriqueSomme", Routine)

        ' A fresh instance for the log procedure, so that nothing set on the history procedure
        ' carries into it.
        Routine = New Routine
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        ' Same four SQL-fragment parameters and the same blank-pChamps rule as the history
        ' procedure.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' Employers is inner-joined, so log rows whose FKUser matches no employer are left out.
        ' LogType is left-joined, so an unknown type only leaves DescFR and DescEN NULL.
        ' Description has carriage returns turned into spaces and line feeds into ' | ', so a CR
        ' LF pair between 'a' and 'b' yields 'a  | b' on one line. Heure is the time part of
        ' TimeLog as text.
        Routine.RoutineDefinition = "BEGIN
    
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
		
	SET pChampsDefault = ""
		`LogUsers`.`TimeLog`     AS `Time`,
		CAST(TIME(`LogUsers`.`TimeLog`) as char(20))    AS `Heure`,
		`Employers`.`PKEmployer` AS `FKEmployer`,
		CONCAT(`Employers`.`Prenom`,_utf8' ',`Employers`.`Nom`) AS `Nom`,
		`LogUsers`.`FKFiche`     AS `FKFiche`,
		`LogUsers`.`FKPolice`    AS `FKPolice`,
		`LogType`.`DescFR`       AS `DescFR`,
		`LogType`.`DescEN`       AS `DescEN`,
		REPLACE(REPLACE(`LogUsers`.`Description`,CHAR(13),' '),CHAR(10),' | ') AS `Description`"";
	
	
	SET pRequete = "" FROM ((`LogUsers`
		JOIN `Employers`
			ON ((`LogUsers`.`FKUser` = `Employers`.`PKEmployer`)))
		LEFT JOIN `LogType`
			ON ((`LogUsers`.`FKType` = `LogType`.`PKLogType`)))"";
	
	
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
	END IF;
          
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
	  
	  
    END"
        ' Registered as SP_V_LogDetails. The FROM clause uses no aliases, so a caller-supplied
        ' pChamps or pWhere refers to LogUsers, Employers and LogType by their table names.
        AddToDictio("SP_V_LogDetails", Routine)
    End Sub
#End Region
#Region "1_9_92"

    ''' <summary>
    ''' Entry point for step 1.9.92, which has a single change routine.
    ''' </summary>
    Private Sub Changements_1_9_92()
        ChangementZenmelia_1_9_92()
    End Sub
    ''' <summary>
    ''' Replaces the FKSuccursale (or FKGLSuccursale) column of the GL tables with FKGLGestion, then
    ''' creates GLGestion and a trigger that seeds accounts for each new GLGestion row. The trigger
    ''' comes last because its inserts write GLCode.FKGLGestion, a column that exists only after the
    ''' GLCode change above has run.
    ''' </summary>
    Private Sub ChangementZenmelia_1_9_92()


        ' Each AddColumnToTable call names the table and column concerned, together with the full
        ' ALTER text. The new column name contains '--', so it must stay backquoted in any SQL
        ' that uses it.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--GLSeperation", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--GLSeperation` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--EtatCivil`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Employers", "FKLstAccesGL", "ALTER TABLE `Employers` ADD COLUMN `FKLstAccesGL` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `VellatixPassword`;", True, "DATABASE()")
        ' The drop of FKSuccursale and the add of FKGLGestion sit in one ALTER statement, so the
        ' old column disappears in the same step in which the new one appears.
        G_DBConnection.AddColumnToTable("GLCode", "FKGLGestion", "ALTER TABLE `GLCode` DROP COLUMN `FKSuccursale`, ADD COLUMN `FKGLGestion` INT(11) NULL AFTER `PKGLCode`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("GLConfiguration", "FKGLGestion", "ALTER TABLE `GLConfiguration` DROP COLUMN `FKSuccursale`, ADD COLUMN `FKGLGestion` INT(11) NULL AFTER `PKGLConfiguration`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("GLConfigurationPaye", "FKGLGestion", "ALTER TABLE `GLConfigurationPaye` DROP COLUMN `FKSuccursale`, ADD COLUMN `FKGLGestion` INT(11) NULL AFTER `PKConfigurationPaye`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("GLFournisseurClient", "FKGLGestion", "ALTER TABLE `GLFournisseurClient` ADD COLUMN `FKGLGestion` INT(11) NULL AFTER `PKGLFournisseurClient`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("GLInvoice", "FKGLGestion", "ALTER TABLE `GLInvoice` ADD COLUMN `FKGLGestion` INT(11) NULL AFTER `PKGLInvoice`;", True, "DATABASE()")
        ' GLTransaction differs from the other tables: it drops FKGLSuccursale rather than
        ' FKSuccursale, and places FKGLGestion after Remarque rather than after its key.
        G_DBConnection.AddColumnToTable("GLTransaction", "FKGLGestion", "ALTER TABLE `GLTransaction` DROP COLUMN `FKGLSuccursale`, ADD COLUMN `FKGLGestion` INT(11) NULL AFTER `Remarque`;", True, "DATABASE()")


        ' With AUTO_INCREMENT=4, a newly created table gives its first inserted row PKGLGestion 4
        ' unless a key is supplied. Active defaults to 1, so new rows start active.
        G_DBConnection.CreateTableWhitSql("GLGestion", "CREATE TABLE `GLGestion` (" &
"`PKGLGestion` int(11) NOT NULL AUTO_INCREMENT," &
"`NomFR` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL," &
"`NomEN` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL," &
"`AssociationSucc` varchar(100) COLLATE utf8_unicode_ci DEFAULT NULL," &
"`DateFiscalDebut` date DEFAULT NULL," &
"`DateFiscalFin` date DEFAULT NULL," &
"`Active` tinyint(1) DEFAULT '1'," &
"PRIMARY KEY (`PKGLGestion`)" &
") ENGINE=InnoDB AUTO_INCREMENT=4 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' After each GLGestion insert, the trigger adds five top-level GLCode rows tied to
        ' new.PKGLGestion: codes 1000, 2000, 3000, 4000 and 5000. All are at DeepLevel 1 and
        ' active, with IsDebit 1 only for 1000 and 5000. A GLGestion row created with key 4
        ' therefore starts with five accounts whose FKGLGestion is 4.
        G_DBConnection.GenerateTrigger("GLGestion", "GLGestion_AfterInsert", "AFTER INSERT", "BEGIN 
INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'1000','ACTIF','','1','0','0','0','0','1',' ','0','1','1');
INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'2000','PASSIF','','0','0','0','0','0','1','','0','1','1');
INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'3000','AVOIR DES PROPRIÉTAIRES','','0','0','0','0','0','1','','0','1','1');
INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'4000','PRODUIT (ou Revenus)','','0','0','0','0','0','1','','0','1','1');
INSERT INTO `GLCode` (`FKGLGestion`, `Code`, `Name`, `Note`, `IsDebit`, `IsBankAccount`, `FKCode`, `SousTotalDe`, `SousTotalA`, `DeepLevel`, `DeepPrequel`, `IncludeInSousTotal`, `FKTypeCode`, `Active`) VALUES(new.PKGLGestion,'5000','CHARGE (ou Dépenses)','','1','0','0','0','0','1','','0','1','1');
END", False)

    End Sub
#End Region

#Region "1_9_94"
    ''' <summary>
    ''' Step 1.9.94 runs its two changes in order: the Rapports column first, then the FooterSum
    ''' rewrite.
    ''' </summary>
    Private Sub Changements_1_9_94()
        changementZenmelia_1_9_94()
        changementIxmelix_1_9_94()
    End Sub

    Private Sub changementZenmelia_1_9_94()
        ' Adds ChampGLGestionName to Rapports, placed after TypeRapport.
        G_DBConnection.AddColumnToTable("Rapports", "ChampGLGestionName", "ALTER TABLE `Rapports` ADD COLUMN `ChampGLGestionName` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `TypeRapport`;", True, "DATABASE()")

    End Sub


    Private Sub changementIxmelix_1_9_94()
        ' The NOT LIKE '%FKFicheClient%' test makes this rewrite apply once: afterwards FooterSum
        ' contains that alias, so later runs match no row. Inside the SQL literal each doubled
        ' quote is an escaped quote, so '''' is stored as '' (an empty string), giving blank
        ' placeholders for text columns and sums for amounts. Payable adds fees, tax only when
        ' Ci.Tax is 'Assureur', and brut, then subtracts commission. Fees 5, tax 9, brut 100 and
        ' commission 12 give 102, or 93 when Tax is anything else.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `Rapports` SET `FooterSum` = ''''' AS FKFicheClient,
'''' AS Cli_NomComplet,
'''' AS Cli_NomCompletInvert,
'''' AS NoPolice,
'''' AS Cl_DescCourtFR,
'''' AS Cl_DescCourtEN,
'''' AS G_DescCourtFR,
'''' AS G_DescCourtEN,
'''' AS LCSC_GroupeDescFR,
'''' AS LCSC_GroupeDescEN,
'''' AS DateEff,
SUM(VMTF.MtFDCie) AS FraisDivers,
SUM(IF(Ci.`Tax` = ''Assureur'',`MontantTaxe`,0)) AS TPA,
SUM(`MontantBrut`) AS MontantBrut,
SUM(IF(Ci.`Tax`=''Assureur'', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal,
'''' AS TauxComiComp,
SUM(`MontantComiComp`) AS MontantComiComp,
SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = ''Assureur'',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable,
'''' AS NomCourtFR,
'''' AS NomCourtEN
' WHERE `Ident` = 'Payable_Ass'  AND FooterSum NOT LIKE '%FKFicheClient%';")

    End Sub
#End Region

#Region "1_9_98"
    ''' <summary>
    ''' Step 1.9.98 only replaces the SP_NewUserInserted procedure.
    ''' </summary>
    Private Sub Changements_1_9_98()
        ChangementStoredProc_1_9_98()
    End Sub
    ''' <summary>
    ''' Defines the procedure that resets one employer's rights and commission rows for one cabinet.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_98()
        Dim Routine As Routine

        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        ' vFKCabinet selects the branch/module pairs from V_P_ListcabinetSuccModule. vFKEmployer
        ' is the employer being reset, and vNom is stored as Nom in DroitProducteurs.
        Routine.RoutineVariables = "(vFKCabinet INT,vFKEmployer INT,vNom VARCHAR(200))"

        ' The procedure first deletes the employer's rows in the commission and rights tables,
        ' then re-inserts defaults, so rerunning it for the same employer does not pile up
        ' duplicates. The commission tables get one row per branch/module pair times each
        ' CommissionTypes row, because that INNER JOIN has no ON condition. For example, 2 pairs
        ' and 3 types give 6 rows, written once as 'Producteur' and once as 'User', all at rate 0.
        ' DroitRapportModule is not cleared, so its insert adds only the reports the employer
        ' lacks, via the LEFT JOIN ... IS NULL test.
        Routine.RoutineDefinition = "BEGIN
DELETE FROM `Commissions` WHERE FKEmployer = vFKEmployer;
DELETE FROM `CommissionsHistory` WHERE FKEmployer = vFKEmployer;
DELETE FROM `CommissionPayableProducteurs` WHERE FKProducteur = vFKEmployer;
DELETE FROM `DroitAdministrateurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitProducteurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitRapport` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitUtilisateurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitProducteursRegroupement` WHERE `FkEnfant` = vFKEmployer;
INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'Producteur' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'Producteur' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'User' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'User' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionPayableProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`, `TypeProd`, `FKTypeCommission`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,vFKEmployer,100,'Producteur', 1, CT.PKTypeCommission FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionPayableProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`, `TypeProd`, `FKTypeCommission`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,vFKEmployer,100,'User', 1, CT.PKTypeCommission FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitAdministrateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
SET @vCode = (SELECT `CodeUtil` FROM Employers WHERE PKEmployer = vFKEmployer);
INSERT INTO `DroitProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKTypeProduction`,`Nom`,`Code`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,1,vNom,@vCode  FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitRapport` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitUtilisateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitProducteursRegroupement` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) (SELECT vFKCabinet,0,0,FKemployer,vFKEmployer,0  FROM (SELECT DISTINCT(`FKEmployer`) FROM `DroitProducteurs` DP WHERE DP.FKEmployer < 0 AND DP.FKCabinet = vFKCabinet ) AS FKemployer);
INSERT INTO `DroitProducteursRegroupementHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) (SELECT vFKCabinet,0,0,FKemployer,vFKEmployer,0  FROM (SELECT DISTINCT(`FKEmployer`) FROM `DroitProducteurs` DP WHERE DP.FKEmployer < 0 AND DP.FKCabinet = vFKCabinet ) AS FKemployer);
INSERT INTO `DroitRapportModule` (`FKRapport`,`FKEmployer`) (SELECT R.PKRapport, vFKEmployer FROM Rapports AS R LEFT JOIN DroitRapportModule AS DRM ON DRM.FKRapport = R.PKRapport AND DRM.FKEmployer = vFKEmployer WHERE DRM.FKRapport IS NULL);
END"

        ' Registered under SP_NewUserInserted. In the body, CommissionPayableProducteurs rows name
        ' the employer as both producer and payee, with PartPaye 100. DroitProducteurs takes Code
        ' from the employer's CodeUtil through @vCode. The grouping tables link the employer as an
        ' inactive child (Actif 0, branch and module 0) under each negative FKEmployer already
        ' listed in DroitProducteurs for the cabinet.
        dictioRoutine.Add("SP_NewUserInserted", Routine)

    End Sub

#End Region

#Region "1_9_102"
    ''' <summary>
    ''' Step 1.9.102 runs the report and operation changes before the SMTP column change.
    ''' </summary>
    Private Sub Changements_1_9_102()
        ChangementZenmelia_1_9_102()
        ChangementIxmelix_1_9_102()
    End Sub
    Private Sub ChangementZenmelia_1_9_102()
        ' UI is redefined as a NOT NULL SET holding exactly this member list. Any member left out
        ' of a later redefinition would no longer be accepted, so such a change must repeat every
        ' member.
        G_DBConnection.AlterColumnToTable("Rapports", "UI", "SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode')", "ALTER TABLE `Rapports` CHANGE `UI` `UI` SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL  COMMENT 'les element UI de selection a voir, si aucun n\'est selectionner le UI ne saffichera pas';", False)
        ' For operations with FKCodeSousCode 238 or 51, NumOperation is matched against another
        ' operation's PkOperation and replaced by that operation's own NumOperation. If O points
        ' to operation 500, whose NumOperation is 480, O gets 480. Rows already equal to their
        ' target are excluded by the <> test.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O JOIN Operation AS O2 ON O2.`PkOperation` = O.`NumOperation` SET O.`NumOperation` = O2.`NumOperation` WHERE O.FKCodeSousCode IN (238,51) AND O.`NumOperation` <> O2.`NumOperation`;")
    End Sub
    Private Sub ChangementIxmelix_1_9_102()
        ' SmtpEmail is added as NULL, and the two updates below rely on this to fill only rows
        ' that were never set.
        G_DBConnection.AddColumnToTable("Cabinets", "SmtpEmail", "ALTER TABLE `Cabinets` ADD COLUMN `SmtpEmail` VARCHAR(200) NULL COMMENT 'Serveur SMTP pour l\'envoie de courriel' AFTER `MAJDateFacade`;", True, "DATABASE()")
        ' When the configured CurrentIP equals this value, cabinets with no SmtpEmail get a fixed
        ' host. Rows that already have a value are left alone.
        If g_Settings("CurrentIP") = "192.168.200.75" Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Cabinets SET SmtpEmail='smtp.netrevolution.com' WHERE isnull(SmtpEmail);")
        End If
        ' Same rule for a second CurrentIP value with a different host. The two literals differ,
        ' so at most one branch matches.
        If g_Settings("CurrentIP") = "192.168.111.120" Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Cabinets SET SmtpEmail='relais.videotron.ca' WHERE isnull(SmtpEmail);")
        End If
    End Sub
#End Region

#Region "1_9_109"
    ''' <summary>
    ''' Step 1.9.109 has a single change routine.
    ''' </summary>
    Private Sub Changements_1_9_109()
        ChangementZenmelia_1_9_109()
    End Sub

    ''' <summary>
    ''' Rewrites the 'nsf' report columns only when FooterSum does not yet mention MontantCheque, so
    ''' a rerun leaves them alone. It then adds ReleveDeCompteSalutation to Succursales.
    ''' </summary>
    Private Sub ChangementZenmelia_1_9_109()

        If Not G_DBConnection.GetDataScalar("SELECT FooterSum FROM Rapports WHERE Ident = 'nsf';").ToString.Contains("MontantCheque") Then
            ' Keys are Rapports column names, and both are written by the single Update call
            ' below.
            Dim dic As New Dictionary(Of String, String)
            ' NSF 2 rows supply the amounts; NSF 3 rows supply the dates and FD_NSF. An NSF 2 row
            ' with brut 100, tax 9, FDMontant 5 and honoraire 10 gives MontantCheque 124, Montant
            ' 109 and Hon 10, while FD is FDMontant plus FDMontantTaxe.
            dic.Add("SelectColumns", "O.FKClient, 
TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Nom,
TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS NomInvert, 
CAST(GROUP_CONCAT(DISTINCT O.NoIARD ) AS CHAR) AS NoIARD, 
CAST(GROUP_CONCAT(DISTINCT O.FkPolice) AS CHAR) AS NumPol, 
O.NumOperation, 
CAST(GROUP_CONCAT((IF(O.NSF =3, O.DateEff, NULL))) AS DATE)AS DateCheq, 
CAST(GROUP_CONCAT((IF(O.NSF =3 ,O.DateEff, NULL))) AS DATE)AS DateEff, 
CAST(GROUP_CONCAT((IF(O.NSF =3, O.DateOp, NULL))) AS DATE)AS DateNSF, 
SUM(IF(O.NSF = 2, O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Honoraire, 0))AS MontantCheque, 
SUM(IF(O.NSF = 2, O.MontantBrut + O.MontantTaxe, 0))AS Montant, 
SUM(IF(O.NSF = 2, IFNULL(O.Honoraire,0), 0))AS Hon, 
SUM(IF(O.NSF = 2, O.FDMontant + O.FDMontantTaxe, 0)) AS FD, 
SUM(IF(O.NSF = 3, O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0), 0)) + SUM(IF(O.NSF =3, O.FDMontant + O.FDMontantTaxe, 0)) AS FD_NSF,
Ci.NomCourtFR AS CI_NomAssureurFR, 
Ci.NomCourtEN AS CI_NomAssureurEN ")
            ' FooterSum repeats the same sums with '' in place of each descriptive column, so the
            ' totals line keeps the names and order of SelectColumns.
            dic.Add("FooterSum", "'' AS FKClient, 
'' AS Nom,
'' AS NomInvert, 
'' AS NoIARD, 
'' AS NumPol, 
'' AS NumOperation, 
'' AS DateCheq, 
'' AS DateEff, 
'' AS DateNSF, 
SUM(IF(O.NSF = 2, O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Honoraire, 0))AS MontantCheque, 
SUM(IF(O.NSF = 2, O.MontantBrut+MontantTaxe, 0))AS Montant, 
SUM(IF(O.NSF = 2, IFNULL(O.Honoraire,0), 0))AS Hon, 
SUM(IF(O.NSF = 2, O.FDMontant + O.FDMontantTaxe, 0)) AS FD, 
SUM(IF(O.NSF = 3, O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0), 0)) + SUM(IF(O.NSF =3, O.FDMontant + O.FDMontantTaxe, 0))AS FD_NSF, 
'' AS CI_NomAssureurFR,
'' AS CI_NomAssureurEN")
            ' Writes both keys to the Rapports row whose Ident is 'nsf'.
            G_DBConnection.Update("Rapports", dic, "Ident = 'nsf'", False)
        End If

        ' Adds ReleveDeCompteSalutation to Succursales with default 0, after NoteReleverCompteEN.
        G_DBConnection.AddColumnToTable("Succursales", "ReleveDeCompteSalutation", "ALTER TABLE `Succursales` ADD COLUMN `ReleveDeCompteSalutation` TINYINT(1) DEFAULT 0 NULL AFTER `NoteReleverCompteEN`;", True, "DATABASE()")

    End Sub
#End Region

#Region "1_9_112"
    ''' <summary>
    ''' Step 1.9.112 has a single change routine.
    ''' </summary>
    Private Sub Changements_1_9_112()
        ChangementIxmelix_1_9_112()
    End Sub

    Private Sub ChangementIxmelix_1_9_112()
        ' Adds a nullable DATETIME Ordre column to FilesSansPapier, after Created.
        G_DBConnection.AddColumnToTable("FilesSansPapier", "Ordre", "ALTER TABLE `FilesSansPapier` ADD COLUMN `Ordre` DATETIME NULL AFTER `Created`;", True, "DATABASE()")
    End Sub
#End Region

#Region "1_9_113"
    ''' <summary>
    ''' Step 1.9.113 runs its first change routine and then the stored-procedure routine, in that
    ''' order.
    ''' </summary>
    Private Sub Changements_1_9_113()
        ChangementMaxime_1_9_113()
        ChangementStoredProc_1_9_113()
    End Sub


#End Region

End Module
