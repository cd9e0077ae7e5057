' Applies one schema upgrade step to the MySQL database. It adds a user rights column, defines a
' summary stored procedure over Operation, creates the invoice print request tables and a report
' on them, and reworks the B2B2C table. For B2B2C, the insert trigger is rebuilt only when no
' BEFORE trigger sets Channel, the indexes are pruned to a fixed set, and Channel is backfilled on
' existing rows by the same dot rule the trigger applies to new rows. The steps run in a fixed
' order, and the report definition relies on the FacturePrint tables created just before it.
Imports System.Windows.Forms
Imports System.Math
Imports System.Text.RegularExpressions

Partial Module Changement_1_17

    Private Sub ChangementZenmelia_1_17_40()
        ' Existing rows of DroitUtilisateurs get 0 in the new D_Rapport_LatePaiment column through
        ' the DEFAULT clause.
        mEvroren.G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Rapport_LatePaiment", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Rapport_LatePaiment` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' The Routine object gathers the procedure's kind, parameter list and body, which are
        ' handed together to AddToDictio under the name SP_V_HistoriqueSomme.
        Dim RoutineFact As mEvroren.Routine
        RoutineFact = New mEvroren.Routine
        RoutineFact.ChangeTab = False
        RoutineFact.RoutineType = e_RoutineType.StoredProc
        ' The four TEXT parameters are spliced into dynamic SQL. If any of them is NULL, MySQL's
        ' CONCAT yields NULL and PREPARE gets no statement, so an empty string must be passed
        ' instead of NULL.
        RoutineFact.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' Factures is grouped per client, policy and invoice, so the LEFT JOIN adds at most one
        ' row per operation and the summed amounts are not multiplied. pWhere, pGroup and pOrder
        ' are concatenated as given, so each must carry its own keyword or be empty. A blank
        ' pChamps selects the default column list. The net amount is gross plus tax, plus fees not
        ' paid by the company, plus FDMontant. A net of at least 1e-8 goes to Debit, and a net of
        ' at most -1e-8 goes to Credit with the sign flipped. For example, 150 gives Debit 150.00,
        ' and -40 gives Credit 40.00. A near-zero net, the codes DUP, ACP and PRE, or TypePol 'D'
        ' with codes N, P, Q, R, X, A or DEP, leave both Debit and Credit NULL.
        RoutineFact.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;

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
	SUM(IF(IFNULL(O.HonPayedByCie,TRUE),O.Honoraire,0)) AS HonoraireCie,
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

 IF TRIM(pChamps) = """" THEN
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 ELSE
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 END IF;

 PREPARE stmt FROM @pRequete;
 EXECUTE stmt;
END"
        ' PREPARE accepts only a literal or a user variable, which is why the body builds
        ' @pRequete rather than reusing the local pRequete. TempFactureUnique is dropped and
        ' refilled on every call, so each call sees current Factures rows.
        AddToDictio("SP_V_HistoriqueSomme", RoutineFact)

        ' Each FacturePrint row records one print request: the client, employee, print type,
        ' invoice number and form name. Completed starts at 0, and UpdateDate takes the insert
        ' time when none is given.
        mEvroren.G_DBConnection.CreateTableWhitSql("FacturePrint", "CREATE TABLE `FacturePrint` (
  `PKFacturePrint` INT (11) NOT NULL AUTO_INCREMENT,
  `FKFicheClient` INT (11) NULL,
  `FKEmployer` INT (11),
  `FKFacturePrintType` SMALLINT (4),
  `NoFacture` VARCHAR (64) CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  `NomForm` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  `Completed` TINYINT (1) DEFAULT 0 NULL,
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKFacturePrint`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;", "0", "DATABASE()")

        ' The type codes 0 to 4 are inserted in the same SQL batch as the CREATE. The report below
        ' inner-joins FacturePrint on these codes, so a request whose FKFacturePrintType has no
        ' row here does not appear in it.
        mEvroren.G_DBConnection.CreateTableWhitSql("FacturePrintType", "CREATE TABLE `FacturePrintType` (
  `PKFacturePrintType` SMALLINT (4) NOT NULL,
  `NomFR` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci,
  `NomEN` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKFacturePrintType`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO FacturePrintType(PKFacturePrintType,NomFR, NomEN)
VALUES (2,'PDF','PDF'), (1,'Impression','Print'), (3,'Courriel','Email'), (0,'Pas imprimé','Not printed'), (4,'Texto','SMS');", "0", "DATABASE()")

        ' A BEFORE trigger on B2B2C whose body contains "SET new.Channel" means the newer trigger
        ' is already installed, and the drop and re-create are skipped.
        If G_DBConnection.GetDataTable("SHOW TRIGGERS WHERE `Table` = 'B2B2C' AND Timing = 'BEFORE' AND Statement LIKE '%SET new.Channel%';", False).Rows.Count = 0 Then
            ' The old trigger is removed first because a trigger name must be unique within its
            ' schema.
            G_DBConnection.ExecuteNonQueryDistant("DROP TRIGGER B2B2C_BeforeInsert")
            ' The trigger overwrites FKFournisseurTel with the value in Licences and replaces a
            ' blank UniqueID with UNIX_TIMESTAMP(). For provider 3, an ID with exactly two dots
            ' keeps the part before its last dot. For example, "1700.5.12" reverses to
            ' "21.5.0071", whose first dot is at 3, so Channel is the first 9-3=6 characters,
            ' "1700.5". Any other dot count copies UniqueID into Channel.
            G_DBConnection.GenerateTrigger("B2B2C", "B2B2C_BeforeInsert", "BEFORE INSERT", "BEGIN	SET @Fournisseur = (SELECT FKFournisseurTel FROM Licences);	SET new.FKFournisseurTel = @Fournisseur;	IF (TRIM(IFNULL(new.UniqueID,'')) = '') THEN		SET new.UniqueID = UNIX_TIMESTAMP();	END IF;	IF new.FKFournisseurTel = 3 THEN		IF (LENGTH(new.UniqueID) - LENGTH(REPLACE(new.UniqueID,'.',''))) = 2 THEN			SET new.Channel = SUBSTRING(new.UniqueID,1,LENGTH(new.UniqueID) - INSTR(REVERSE(new.UniqueID),'.'));		ELSE			SET new.Channel = new.UniqueID;		END IF;	END IF;    END;", True)
        End If

        ' The Tables clause uses inner JOINs, so a request is listed only when its type, employee,
        ' client and a Textes row with NomControl 'MeText' for its form all exist. The date field
        ' given is FP.UpdateDate, and the user field is FP.FKEmployer.
        G_DBConnection.addRapport("FactureImpression", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)
values('0','FactureImpression','Liste de demande d\'impression de facture','List of asked receipt print','Liste de demande d\'impression de facture','List of asked receipt print','DateAsked,Completed,NomFR,NomEN,NomEmployer,NomForm,Francais,Anglais','DateAsked,Completed,NomFR,NomEN,NomEmployer,NomForm,Francais,Anglais','FP.`UpdateDate` AS DateAsked,\r\nFP.`Completed`,\r\nFPT.`NomFR`,\r\nFPT.`NomEN`,\r\nTRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')), \' \', TRIM(IFNULL(E.`Nom`,\'\')))) AS NomEmployer,\r\nFP.NomForm,\r\nT.Francais,\r\nT.Anglais','FacturePrint AS FP\r\nJOIN FacturePrintType AS FPT\r\n  ON FPT.`PKFacturePrintType` = FP.`FKFacturePrintType`\r\nJOIN Employers AS E\r\n  ON E.`PKEmployer` = FP.`FKEmployer`\r\nJOIN FicheClient AS FC\r\n  ON FC.PKFicheClient = FP.FKFicheClient\r\nJOIN EvrorenPublic.Textes AS T\r\n  ON T.NomForm = FP.NomForm\r\n  AND NomControl = \'MeText\'',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEch,User','ChampDateEchName','Evroren',NULL,'FC.PKFicheClient','FC.FKModule',NULL,'FP.UpdateDate',NULL,NULL,NULL,'FP.FKEmployer',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-11-04 15:16:26');")

        'CREATION DE NOUVEAU INDEX de la table B2B2C
        Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable("SHOW INDEX FROM `B2B2C`;", False)
        Dim lstKeyName As List(Of String)
        Dim strKeyName As String
        Dim lstIndex As New List(Of String)
        ' These are the index names to keep on B2B2C; every other index is dropped below.
        lstIndex.Add("PRIMARY")
        lstIndex.Add("UniqueID")
        lstIndex.Add("FKFournisseurTel")
        lstIndex.Add("UpdateDate")
        ' lstKeyName refers to the same list object as lstIndex, so removals in the loop shrink
        ' both. After the loop it holds only the wanted names that were not found.
        lstKeyName = lstIndex
        For Each row As DataRow In dt.Rows
            ' SHOW INDEX returns one row per indexed column, so keeping only Seq_in_index 1 visits
            ' each index once.
            If CInt(row.Item("Seq_in_index")) <> 1 Then Continue For
            strKeyName = row.Item("Key_name")
            ' A wanted name that already exists is kept and crossed off, whatever columns its
            ' index covers.
            If lstKeyName.Contains(strKeyName) Then
                lstKeyName.Remove(strKeyName)
                Continue For
            End If
            ' Any index whose name is not in the keep list is dropped.
            G_DBConnection.ExecuteNonQueryDistant(String.Format("ALTER TABLE  `B2B2C` DROP INDEX  `{0}`", strKeyName))
        Next
        For Each col As String In lstKeyName
            ' PRIMARY is left alone even when it is missing. Each other missing name is passed as
            ' both the second and third arguments of AddIndexToTable.
            If col <> "PRIMARY" Then G_DBConnection.AddIndexToTable("B2B2C", col, col)
        Next

        ' This backfills existing provider 3 rows by the trigger's two-dot rule. For example,
        ' UniqueID "88.3.7" gives LENGTH 6, and INSTR on "7.3.88" finds the dot at 2, so Channel
        ' becomes the first 4 characters, "88.3". The last condition skips rows that already hold
        ' this value.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE B2B2C
SET `Channel` = SUBSTRING(UniqueID,1,LENGTH(UniqueID) - INSTR(REVERSE(UniqueID),'.'))
WHERE FKFournisseurTel = 3
  AND LENGTH(UniqueID) - LENGTH(REPLACE(UniqueID,'.','')) = 2
  AND `Channel` <> SUBSTRING(UniqueID,1,LENGTH(UniqueID) - INSTR(REVERSE(UniqueID),'.'));")

        ' Only IDs with exactly one dot are copied here. IDs with no dot or with three or more
        ' dots are left unchanged, although the trigger copies UniqueID for them on insert.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE B2B2C
SET `Channel` = UniqueID
WHERE FKFournisseurTel = 3
  AND LENGTH(UniqueID) - LENGTH(REPLACE(UniqueID,'.','')) = 1
  AND `Channel` <> UniqueID;")

    End Sub

End Module
