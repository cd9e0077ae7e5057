Partial Module Changement_1_18

    ''' <summary>
    ''' Applies one batch of database changes in a fixed order: column changes, stored procedures
    ''' handed to AddToDictio, one-off data corrections, reference rows, and report text passed to
    ''' UpdateRapportTable.UpdateTable. Several steps run only after a count query shows the work is
    ''' still needed, so a second run skips those inserts and updates. Operation.Tax is added before
    ''' the report texts that read O.Tax. The LstCodeSousCodes row for code J is inserted before the
    ''' Taxe_Ajust filters that select code J.
    ''' </summary>
    Private Sub ChangementMaxime_1_18_50()

        ' Passes AlterColumnToTable the table, the column, the target type TIMESTAMP and the full
        ' ALTER statement. The CHANGE clause keeps the column name Date and redefines it as a
        ' non-null TIMESTAMP whose default is CURRENT_TIMESTAMP. A FicheClientOpenLog row inserted
        ' without a Date value therefore gets the server's current time.
        G_DBConnection.AlterColumnToTable("FicheClientOpenLog", "Date", "TIMESTAMP", "ALTER TABLE `FicheClientOpenLog` CHANGE `Date` `Date` TIMESTAMP DEFAULT CURRENT_TIMESTAMP NOT NULL;", False)

        ' One variable serves the four stored procedures below. It is pointed at a new Routine
        ' object before each set of property assignments, so setting the next procedure's
        ' properties never touches the object already given to AddToDictio.
        Dim r_Routine As Routine

        ' New Routine for SP_V_ListEmplacementGestionMultimediaFicheClient; all four of its
        ' properties are set before AddToDictio receives it.
        r_Routine = New Routine
        r_Routine.ChangeTab = False
        ' Stored procedure, matching a body that ends by executing a prepared SELECT, whose rows
        ' come back to the caller as a result set.
        r_Routine.RoutineType = e_RoutineType.StoredProc
        ' Parameter list text, parentheses included. Both parameters are raw SQL fragments spliced
        ' into the statement. pWhere must be a complete WHERE clause with its keyword, because the
        ' body appends " AND DlSequence <= -1 AND Actif <> 0" directly after it for the claims
        ' query; an empty pWhere would leave that AND with no WHERE before it. pHaving comes after
        ' the derived-table alias S and may be empty.
        r_Routine.RoutineVariables = "(pWhere TEXT, pHaving TEXT)"
        ' Builds three SELECTs over policies, claims and life policies, each with the same eleven
        ' columns in the same order, and adds pWhere to each. They are merged with UNION inside
        ' derived table S so that pHaving filters the merged rows. UNION matches columns by
        ' position, takes names from the first SELECT and drops duplicate rows, so a new column
        ' must go at the same position in all three. Example label: PoliceNum 7, short class code
        ' ABC and number 55 give 'Pol-007-ABC-55'; LPAD also cuts longer values, so 1234 becomes
        ' '123'.
        r_Routine.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pRequete2 TEXT;
DECLARE pRequete3 TEXT;
SET pRequete = ""SELECT
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,3,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtFR`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,3,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtEN`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                `Polices`.`FKCabinet` AS `FKCabinet`, 
                `Polices`.`FKSuccursales` AS `FKSuccursales`, 
                `Polices`.`FKFicheClient` AS `FKFicheClient`, 
                `Polices`.`PoliceNum` AS `FKPolice`, 
                0 AS `FKVie`, 
                0 AS `FKFaceHabi`, 
                0 AS `FKFaceAuto`, 
                0 AS `FKSin`, 
                _utf8 'FKPolice' AS `CurrentChamp`  
                FROM `Polices`  
                JOIN `Classes` ON (`Classes`.`PKClasse` = `Polices`.`FKClasse`)"";   
SET pRequete2 = ""SELECT
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,3,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 0),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,3,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 1),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 IFNULL(`Sinistres`.`FKCabinet`,0) AS `FKCabinet`, 
                 IFNULL(`Sinistres`.`FKSuccursales`,0) AS `FKSuccursales`, 
                 `Sinistres`.`FKFicheClient` AS `FKFicheClient`, 
                 `Sinistres`.`NoPolice` AS `PoliceNum`, 
                 0 as `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 `Sinistres`.`PKSinistre` AS `FKSin`, 
                 _utf8 'FKSin' AS `CurrentChamp`  
                 FROM `Sinistres`""; 
SET pRequete3 = ""SELECT
                 CAST(CONCAT(_utf8 'Vie Pol-',LPAD(PV.`PoliceNum`,3,_utf8 '0'),_utf8 '-',CV.`DescCourtFR`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Life Pol-',LPAD(PV.`PoliceNum`,3,_utf8 '0'),_utf8 '-',CV.`DescCourtEN`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 PV.`FKCabinet` AS `FKCabinet`, 
                 PV.`FKSuccursales` AS `FKSuccursales`, 
                 PV.`FKFicheClient` AS `FKFicheClient`, 
                 0 AS `PoliceNum`, 
                 PoliceNum AS `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 0 AS `FKSin`, 
                 _utf8 'FKVie' AS `CurrentChamp`
                 FROM `PoliceVie` AS PV 
                 JOIN `ClasseVie` AS CV ON (CV.`PKClasseVie` = PV.`FKClasse`)""; 
SET @pRequete = CONCAT("" SELECT * FROM("",pRequete,"" "",pWhere,"" UNION "",pRequete2,"" "",pWhere, "" AND DlSequence <= -1 AND Actif <> 0"", "" UNION "",pRequete3,"" "",pWhere, "") AS S "",pHaving);
PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"

        ' Registers the procedure under the name SP_V_ListEmplacementGestionMultimediaFicheClient.
        ' In its result, CurrentChamp names the link column each row uses ('FKPolice', 'FKSin' or
        ' 'FKVie'), and the other link columns hold 0. Claim rows show '??' when DateDlk returns
        ' NULL and an empty text when Circonstances is NULL, so neither value can turn the whole
        ' CONCAT into NULL.
        AddToDictio("SP_V_ListEmplacementGestionMultimediaFicheClient", r_Routine)

        ' Counts FilesSansPapier rows that have FKVie = 1 and a non-zero FKPolice, using the same
        ' condition as the UPDATE below, and runs the UPDATE only when at least one exists. The
        ' UPDATE sets FKPolice to 0 on every row it changes, so a later run no longer matches
        ' those rows. A row whose FKPolice matches no PoliceVie key is skipped by the inner join
        ' and keeps being counted.
        If G_DBConnection.GetDataScalar("SELECT COUNT(PKFile) FROM FilesSansPapier WHERE FKVie = 1 AND FKPolice <> 0", 0) > 0 Then

            ' Moves each matched file from the policy link to the life-policy link. FKPolice is
            ' read as a PoliceVie primary key, FKVie receives that life policy's PoliceNum,
            ' FKPolice is cleared and Assigned becomes 'FKVie'. Example: a row with FKVie 1 and
            ' FKPolice 45, where PoliceVie 45 has PoliceNum 3, ends with FKVie 3, FKPolice 0 and
            ' Assigned 'FKVie'. This matches the life-policy branch of the procedure above, which
            ' exposes PoliceNum as FKVie.
            Dim requete As String =
                "UPDATE FilesSansPapier AS FSP
JOIN PoliceVie AS PV
  ON PV.PKPoliceVie = FSP.FKPolice
SET FSP.Assigned = 'FKVie',
FSP.FKVie = PV.PoliceNum,
FSP.FKPolice = 0
WHERE FSP.FKVie = 1 AND FSP.FKPolice <> 0;"

            ' Runs the UPDATE through ExecuteNonQueryDistant, the call used for the other data
            ' changes in this routine; nothing is read back, so the number of rows moved is not
            ' checked here.
            G_DBConnection.ExecuteNonQueryDistant(requete)

        End If

        ' New Routine for SP_V_AppelTransfere, leaving the previous procedure's object untouched.
        r_Routine = New Routine
        r_Routine.ChangeTab = False
        r_Routine.RoutineType = e_RoutineType.StoredProc
        ' vPoste is compared with CalledExtension and concatenated into the dynamic query as a
        ' bare number. vDate is the lower time bound: the temporary-table insert uses it directly,
        ' and the HAVING clause of the dynamic query receives it as text between single quotes.
        r_Routine.RoutineVariables = "(vPoste INTEGER, vDate DATETIME)"
        ' Finds calls that reached extension vPoste and later moved elsewhere. First, CDR rows
        ' updated after vDate at any other extension (a NULL extension counts as 0) are copied
        ' into a temporary table indexed on UniqueID and PKB2B2C. Each B2B2C row at vPoste is then
        ' joined to copies that share its UniqueID and have a higher PKB2B2C, and the rows are
        ' grouped to report the latest such UpdateDate. Example: UniqueID u1 has row 10 at
        ' extension 201 and row 14 at 305, updated after vDate; with vPoste 201 the result is row
        ' 10 with row 14's UpdateDate.
        r_Routine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DROP TEMPORARY TABLE IF EXISTS `TempTransferedCall`;
	
	CREATE TEMPORARY TABLE `TempTransferedCall` (
	  `UniqueID` VARCHAR(200),
	  `PKB2B2C` INT (11),
	  `UpdateDate` DATETIME,
	  INDEX (`UniqueID`,PKB2B2C)
	) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
	
	INSERT INTO TempTransferedCall
	(SELECT UniqueID, PKB2B2C, UpdateDate
	FROM B2B2C
	WHERE IFNULL(CalledExtension,0) <> vPoste
	  AND UpdateDate > vDate
	  AND `Type` = 'CDR');
	 
	SET pRequete = CONCAT(""SELECT B.PKB2B2C, B.UniqueID, B.CalledExtension, MAX(C.`UpdateDate`) AS UpdateDate
			       FROM B2B2C AS B
			       JOIN TempTransferedCall AS C
			         ON C.PKB2B2C > B.PKB2B2C
			         AND B.UniqueID = C.UniqueID
			       WHERE IFNULL(CalledExtension,0) = "", vPoste,""
			       GROUP BY B.PKB2B2C, B.UniqueID, B.CalledExtension
			       HAVING UpdateDate > '"", vDate,""'"");
	SET @pRequete = pRequete;
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
	DROP TEMPORARY TABLE IF EXISTS `TempTransferedCall`;
END"

        ' Registers the call-transfer procedure. Its temporary table is dropped before creation
        ' and again after the query. The first drop clears a copy left on the same connection by
        ' an earlier call that stopped before its last statement, since a temporary table lasts as
        ' long as its connection.
        AddToDictio("SP_V_AppelTransfere", r_Routine)

        ' Asks for an index on B2B2C over Type,UpdateDate. These are the two columns
        ' SP_V_AppelTransfere filters on when filling its temporary table (Type = 'CDR' and
        ' UpdateDate after vDate), so that scan can use the index rather than reading every row.
        G_DBConnection.AddIndexToTable("B2B2C", "LeTexte", "Type,UpdateDate")

        ' Passes RetentionMensuel a comma-separated list of six names with the UpdateRapportCol.UI
        ' member. In the calls below, the text fits its member: a select list with SelectColumns,
        ' a boolean condition with Where, and aggregated totals with FooterSum.
        UpdateRapportTable.UpdateTable("RetentionMensuel", "Date,DateEff,Producteur,TypePol,Assureur,Module", UpdateRapportCol.UI) '103924

        ' The existence test uses the new name TaskSeperatePlacement. The statement renames
        ' TaskSeperateAppendStart to that name and redefines it as SMALLINT(3) with default 0, so
        ' stored values carry over under the new name. The CHANGE clause needs the old column to
        ' be present when the statement runs.
        G_DBConnection.AddColumnToTable("Cabinets", "TaskSeperatePlacement",
                                        "ALTER TABLE `Cabinets`
  CHANGE `TaskSeperateAppendStart` `TaskSeperatePlacement` SMALLINT (3) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Only the first of the two new columns is named for the existence test. Both are added by
        ' a single ALTER statement, so they are created together, each a TINYINT(1) defaulting to
        ' 0. The double hyphen is part of the column names, which is why they are quoted with
        ' backticks.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--CommunicationParPers",
                                        "ALTER TABLE `DroitAdministrateurs`
  ADD COLUMN `D_Gestion--CommunicationParPers` TINYINT (1) DEFAULT 0 NULL,
  ADD COLUMN `D_Gestion--CommunicationParComm` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Rebuilds the key-0 placeholder row of ClientCommunicationList around an AUTO_INCREMENT
        ' key. The 0 row is deleted before the ALTER because converting a column to AUTO_INCREMENT
        ' renumbers stored zeros. Inserting 0 then draws the next number (18 when the highest key
        ' is 17), so the UPDATE sets rows with an empty DescFR back to 0. Setting AUTO_INCREMENT
        ' to 1 makes the server place the counter just above the highest remaining key. The INSERT
        ' has no column list, so the table must have exactly five columns.
        G_DBConnection.VerifAutoIncrement("ClientCommunicationList", "PKClientCommunicationList",
                                          "DELETE FROM ClientCommunicationList WHERE PKClientCommunicationList = 0;
ALTER TABLE `ClientCommunicationList` CHANGE `PKClientCommunicationList` `PKClientCommunicationList` INT NOT NULL AUTO_INCREMENT;
INSERT INTO ClientCommunicationList VALUES(0,'','','','');
UPDATE ClientCommunicationList SET PKClientCommunicationList = 0 WHERE DescFR = '';
ALTER TABLE `ClientCommunicationList` AUTO_INCREMENT = 1;")

        ' New Routine for SP_V_FicheClientDetail.
        r_Routine = New Routine
        r_Routine.ChangeTab = False
        r_Routine.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are SQL text, appended in this order: fields, the fixed FROM/JOIN
        ' block, pWhere, pGroup, pOrder. Each must carry its own keyword (WHERE, GROUP BY, ORDER
        ' BY) or be empty. A blank or all-space pChamps selects the built-in column list. Any
        ' other value replaces that list completely and may use any alias from the join block.
        r_Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Returns fiche-client details by joining FicheClient to C (main client), A (insured), Con
        ' (a client of the same fiche with FKRelIndividu = 3), E, M, S, Cab, Owner and several
        ' lookup tables. Every join is a LEFT JOIN, so a fiche is returned even when a link is
        ' missing. A fiche with two clients marked 3 comes out twice, once per Con row. Example:
        ' pChamps '', pWhere 'WHERE FC.PKFicheClient = 42', and empty pGroup and pOrder give
        ' 'Select <default columns> FROM ... WHERE FC.PKFicheClient = 42'.
        r_Routine.RoutineDefinition = "BEGIN 
 DECLARE pRequete TEXT; 
 DECLARE pChampsDefault TEXT; 
  
 SET pChampsDefault =""`FC`.`PKFicheClient`                                                                    AS `FC_PKFicheClient`, 
       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`, 
       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`, 
       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`, 
       `FC`.`FKModule`                                                                                         AS `FC_FKModule`, 
       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`, 
       `FC`.`FKClient`                                                                                         AS `FC_FKClient`, 
       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`, 
       `FC`.`Reference`                                                                                        AS `FC_Reference`, 
       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`, 
       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`, 
       `FC`.`Interet`                                                                                          AS `FC_Interet`, 
       `FC`.`HonProf`                                                                                          AS `FC_HonProf`, 
       `FC`.`TPA`                                                                                              AS `FC_TPA`, 
       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`, 
	   TRIM(CONCAT(TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,''))))                                   AS Nom_Conj, 
	   TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Cli_Conj_NomComplet, 
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescFR,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescFR,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletFR, 
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescEN,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescEN,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletEN, 
	   CONCAT(`S`.`Code`,LPAD(FC.PKFicheClient,5,'0')) 														   AS CLI_CodeBancaireSuc, 
	   LPAD(FC.PKFicheClient,5,'0') 																			   AS CLI_CodeBancaire, 
       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescEN`, 
              (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`, 
       `C`.`PKClient`                                                                                          AS `Cli_PKClient`, 
       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`, 
       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`, 
       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`, 
       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`, 
       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`, 
       `C`.`Nom`                                                                                               AS `Cli_Nom`, 
       `C`.`Prenom`                                                                                            AS `Cli_Prenom`, 
       TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ', TRIM(IFNULL(C.Nom,''))))                                    AS `Cli_NomComplet`, 
       `C`.`TelCell`                                                                                           AS `Cli_TelCell`, 
       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`, 
       `C`.`Telephone`                                                                                         AS `Cli_Telephone`, 
       `C`.`Sexe`                                                                                              AS `Cli_Sexe`, 
       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`, 
       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`, 
       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`, 
       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`, 
       LOWER(CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinF`, 
       LOWER(CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinA`, 
       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`, 
       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`, 
       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`, 
       LOWER(`datedlk`(`C`.`DateNaissance`, 0))                                                                AS `Cli_DateNaissanceMinFR`, 
       LOWER(`datedlk`(`C`.`DateNaissance`, 1))                                                                AS `Cli_DateNaissanceMinEN`, 
       `C`.`Occupation`                                                                                        AS `Cli_Occupation`, 
       `C`.`Employeur`                                                                                         AS `Cli_Employeur`, 
       `C`.`Adresse`                                                                                           AS `Cli_Adresse`, 
       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                                      AS `Cli_Rue`, 
       `C`.`App`                                                                                               AS `Cli_App`, 
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`, 
       `C`.`Ville`                                                                                             AS `Cli_Ville`, 
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`, 
       `C`.`Province`                                                                                          AS `Cli_Province`, 
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`, 
	   TRIM(CONCAT(TRIM(IFNULL(`C`.`RueSec`,'')),' ',TRIM(IFNULL(`C`.`AppSec`,''))))                            AS `Cli_RueSec`, 
       IFNULL(`C`.`AppSec`,'')                                                                                 AS `Cli_AppSec`, 
       IFNULL(`C`.`RueSec`,'')                                                                                 AS `Cli_RueSansAppSec`, 
       IFNULL(`C`.`VilleSec`,'')                                                                               AS `Cli_VilleSec`, 
       IFNULL(`C`.`CodePostalSec`,'')                                                                          AS `Cli_CodePostalSec`, 
       IFNULL(`C`.`ProvinceSec`,'')                                                                            AS `Cli_ProvinceSec`, 
       TRIM(CONCAT(TRIM(IFNULL(`C`.`VilleSec`,'')),' ',TRIM(IFNULL(`C`.`ProvinceSec`,''))))                    AS `Cli_VilleProvSec`, 
	    `C`.`Pays`                                                                                              AS `Cli_Pays`, 
       `C`.`Courriel`                                                                                          AS `Cli_Courriel`, 
       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`, 
       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`, 
       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`, 
       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`, 
       `C`.`Contrat`                                                                                           AS `Cli_Contrat`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`, 
       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`, 
       `C`.`Annule`                                                                                            AS `Cli_Annule`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`, 
       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`, 
       `C`.`Consentement`                                                                                      AS `Cli_Consentement`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`, 
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN` 
        FROM   `EvrorenPublic`.`CodeNonCSIO` 
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' ) 
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`, 
       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`, 
       `C`.`AttDe`                                                                                             AS `Cli_AttDe`, 
       `C`.`ProprioActio`                                                                                      AS `Cli_ProActio`, 
       `C`.`Remarque`                                                                                          AS `Cli_Remarque`, 
       `A`.`PKClient`                                                                                          AS `ASS_PKClient`, 
       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`, 
       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`, 
       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`, 
       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`, 
       `A`.`Nom`                                                                                               AS `ASS_Nom`,        
       `A`.`Prenom`                                                                                            AS `ASS_Prenom`, 
       `A`.`TelCell`                                                                                           AS `ASS_TelCell`, 
       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`, 
       `A`.`Telephone`                                                                                         AS `ASS_Telephone`, 
       `A`.`Sexe`                                                                                              AS `ASS_Sexe`, 
       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`, 
       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`, 
       `A`.`Occupation`                                                                                        AS `ASS_Occupation`, 
       `A`.`Employeur`                                                                                         AS `ASS_Employeur`, 
       `A`.`Adresse`                                                                                           AS `ASS_Adresse`, 
       `A`.`Rue`                                                                                               AS `ASS_Rue`, 
       `A`.`App`                                                                                               AS `ASS_App`, 
       `A`.`Ville`                                                                                             AS `ASS_Ville`, 
       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`, 
       `A`.`Province`                                                                                          AS `ASS_Province`, 
       `A`.`Pays`                                                                                              AS `ASS_Pays`, 
       `A`.`Courriel`                                                                                          AS `ASS_Courriel`, 
       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`, 
       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`, 
       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`, 
       `A`.`Contrat`                                                                                           AS `ASS_Contrat`, 
       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`, 
       `A`.`Annule`                                                                                            AS `ASS_Annule`, 
       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`, 
       `A`.`Consentement`                                                                                      AS `ASS_Consentement`, 
       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`, 
       `A`.`AttDe`                                                                                             AS `ASS_AttDe`, 
       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`, 
       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`, 
       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`, 
       `E`.`Prenom`                                                                                            AS `E_Prenom`, 
       `E`.`Nom`                                                                                               AS `E_Nom`, 
       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`, 
       `E`.`Image`                                                                                             AS `E_Image`, 
       `E`.`Langue`                                                                                            AS `E_Langue`, 
       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`, 
       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`, 
       `E`.`Email`                                                                                             AS `E_Email`, 
       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`, 
       `M`.`PkModule`                                                                                          AS `M_PkModule`, 
       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`, 
       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`, 
       `M`.`CodeModule`                                                                                        AS `M_CodeModule`, 
       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`, 
       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`, 
       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`, 
       `S`.`ID`                                                                                                AS `Suc_ID`, 
       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`, 
       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`, 
       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`, 
       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`, 
       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`, 
       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,   
       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,   
       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`, 
       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`, 
       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`, 
       `S`.`TelFax`                                                                                            AS `Suc_TelFax`, 
       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`, 
       `S`.`Courriel`                                                                                          AS `Suc_Courriel`, 
       `S`.`Website`                                                                                           AS `Suc_Website`, 
       `S`.`Code`                                                                                              AS `Suc_Code`, 
       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`, 
       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`,
       `S`.`TauxInteret`										       AS `Suc_TauxInteret`,
       `S`.`FrequenceInteret`										       AS `Suc_FrequenceInteret`,
       `S`.`Seuil`											       AS `Suc_Seuil`,
       `Cab`.`ID`                                                                                              AS `Cab_ID`, 
       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`, 
       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`, 
       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`, 
       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`, 
       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`, 
       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`, 
       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`, 
       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`, 
       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`, 
       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`, 
       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`, 
       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`, 
       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`, 
       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`, 
       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`, 
       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`, 
       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`, 
       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`, 
       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`, 
       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`, 
       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`, 
       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`, 
       `Cat`.`Code`                                                                                            AS `Cat_Code`, 
       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`, 
       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`, 
       `Cat`.`System`                                                                                          AS `Cat_System`, 
       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`, 
       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`, 
       `Cat`.`Active`                                                                                          AS `Cat_Active`, 
       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`, 
       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`, 
       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`, 
       `Profil`.`Code`                                                                                         AS `Profil_Code`, 
       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`, 
       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`, 
       `Profil`.`System`                                                                                       AS `Profil_System`, 
       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`, 
       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`, 
       `Profil`.`Active`                                                                                       AS `Profil_Active`, 
       `Langue`.`Code`                                                                                         AS `Langue_Code`, 
       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR, 
       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN, 
       (SELECT COUNT(0) AS `COUNT(*)` 
        FROM   `FilesSansPapier` `FSP` 
        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` ) 
                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` ) 
                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` ) 
                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`, 
       IF(( (SELECT COUNT(0) AS `COUNT(*)` 
             FROM   `FilesSansPapier` `FSP` 
             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` ) 
                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` ) 
                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` ) 
                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`, 
       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint` 
        FROM   `Clients` `Rel` 
        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` ) 
                 AND ( `Rel`.`FKRelIndividu` = 3 ) ) 
        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`, 
       (SELECT GROUP_CONCAT(DISTINCT TRIM(CONCAT(CliT.Prenom, ' ', CliT.Nom)) SEPARATOR ' & ') FROM Clients AS CliT WHERE CliT.Active AND CliT.FKFicheClient=FC_PKFicheClient GROUP BY CliT.FKFicheClient)  AS `Cli_ToutClient`""; 
         
        SET pRequete = ""FROM   `FicheClient` `FC` 
                        LEFT JOIN `Clients` `C` 
                          ON `FC`.`FKClient` = `C`.`PKClient` 
						LEFT JOIN `Clients` `A` 
						  ON `FC`.`FKAssure` = `A`.`PKClient` 
						LEFT JOIN `Clients` AS Con 
						  ON FC.PKFicheClient = Con.FKFicheClient 
						  AND Con.FKRelIndividu = 3 
						LEFT JOIN `Employers` `E` 
						  ON `E`.`PKEmployer` = `FC`.`FKEmploye` 
						LEFT JOIN `Modules` `M` 
						  ON `M`.`PkModule` = `FC`.`FKModule` 
						LEFT JOIN `Succursales` `S` 
						  ON `S`.`ID` = `FC`.`FKSucc` 
						LEFT JOIN `Cabinets` `Cab` 
						  ON `Cab`.`ID` = `FC`.`FKCabinet` 
						LEFT JOIN `LstProffession` `P_Cli` 
						  ON `P_Cli`.`PKProfession` = `C`.`Occupation` 
						LEFT JOIN `LstSalutation` `Sa_Cli` 
						  ON `Sa_Cli`.`Code` = `C`.`CodeSalut` 
						LEFT JOIN `LstSalutation` `Sa_Con` 
						  ON `Sa_Con`.`Code` = `Con`.`CodeSalut` 
						LEFT JOIN `LstStatut` `St_Cli` 
						  ON `St_Cli`.`Code` = `C`.`CodeStatut` 
						LEFT JOIN `Langues` `Langue` 
						  ON `FC`.`FKLangue` = `Langue`.`PKLangue` 
						LEFT JOIN `Employers` `Owner` 
						  ON `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`) 
						LEFT JOIN `Categories` `Cat` 
						  ON `Cat`.`PKCategorie` = `FC`.`FKCategorie` 
						LEFT JOIN `Profils` `Profil` 
						  ON `Profil`.`PKProfil` = `FC`.`FKProfil` 
						LEFT JOIN `Solicitation` Sol 
						  ON Sol.PKSolicitation = FC.`Solicitation`""; 
                    
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        END IF; 
           
  PREPARE stmt FROM @pRequete; 
  EXECUTE stmt; 
END"

        ' Registers the detail procedure. In its default columns, CLI_CodeBancaire pads the fiche
        ' key to five digits (42 gives '00042', while LPAD cuts 123456 to '12345'), and
        ' CLI_CodeBancaireSuc puts the branch Code in front. Cli_Conj_NomComplet adds ' & ' only
        ' when a Con row exists, and the outer TRIM removes spaces left by empty parts. Owner is
        ' matched through ABS(FKEmployerOuvertPar), and a negative value adds a fixed suffix to
        ' Owner_Name. ImageBackColor ends in 0 when any file is assigned to the fiche, otherwise
        ' in 255.
        AddToDictio("SP_V_FicheClientDetail", r_Routine)

        ' New Routine for SP_V_HistoriqueSomme. Its default column list mixes SUM and COUNT with
        ' plain columns, so the number of rows depends on the GROUP BY in pGroup; with pGroup
        ' empty, all of the fiche's operations fold into one row. A NULL HonPayedByCie counts as
        ' false, which sends that fee to Honoraire rather than HonoraireCie.
        r_Routine = New Routine
        r_Routine.ChangeTab = False
        r_Routine.RoutineType = e_RoutineType.StoredProc
        ' Unlike the detail procedure, the filter is not passed as text: the body builds " WHERE
        ' O.FKClient = " plus pFicheClient itself and also uses pFicheClient to limit the invoice
        ' temporary table. A blank pChamps picks the default list; pGroup and pOrder carry their
        ' own keywords or are empty. Reference joins RaisonDesc and Reference with ' - ' only when
        ' both are non-empty. TransactionFR pads NumOperation to four digits, so 7 gives '0007'.
        r_Routine.RoutineVariables = "(pFicheClient INT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' Lists a fiche's operations with totals. TempFactureUnique holds one row per fiche,
        ' policy and invoice number, so the LEFT JOIN to F adds CodeImp without multiplying
        ' operation rows. CieAssociationList covers active company details with FKCie above 1. It
        ' keeps each branch/FKCie/mode group that has more than one detail and lists their keys
        ' with commas: details 4 and 9 sharing FKCie 3, branch 2 and mode 1 give one row listing 4
        ' and 9. A detail with no partner gets no row, so its ListCieDetail is NULL. The inner
        ' JOIN to CieDetails drops operations whose FKCie matches no detail.
        r_Routine.RoutineDefinition = "BEGIN  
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
  
 DROP TEMPORARY TABLE IF EXISTS CieAssociationList;  
 CREATE TEMPORARY TABLE `CieAssociationList` (  
  `FKSuccursale` int DEFAULT NULL,
  `FKCie` int DEFAULT NULL,
  `FKMode` int DEFAULT NULL,
  `ListCieDetail` varchar(500) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL,
	INDEX (`FKSuccursale`,`FKCie`,`FKMode`)  
 ) ENGINE = MEMORY CHARSET = utf8 COLLATE = utf8_unicode_ci;  
  
 INSERT INTO CieAssociationList   
 (SELECT CD.`FKSuccursale`, CD.`FKCie`, FKMode, GROUP_CONCAT(PKCieDetail) AS LstPK
  FROM CieDetails AS CD
  WHERE CD.`Active` AND IFNULL(FKCie,0) > 1
  GROUP BY FKCie, FKSuccursale, FKMode
  HAVING COUNT(PKCieDetail) > 1);
  
 SET pChampsDefault = ""  COUNT(DISTINCT `O`.`PkOperation`) AS nbTrans,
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
	IF(MAX(IFNULL(`O`.`FkDownload`,0))>0 OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#`,
	CD.NomCourtFR AS NomCieFR,
	CD.NomCourtEN AS NomCieEN,
	CAL.ListCieDetail"";  
  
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
	  AND Pol.Policenum = O.FkPolice
	JOIN CieDetails AS CD
	  ON CD.PKCieDetail = O.FKCie
	LEFT JOIN CieAssociationList AS CAL
	  ON CAL.FKSuccursale = O.FKSuccursale
	  AND CAL.FKCie = CD.FKCie
	  AND CAL.FKMode = CD.FKMode"";
  
SET pWhere = CONCAT("" WHERE O.FKClient = "", pFicheClient);  
  
 IF TRIM(pChamps) = """" THEN  
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
 ELSE  
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
 END IF;  
  
 PREPARE stmt FROM @pRequete;  
 EXECUTE stmt;  
 DROP TEMPORARY TABLE IF EXISTS TempFactureUnique;  
 DROP TEMPORARY TABLE IF EXISTS CieAssociationList;  
END"

        ' Registers the history procedure. Debit and Credit share one total T:
        ' SUM(MontantBrut)+SUM(MontantTaxe), plus fees not paid by the company, plus
        ' SUM(FDMontant). The gross-and-tax part counts as 0 for TypePol 'D' with codes N, P, Q,
        ' R, X, A or DEP, and for codes ACP and PRE. Debit shows T when T ≥ 0.00000001; Credit
        ' shows -T when T ≤ -0.00000001, both as DECIMAL(12,2). Otherwise, and for DUP or the
        ' excluded codes, both are NULL. Example: 100 + 9 tax + 10 fee gives Debit 119.00; -50 and
        ' -4.50 give Credit 54.50.
        AddToDictio("SP_V_HistoriqueSomme", r_Routine)

        ' Gives each branch that has an interest rate but no frequency the frequency 1; branches
        ' with neither stay NULL. The WHERE touches only NULL frequencies, so a repeat run changes
        ' nothing already set. These are the Suc_TauxInteret and Suc_FrequenceInteret values
        ' exposed by SP_V_FicheClientDetail.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Succursales SET FrequenceInteret = 1 WHERE FrequenceInteret IS NULL AND TauxInteret IS NOT NULL;")


        ' Checks for key 223 alone, so the reference row is inserted once and a later run skips
        ' the INSERT. The row defines code J with sub-code AS, which SP_V_HistoriqueSomme reaches
        ' through its LEFT JOIN on Code and SousCode.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstCodeSousCodes WHERE PKCodeSousCode = 223", 1) = 0 Then
            ' Names all thirteen columns, so the row does not depend on the table's column order.
            ' The apostrophe in the French note is escaped with a backslash, as MySQL string
            ' literals allow.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO LstCodeSousCodes(`PKCodeSousCode`,`Code`,`SousCode`,`DescFR`,`DescEN`,`NotesFR`,`NotesEN`,`DescCourteFR`,`DescCourteEN`,`DescMoyenFR`,`DescMoyenEN`,`GroupeDescFR`,`GroupeDescEN`)
VALUES (223, 'J', 'AS', 'Ajust-Assu', 'Ins-Chg', 'Changement d\'assureur', 'Insurer change', 'AjAss', 'AdIns', 'Ajt Assu', 'Adj Insur', 'Ajust-Ass', 'Adjust-Ins');")
        End If

        ' The presence of key 71 alone decides whether log types 71 and 72 are inserted; both go
        ' in together through one multi-row INSERT.
        If G_DBConnection.GetDataScalar("SELECT COUNT(PKLogType) FROM LogType WHERE PKLogType = 71", 1) = 0 Then
            ' Each value group gives one log-type key with its French and English descriptions.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO LogType (PKLogType, DescFR, DescEN)
VALUES(71,'Modification Assureur','Modified Insurer'),
(72,'Nouveau Assureur','New Insurer');")
        End If


        ' Adds Operation.Tax as an ENUM limited to 'Cabinet' and 'Assureur', default 'Cabinet',
        ' placed after TauxTaxe. The same script, joined by a carriage return, then copies each
        ' operation's value from the CieDetails row its FKCie points to. Operations with no
        ' matching detail keep the default. The tax reports below read IFNULL(O.Tax, Ci.Tax), so
        ' the operation's own value wins and the company value is used only where Tax is NULL.
        G_DBConnection.AddColumnToTable("Operation", "Tax",
                                        "ALTER TABLE `Operation`
  ADD COLUMN `Tax` ENUM ('Cabinet', 'Assureur') CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'Cabinet' NULL AFTER `TauxTaxe`;" & vbCr & "UPDATE Operation AS O
JOIN CieDetails AS CD
  ON CD.`PKCieDetail` = O.`FKCie`
SET O.`Tax` = CD.`Tax`;", True, "DATABASE()")

        ' Select list for Taxe_encais. Amounts are shown with their sign reversed, and Taxable is
        ' -(MontantBrut - NonTaxable). MontantReel rounds Taxable × TauxTaxe / 100 to cents, and
        ' MontantReelReel keeps the unrounded product. Example: MontantBrut -200, NonTaxable -50
        ' and TauxTaxe 9 give Taxable 150, MontantReelReel 13.5 and MontantReel 13.50.
        ' MontantTotal adds the four reversed amounts, with a NULL Honoraire counted as 0. The
        ' aliases Cli, P, Cl, G, LCSC and Ci must come from the report's own FROM clause.
        UpdateRapportTable.UpdateTable("Taxe_encais", "O.FKClient,
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet,
TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert,
O.DateEff,
O.FkPolice,
P.NoPolice AS P_NoPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
G.DescCourtFR AS G_DescCourtFR,
G.DescCourtEN AS G_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.MontantBrut * - 1 AS MontantBrut,
O.FDMontant * - 1 AS FDMontant,	(IFNULL(O.Honoraire, 0)) * - 1 AS Honoraire,
O.NonTaxable * - 1 AS NonTaxable,(O.MontantBrut - O.NonTaxable) * - 1 AS Taxable,
O.TauxTaxe AS TauxTaxe,
O.MontantTaxe * - 1 AS MontantTaxe,
O.MontantBrut * - 1 + O.FDMontant * - 1 + (IFNULL(O.Honoraire, 0)) * - 1 + O.MontantTaxe * - 1 AS MontantTotal,
IFNULL(O.Tax,`Ci`.`Tax`) AS Tax,
ROUND(((O.MontantBrut - O.NonTaxable) * - 1) * (O.TauxTaxe /100),2) AS MontantReel,
((O.MontantBrut - O.NonTaxable) * -1) * (O.TauxTaxe / 100) AS MontantReelReel",
UpdateRapportCol.SelectColumns)

        ' Filter for Taxe_encais: codes E, M, F, T and DIV, and only when the tax owner (the
        ' operation's Tax, or else the company's) is 'Cabinet'. Rows owed to 'Assureur' are left
        ' out. So are rows where both values are NULL, because NULL = 'Cabinet' is not true.
        UpdateRapportTable.UpdateTable("Taxe_encais", "(O.`Code` = 'E' or O.`Code` = 'M' or O.`Code` = 'F' or O.`Code` = 'T' or O.`Code` = 'DIV') AND IFNULL(O.Tax,`Ci`.`Tax`) = 'Cabinet'", UpdateRapportCol.Where)

        ' Select list for Taxe_Fact. Unlike the Taxe_encais list, amounts keep their stored sign
        ' and the gross includes MontantBrutNonComi: MontantBrut 500, MontantBrutNonComi 20 and
        ' NonTaxable 100 give MontantBrut 520 and Taxable 420. TauxTaxe and MontantTaxe are
        ' reported as stored rather than recomputed, and DatePeriode and DateOp are added.
        UpdateRapportTable.UpdateTable("Taxe_Fact", "O.FKClient,
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet, TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert,
O.DateEff,
O.DatePeriode,
O.DateOp,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
G.DescCourtFR AS G_DescCourtFR,
G.DescCourtEN AS G_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.MontantBrut + O.MontantBrutNonComi as MontantBrut,
O.FDMontant as FDMontant,
(IFNULL(O.Honoraire,0)) AS Honoraire,
O.NonTaxable as NonTaxable,
(O.MontantBrut + O.MontantBrutNonComi - O.NonTaxable) AS Taxable, 
O.TauxTaxe, 
O.MontantTaxe as MontantTaxe,
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax",
UpdateRapportCol.SelectColumns)

        ' Select list for Taxe_encaisAjust, with the same reversed-sign columns and formulas as
        ' Taxe_encais; only its filter further down differs, by also accepting code J. MontantReel
        ' again uses the stored TauxTaxe, unlike the _calcule variants.
        UpdateRapportTable.UpdateTable("Taxe_encaisAjust", "O.FKClient,	
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet, 
TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert,	
O.DateEff,	
O.FkPolice,	
P.NoPolice AS P_NoPolice,	
O.NumOperation,	
Cl.DescCourtFR AS Cl_DescCourtFR,	
Cl.DescCourtEN AS Cl_DescCourtEN,	
G.DescCourtFR AS G_DescCourtFR,	
G.DescCourtEN AS G_DescCourtEN,	
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,	
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,	
O.MontantBrut * - 1 AS MontantBrut,	
O.FDMontant * - 1 AS FDMontant,	(IFNULL(O.Honoraire, 0)) * - 1 AS Honoraire,	
O.NonTaxable * - 1 AS NonTaxable,(O.MontantBrut - O.NonTaxable) * - 1 AS Taxable,	
O.TauxTaxe AS TauxTaxe,	
O.MontantTaxe * - 1 AS MontantTaxe,	
O.MontantBrut * - 1 + O.FDMontant * - 1 + (IFNULL(O.Honoraire, 0)) * - 1 + O.MontantTaxe * - 1 AS MontantTotal,	
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax,	
ROUND(((O.MontantBrut - O.NonTaxable) * - 1) * (O.TauxTaxe /100),2) AS MontantReel,((O.MontantBrut - O.NonTaxable) * -1) * (O.TauxTaxe / 100) AS MontantReelReel",
UpdateRapportCol.SelectColumns)

        ' Select list for Taxe_Ajust_calcule. The rate is derived from the amounts instead of the
        ' stored TauxTaxe: TauxTaxeReel = MontantTaxe / (MontantBrut - NonTaxable) × 100, rounded
        ' to two places. It is 0 when the base is 0, rather than the NULL MySQL gives for division
        ' by zero. Example: MontantTaxe 13.5, MontantBrut 200 and NonTaxable 50 give 9.00, and
        ' MontantReel = ROUND(-150 × 0.09, 2) = -13.50. MontantTaxe and MontantTotal are not in
        ' this list.
        UpdateRapportTable.UpdateTable("Taxe_Ajust_calcule", "O.FKClient,
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet,
TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert,
O.DateEff,
O.FkPolice,
P.NoPolice AS P_NoPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
G.DescCourtFR AS G_DescCourtFR,
G.DescCourtEN AS G_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.MontantBrut * -1 AS MontantBrut,
O.FDMontant * -1 AS FDMontant,
(IFNULL(O.Honoraire, 0)) * -1 AS Honoraire,
O.NonTaxable * -1 AS NonTaxable,
(O.MontantBrut - O.NonTaxable) * -1 AS Taxable,
ROUND(IF((O.MontantBrut - O.NonTaxable) = 0, 0, (O.MontantTaxe / (O.MontantBrut - O.NonTaxable)) * 100), 2) AS TauxTaxeReel,
ROUND(((O.MontantBrut - O.NonTaxable) * -1) * IF((O.MontantBrut - O.NonTaxable) = 0, 0, (O.MontantTaxe / (O.MontantBrut - O.NonTaxable))), 2) AS MontantReel,
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax",
UpdateRapportCol.SelectColumns)

        ' Select list for Taxe_encais_calcule, identical in columns and formulas to
        ' Taxe_Ajust_calcule; its filter further down uses codes E, M, F, T and DIV instead of J.
        ' MontantReel is base × (tax / base), so it equals -MontantTaxe rounded to cents whenever
        ' the base is non-zero, and 0 when the base is zero.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", "O.FKClient,
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet,
TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert,
O.DateEff,
O.FkPolice,
P.NoPolice AS P_NoPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
G.DescCourtFR AS G_DescCourtFR,
G.DescCourtEN AS G_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
 O.MontantBrut * -1 AS MontantBrut,
O.FDMontant * -1 AS FDMontant,
(IFNULL(O.Honoraire, 0)) * -1 AS Honoraire,
O.NonTaxable * -1 AS NonTaxable,
(O.MontantBrut - O.NonTaxable) * -1 AS Taxable,
ROUND(IF((O.MontantBrut - O.NonTaxable) = 0, 0, (O.MontantTaxe / (O.MontantBrut - O.NonTaxable)) * 100), 2) AS TauxTaxeReel,
ROUND(((O.MontantBrut - O.NonTaxable) * -1) * IF((O.MontantBrut - O.NonTaxable) = 0, 0, (O.MontantTaxe / (O.MontantBrut - O.NonTaxable))), 2) AS MontantReel,
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax",
UpdateRapportCol.SelectColumns)

        ' Select list for Taxe_encaisAjust_calcule, again with the derived-rate columns. Its
        ' filter further down accepts both the E, M, F, T, DIV codes and J, the union of the two
        ' conditions used above.
        UpdateRapportTable.UpdateTable("Taxe_encaisAjust_calcule", "O.FKClient,
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet,
TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert,
O.DateEff,
O.FkPolice,
P.NoPolice AS P_NoPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
G.DescCourtFR AS G_DescCourtFR,
G.DescCourtEN AS G_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.MontantBrut * -1 AS MontantBrut,
O.FDMontant * -1 AS FDMontant,
(IFNULL(O.Honoraire, 0)) * -1 AS Honoraire,
O.NonTaxable * -1 AS NonTaxable,
(O.MontantBrut - O.NonTaxable) * -1 AS Taxable,
ROUND(IF((O.MontantBrut - O.NonTaxable) = 0, 0, (O.MontantTaxe / (O.MontantBrut - O.NonTaxable)) * 100), 2) AS TauxTaxeReel,
ROUND(((O.MontantBrut - O.NonTaxable) * -1) * IF((O.MontantBrut - O.NonTaxable) = 0, 0, (O.MontantTaxe / (O.MontantBrut - O.NonTaxable))), 2) AS MontantReel,
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax",
UpdateRapportCol.SelectColumns)

        ' Select list for Taxe_Ajust, with the stored-rate columns shared with Taxe_encais and
        ' Taxe_encaisAjust, including the rounded MontantReel and the unrounded MontantReelReel.
        UpdateRapportTable.UpdateTable("Taxe_Ajust", "O.FKClient,
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet,
TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert,
O.DateEff,
O.FkPolice,
P.NoPolice AS P_NoPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
G.DescCourtFR AS G_DescCourtFR,
G.DescCourtEN AS G_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.MontantBrut * - 1 AS MontantBrut,
O.FDMontant * - 1 AS FDMontant,	(IFNULL(O.Honoraire, 0)) * - 1 AS Honoraire,
O.NonTaxable * - 1 AS NonTaxable,(O.MontantBrut - O.NonTaxable) * - 1 AS Taxable,
O.TauxTaxe AS TauxTaxe,
O.MontantTaxe * - 1 AS MontantTaxe,
O.MontantBrut * - 1 + O.FDMontant * - 1 + (IFNULL(O.Honoraire, 0)) * - 1 + O.MontantTaxe * - 1 AS MontantTotal,
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax,
ROUND(((O.MontantBrut - O.NonTaxable) * - 1) * (O.TauxTaxe /100),2) AS MontantReel,((O.MontantBrut - O.NonTaxable) * -1) * (O.TauxTaxe / 100) AS MontantReelReel",
UpdateRapportCol.SelectColumns)

        ' Limits Taxe_Ajust to code J, the code of reference row 223 inserted above. The tax owner
        ' is resolved as the operation's Tax, or else the company's, and must be 'Cabinet'.
        UpdateRapportTable.UpdateTable("Taxe_Ajust", "(O.`Code` = 'J') AND IFNULL(O.Tax,`Ci`.`Tax`) = 'Cabinet'", UpdateRapportCol.Where)

        ' The same J condition for the derived-rate variant, so Taxe_Ajust and Taxe_Ajust_calcule
        ' filter alike and differ only in how the rate is obtained.
        UpdateRapportTable.UpdateTable("Taxe_Ajust_calcule", "(O.`Code` = 'J') AND IFNULL(O.Tax,`Ci`.`Tax`) = 'Cabinet'", UpdateRapportCol.Where)

        ' Taxe_encais_calcule gets the same condition as Taxe_encais, so the stored-rate and
        ' derived-rate versions cover the same operation codes.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", "(O.`Code` = 'E' OR O.`Code` = 'M' OR O.`Code` = 'F' OR O.`Code` = 'T' OR O.`Code` = 'DIV') AND IFNULL(O.Tax,`Ci`.`Tax`) = 'Cabinet'", UpdateRapportCol.Where)


        ' Taxe_encaisAjust accepts codes E, M, F, T, DIV plus J, the union of the Taxe_encais and
        ' Taxe_Ajust conditions. The OR list is in parentheses because AND binds tighter than OR;
        ' without them, the tax-owner test would apply only to J.
        UpdateRapportTable.UpdateTable("Taxe_encaisAjust", "(O.`Code` = 'E' OR O.`Code` = 'M' OR O.`Code` = 'F' OR O.`Code` = 'T' OR O.`Code` = 'DIV' OR O.`Code` = 'J') AND IFNULL(O.Tax,`Ci`.`Tax`) = 'Cabinet'", UpdateRapportCol.Where)

        ' The same combined condition for the derived-rate variant. Each code is tested with its
        ' own equality, so a new code has to appear here and in the matching single-group filter.
        UpdateRapportTable.UpdateTable("Taxe_encaisAjust_calcule", "(O.`Code` = 'E' OR O.`Code` = 'M' OR O.`Code` = 'F' OR O.`Code` = 'T' OR O.`Code` = 'DIV' OR O.`Code` = 'J') AND IFNULL(O.Tax,`Ci`.`Tax`) = 'Cabinet'", UpdateRapportCol.Where)

        ' Filter for Taxe_Fact. Besides a 'Cabinet' tax owner, three conditions must all hold. The
        ' code is DEP, N, R, X or A. There is tax, or TypePol is 'A'. At least one of these is
        ' non-zero: gross plus MontantBrutNonComi, the four fee fields (NULLs as 0), FDMontant, or
        ' the rate. Example: a code N row with TypePol 'D' and MontantTaxe 0 is dropped, while the
        ' same row with TypePol 'A' and MontantBrut 100 is kept.
        UpdateRapportTable.UpdateTable("Taxe_Fact", "((O.`Code` = 'DEP' OR O.`Code` = 'N' OR O.`Code` = 'R' OR O.`Code` = 'X' OR O.`Code` = 'A') 
AND (O.MontantTaxe <> 0 OR O.TypePol='A')
AND ((O.MontantBrut + O.MontantBrutNonComi) <> 0 OR (IFNULL(O.Honoraire,0)+IFNULL(O.Hon1Montant,0)+IFNULL(O.Hon2Montant,0)+IFNULL(O.Hon3Montant,0))<>0 OR O.FDMontant<>0 OR O.TauxTaxe<>0)) 
AND IFNULL(O.Tax,`Ci`.`Tax`) = 'Cabinet'", UpdateRapportCol.Where)

        ' Select list for SommaireComptab. Invoice columns count only rows with LCSC.GroupFacture
        ' 1. Code DIV stays out of Hon and FraisDivers and is summed as Interets. Tax on TypePol
        ' 'A' rows goes to TPA_Paya when owed to 'Assureur', otherwise to TPA, NULL owner
        ' included. The Encaissement, Remboursement, NSF and Ajustement sums take their sign from
        ' LCSC.DebitCredit. Encaissement takes NSF 0 or 1; NSF 2 counts the full amount and is
        ' kept out of Ajustement; NSF 3 counts fees only. S.SomDeCompIncludeTransfert adds code T
        ' with sub-code E or M. Taux: commission 150 on gross 1000 gives 15.00.
        UpdateRapportTable.UpdateTable("SommaireComptab",
                                       "'' AS TEXT,
SUM(IF(LCSC.`GroupFacture` = 1, IF(O.TypePol = 'A',MontantBrut+MontantTaxe,0)+IF(O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe,0),0)) AS CAR_Fact,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantBrut`- MontantComiComp,0)) AS Prime,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantComiComp`,0)) AS MontantComiComp,
SUM(IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur' AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA_Paya,
SUM(IF((IFNULL(O.Tax, `Ci`.`Tax`) <> 'Assureur' OR IFNULL(O.Tax, `Ci`.`Tax`) IS NULL) AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA,
SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire),0)) AS Hon,
SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0),0)) AS HonByCies,
SUM(IF(O.`Code` <> 'DIV' AND O.NSF = 0 AND LCSC.`GroupFacture` = 1,O.FDMontant + O.FDMontantTaxe,0)) AS FraisDivers,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS CAR_Interets,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS Interets,
SUM(IF(LCSC.`Code` = 'ACP',O.`MontantBrut`,0)) AS Acompte,
SUM(IF((LCSC.`Code` IN ('E','F') OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'E',FALSE)) AND O.`NSF` <= 1,(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Encaissement,
SUM(IF((LCSC.`Code` IN ('E','F') OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'E',FALSE)) AND O.`NSF` <= 1,(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Encaissement,
SUM(IF((LCSC.`Code` IN ('E','F') OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'E',FALSE)) AND O.`NSF` <= 1, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Encaissement,
SUM(IF((LCSC.`Code` = 'M' OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'M',FALSE)),(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Remboursement,
SUM(IF((LCSC.`Code` = 'M' OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'M',FALSE)),(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Remboursement,
SUM(IF((LCSC.`Code` = 'M' OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'M',FALSE)), (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Remboursement,
SUM(IF(O.`NSF` = 2, (O.`MontantBrut` + O.`MontantTaxe` + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS NSF,
SUM(IF(O.`NSF` = 3, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`, 0)) AS Hon_NSF,
SUM(IF(O.`NSF` = 3 , (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_NSF,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Ajustement,
SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) AS AgenceDirect,
SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) AS Commission,
ROUND(SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) / SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) * 100,2) AS Taux,
SUM(IF( LCSC.`Code` IN('E','M','T','F'),`MontantTaxe` * -1,0)) AS PAYABLE_TPA,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDAssu`,0)) AS FDAssu,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDCab`+F.`FDProd`+F.`FDUser`+F.`FDSuc`+F.`FDAutre`,0)) AS FDAutre,
O.FKSuccursale AS ID",
UpdateRapportCol.SelectColumns)

        ' Select list for Payable_Ass, per operation. Payable is filled only for FKMode 1: company
        ' charges + tax owed to 'Assureur' + MontantBrut, minus commission unless
        ' Ci.IncCommissionPayable is set. Recevable is filled only for FKMode 2: Cabinet and
        ' producer charges + tax kept by 'Cabinet' + commission + Honoraire. Example in mode 1:
        ' charges 5, 'Assureur' tax 9, gross 100 and commission 15 give 99, or 114 when the flag
        ' is set. IsFacture is true for GroupFacture rows other than code J.
        UpdateRapportTable.UpdateTable("Payable_Ass", "O.PkOperation,
IF(LCSC.GroupFacture AND LCSC.`Code` <> 'J', TRUE, FALSE) AS IsFacture,
Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
O.`TauxComiComp` AS TauxComiComp,
`MontantComiComp`,
IF(Ci.FKMode = 1, IFNULL(SUM(VMTF.MtFDCie),0)+IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`), 0) AS Payable,
IF(Ci.FKMode = 2, IFNULL(SUM(VMTF.MtFDCabinet + VMTF.MtFDProd),0)+IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Cabinet', `MontantTaxe`, 0) + `MontantComiComp` + O.Honoraire, 0) AS Recevable,
O.Honoraire AS Honoraire,
IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0) AS HonoraireCie,
Ci.NomCourtFR, 
Ci.NomCourtEN,
Ci.FKRegroupementDeCies",
UpdateRapportCol.SelectColumns)

        ' Totals row for Payable_Ass. Text columns hold empty strings, and the FKFicheClient
        ' column carries COUNT(*), the number of rows summed. Payable and Recevable are built per
        ' row with the same FKMode split as the detail and then summed; TPA counts only tax owed
        ' to 'Assureur'. Example: two mode-2 rows with Recevable parts 30 and 45 give a footer
        ' Recevable of 75.
        UpdateRapportTable.UpdateTable("Payable_Ass", "COUNT(*) AS FKFicheClient, 
'' AS Cli_NomComplet, 
'' AS Cli_NomCompletInvert, 
'' AS NoPolice, 
'' AS Cl_DescCourtFR, 
'' AS Cl_DescCourtEN, 
'' AS G_DescCourtFR, 
'' AS G_DescCourtEN, 
'' AS LCSC_GroupeDescFR, 
'' AS LCSC_GroupeDescEN, 
'' AS DateEff, 
SUM(VMTF.MtFDCie) AS FraisDivers, 
SUM(IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0)) AS TPA, 
SUM(`MontantBrut`) AS MontantBrut, 
SUM(IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, 
'' AS TauxComiComp, 
SUM(`MontantComiComp`) AS MontantComiComp, 
SUM(IF(Ci.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable, 
SUM(IF(Ci.FKMode = 2, IFNULL(VMTF.MtFDCabinet + VMTF.MtFDProd,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Cabinet',`MontantTaxe`,0) + `MontantComiComp` + O.Honoraire,0)) AS Recevable, 
SUM(O.Honoraire) AS Honoraire, 
SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonoraireCie, 
'' AS NomCourtFR, 
'' AS NomCourtEN",
UpdateRapportCol.FooterSum)

        ' Select list for somprodass. Each measure is split by TypePol: 'A' goes to the _Agence
        ' columns and any other non-NULL value to _Direct. A NULL TypePol fails both tests and is
        ' counted in neither. ComiMoyenne is commission / gross × 100, rounded to two places, and
        ' 0 when the commission sum is 0 or NULL; commission 120 on gross 800 gives 15.00. The _AD
        ' columns add TypePol 'A' and 'D' only.
        UpdateRapportTable.UpdateTable("somprodass", "Ci.NomLongFR,
Ci.NomLongEN,
Ci.CodeAgent,
Ci.FKRegroupementDeCies,
Ci.FKSuccursale,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct,
SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD,
SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD",
UpdateRapportCol.SelectColumns)

        ' Totals row for somprodass, with blank text in the label columns and the same measures
        ' summed over all rows. ComiMoyenne is recomputed from the grand totals, so it is weighted
        ' by gross. Example: lines of 10 on 100 and 60 on 200 give 70 / 300 × 100 = 23.33, not the
        ' 20.00 average of their rates 10 and 30.
        UpdateRapportTable.UpdateTable("somprodass", "'' AS NomLongFR,  
'' AS NomLongEN,  
'' AS CodeAgent,  
'' AS FKRegroupementDeCies,  
'' AS FKSuccursale,  
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,  
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,  
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,  
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,  
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,  
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,  
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence,  
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,  
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,  
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,  
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,  
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,  
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,  
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,  
SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie,  
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,  
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct,  
SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD,  
SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD",
UpdateRapportCol.FooterSum)

        ' Select list for SomProdModule: the same _Agence/_Direct measures as somprodass, labelled
        ' by M.CodeModule and M.FkSuccursale instead of company columns, and without the _AD pair.
        ' Payable_Agence again deducts commission only when Ci.IncCommissionPayable is off.
        ' Example: gross 100, 'Assureur' tax 9, charges 5 and commission 15 give 99 with the flag
        ' off and 114 with it on.
        UpdateRapportTable.UpdateTable("SomProdModule", "M.CodeModule,
M.FkSuccursale,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct",
UpdateRapportCol.SelectColumns)

        ' Totals row for SomProdModule, with empty strings for the module and branch labels and
        ' the measures summed over every row. The two ComiMoyenne columns divide grand totals,
        ' which gives a gross-weighted rate, and fall back to 0 when the commission total is 0 or
        ' NULL.
        UpdateRapportTable.UpdateTable("SomProdModule", "'' AS CodeModule,
'' AS FkSuccursale,
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,
SUM(IF(O.TypePol = 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,
SUM(IF(O.TypePol <> 'A',IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,
SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie,
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct",
UpdateRapportCol.FooterSum)
    End Sub


End Module
