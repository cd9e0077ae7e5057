Partial Module Changement_1_18
    ''' <summary>
    ''' Applies this step's schema and data changes to the database one call at a time. The order
    ''' matters: the column added near the end of the method on DroitAdministrateurs is positioned
    ''' AFTER the `D_Gestion--MsgSystemAutoTache` column, which is created earlier in the same
    ''' method. The routines are not created here; each is only passed to AddToDictio under its
    ''' procedure name.
    ''' </summary>
    Private Sub ChangementMaxime_1_18_10()
        ' Syncs each producer's Code and Nom with the linked Employers row. Nom is first name and
        ' last name joined by a space after each is trimmed and NULL-defaulted, then trimmed
        ' again. For example, Prenom NULL and Nom ' ABC ' give TRIM(CONCAT('', ' ', 'ABC')) =
        ' 'ABC', with no leading space. The WHERE limits the write to rows that actually differ.
        ' Because <> against NULL yields NULL, a NULL on either side of a comparison does not by
        ' itself select the row.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE DroitProducteurs AS DP
JOIN Employers AS E
  ON E.`PKEmployer` = DP.`FKEmployer`
SET DP.`Code` = E.`CodeUtil`,
    DP.`Nom` = TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')), ' ', TRIM(IFNULL(E.Nom, ''))))
WHERE DP.`Code` <> E.`CodeUtil`
  OR DP.`Nom` <> TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')), ' ', TRIM(IFNULL(E.Nom, ''))));")
        ' Requests an index on the FKFileSansPapier column of AssoTacheSansPapier, using that same
        ' text for the index name argument.
        G_DBConnection.AddIndexToTable("AssoTacheSansPapier", "FKFileSansPapier", "FKFileSansPapier")
        ' New per-employee flag that defaults to 0, so existing employees start with it off.
        G_DBConnection.AddColumnToTable("EmployesPreference", "IntegrationTaskOnCall", "ALTER TABLE `EmployesPreference` ADD COLUMN `IntegrationTaskOnCall` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' The template has three placeholders: {0} is the French legend, {1} the English legend,
        ' and {2} the raw contents of the IN list. Callers must therefore pass {2} with the quotes
        ' already in place, such as "'surprime'". Every TachesPregenere row whose subtype carries
        ' one of those CodeType values receives the same pair of legends.
        Dim pReplace As String = "UPDATE TachesPregenere AS TP
JOIN TachesSousType AS TST
  ON TP.FKSousType = TST.PkSousType
SET TP.LegendeFR = '{0}', TP.LegendeEN = '{1}'
WHERE TST.CodeType IN ({2});"

        ' Only LegendeFR is named as the column argument, yet the SQL adds both LegendeFR and
        ' LegendeEN and then runs six UPDATEs, all in one concatenated text separated by vbCrLf.
        ' String.Format inserts argument values literally, so braces inside them stay as written.
        ' For example, the surcharge call produces SET TP.LegendeFR = '{0}: % de surprime||',
        ' TP.LegendeEN = '{0}: Overcharge %||' WHERE TST.CodeType IN ('surprime'). Each legend is
        ' a pipe-separated list of "{n}: label" entries, and the French and English lists keep the
        ' same positions.
        G_DBConnection.AddColumnToTable("TachesPregenere", "LegendeFR", String.Concat("ALTER TABLE `TachesPregenere`
  ADD COLUMN `LegendeFR` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  ADD COLUMN `LegendeEN` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL;
",
                                                       String.Format(pReplace, "{0}: Nom du client|{1}: Nº Police Evroren|", "{0}: Client name|{1}: Evroren policy Nº|", "'revision','resollicitation'"),
                                                       vbCrLf,
                                                       String.Format(pReplace, "{0}: % de surprime||", "{0}: Overcharge %||", "'surprime'"),
                                                       vbCrLf,
                                                       String.Format(pReplace, "{0}: Nom du client|{1}: Nº Police|{2}: Nom du Document", "{0}: Client name|{1}: Policy Nº|{2}: Document name", "'suivisFusionClient', 'suivisFusionAssureur'"),
                                                       vbCrLf,
                                                       String.Format(pReplace, "{0}: Type du téléchargement|{1}: Prime total|", "{0}: Download type|{1}: Full term premium|", "'download'"),
                                                       vbCrLf,
                                                       String.Format(pReplace, "{0}: Nom du document|{1}: Nº police Evroren|", "{0}: Document name|{1}: Evroren policy Nº|", "'eDocs'"),
                                                       vbCrLf,
                                                       String.Format(pReplace, "{0}: Nº client|{1}: Nº police Evroren|{2}: Nº police", "{0}: Client Nº|{1}: Evroren policy Nº|{2}: Policy Nº", "'Facturation'")), True, "DATABASE()")

        ' The column name contains "--", so it must stay backtick-quoted in every statement that
        ' uses it, including the later ALTER that places a column AFTER it.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--MsgSystemAutoTache", "ALTER TABLE `DroitAdministrateurs`
  ADD COLUMN `D_Gestion--MsgSystemAutoTache` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Creates the web account table and seeds it in the same SQL text. Every distinct address
        ' from active main eMail rows that contains an '@' becomes a UserName. UserPwd stays NULL
        ' and Actif takes its default of 1. DISTINCT keeps exact duplicate addresses from
        ' colliding on the UNIQUE index over UserName.
        G_DBConnection.CreateTableWhitSql("CompteWebClient", "CREATE TABLE `CompteWebClient` (
  `PKCompteWebClient` INT (11) NOT NULL AUTO_INCREMENT,
  `UserName` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  `UserPwd` VARBINARY (128),
  `Actif` TINYINT (1) DEFAULT 1,
  PRIMARY KEY (`PKCompteWebClient`),
  UNIQUE INDEX (`UserName`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO CompteWebClient (`UserName`)
(SELECT DISTINCT eMail
FROM eMail
WHERE Actif
  AND Main
  AND eMail LIKE '%@%');", "0", "DATABASE()")

        ' Changes AMF to an unsigned, nullable INT(11), after which negative values can no longer
        ' be stored in that column.
        G_DBConnection.AlterColumnToTable("CommProp", "AMF", "INT(11) UNSIGNED", "ALTER TABLE `CommProp` CHANGE `AMF` `AMF` INT (11) UNSIGNED NULL;", False)

        ' Each stored procedure is described by a Routine object (type, parameter text and body)
        ' and then registered by name through AddToDictio. A new instance is built before each
        ' one.
        Dim Routine As Routine
        Routine = New Routine()
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        ' The parameter list is stored with its surrounding parentheses, exactly as it appears in
        ' a procedure header.
        Routine.RoutineVariables = "(DateFile DATE, FKFileID INT)"
        ' Returns FileData from the monthly chunk table that holds the file. The table name is
        ' built as FilesSansPapierChunk plus '%Y_%m', meaning a four-digit year, an underscore and
        ' a two-digit month. Dynamic SQL through PREPARE is required because a table name cannot
        ' be a bound value. FKFileID is concatenated directly into the WHERE clause.
        Routine.RoutineDefinition = "BEGIN
	SET @pTableName = (SELECT CONCAT('FilesSansPapierChunk',DATE_FORMAT(DateFile,'%Y_%m')));
	SET @pRequete = CONCAT('SELECT FileData FROM ',@pTableName,' WHERE FileID = ',FKFileID);
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
END"
        AddToDictio("SP_V_WebDocumentSansPapier", Routine)

        Routine = New Routine()
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        Routine.RoutineVariables = "(FKCli INT, PKFicheClient INT)"
        ' Builds one ordered result that a web page renders as nested HTML for a client's policies
        ' whose FKStatusPolice is 3 or 4. Each branch joins a two-row derived table F, which turns
        ' every item into an opening row (DF 0) and a closing row. Profondeur is the sort key that
        ' places rows in nesting order. A policy opens at PoliceNum and closes at PoliceNum+1.
        ' Vehicle 3 of policy 2 opens at 2.003 and closes at 2.0031. Its drivers open at 2.00301,
        ' 2.00302 and 2.00303 and close 0.000001 later, so they fall inside the vehicle's div.
        Routine.RoutineDefinition = "BEGIN
 DECLARE pRequete TEXT;
 DECLARE OrderBy TEXT;
 DECLARE InfoPolice TEXT;
 DECLARE InfoVehicule TEXT;
 DECLARE InfoCondPrinc TEXT;
 DECLARE InfoCondOcc TEXT;
 DECLARE InfoCondExclut TEXT;
 DECLARE InfoHabitation TEXT;
 DECLARE InfoDocument TEXT;  
 DECLARE InfoQuestionnaire TEXT;  

SET InfoPolice = CONCAT(""SELECT cast(P.PoliceNum+F.DF as DECIMAL(20,18)) AS Profondeur, 
			P.FKFicheClient, 
			P.PoliceNum, 
			P.NoPolice, 
			CONCAT(C.DescCourtFR, ' - ',P.NoPolice) AS DescCourtFR, 
			CONCAT(C.DescCourtEN, ' - ',P.NoPolice) AS DescCourtEN, 
			CONCAT('Colaps',P.FKFicheClient, '-',P.PoliceNum) AS ColColapse, 
			'' AS TagInfo,
			REPLACE(REPLACE(F.HTML,'!content',CONCAT('Colaps',P.FKFicheClient, '-',P.PoliceNum)),'&',C.DescCourtFR) AS HTML
			FROM Polices AS P
			JOIN Classes AS C
			  ON C.PKClasse = P.FKClasse
			join (SELECT 0 as DF,'<div class=& data-toggle=""""collapse"""" data-target=""""#!content"""">?<div class=""""no-collapsable collapse in"""" id=""""!content"""">\n\r' as HTML union SELECT 1 AS DF, '</div></div>\n\r' as HTML) as F
			WHERE P.FKStatusPolice IN (3,4)
			AND P.FKFicheClient = "", PKFicheClient);

 SET InfoHabitation = CONCAT(""SELECT HE.NoPolice + HE.NoEmplacement/1000 + F.DF AS Profondeur, 
				HE.FKFicheClient, 
				HE.NoPolice, 
				HE.NoEmplacement, 
				CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')), 
				CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')), 
				'' AS ColColapse, 
				'' AS TagInfo,
				F.HTML 
				FROM HabiEmplacements AS HE
				JOIN (SELECT 0 as DF,'   <div>?\n\r' as HTML union SELect 1/10000 AS DF, '</div>\n\r' as HTML) AS F
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence
				      FROM HabiEmplacements
				      GROUP BY FKFicheClient, NoPolice) AS Sec
				  ON Sec.DLSequence = HE.DLSequence
				  AND Sec.FKFicheClient = HE.FKFicheClient
				  AND Sec.NoPolice = HE.NoPolice
				JOIN Polices AS P
				  ON P.FKFicheClient = HE.FKFicheClient
				  AND P.PoliceNum = HE.NoPolice
				WHERE P.FKStatusPolice IN (3,4)
				AND P.FKFicheClient = "", PKFicheClient);
		
SET InfoVehicule = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000 + F.DF AS Profondeur, 
				AV.FKFicheClient, 
				AV.NoPolice, 
				VehNo, 
				CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')), 
				CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')), 
				'' AS ColColapse, 
				'' AS TagInfo,
				F.HTML
				FROM AutoVehicules AS AV
				JOIN (SELECT 0 as DF,'   <div>?\n\r' as HTML union SELect 1/10000 AS DF, '   </div>\n\r' as HTML) AS F
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence
					FROM AutoVehicules
					GROUP BY FKFicheClient, NoPolice) AS Sec
				  ON Sec.DLSequence = AV.DLSequence
				  AND Sec.FKFicheClient = AV.FKFicheClient
				  AND Sec.NoPolice = AV.NoPolice
				JOIN Polices AS P
				  ON P.FKFicheClient = AV.FKFicheClient
				  AND P.PoliceNum = AV.NoPolice
				WHERE P.FKStatusPolice IN (3,4)
				  AND P.FKFicheClient = "", PKFicheClient);


 SET InfoCondPrinc = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000 +0.00001 + F.DF as Profondeur, 
				AV.FKFicheClient, 
				AV.NoPolice, 
				CONCAT(AV.VehNo,'.1'), 
				CONCAT('Conducteur principal: ',AC.CondNom), 
				CONCAT('Principal driver: ',AC.CondNom), 
				'' AS ColColapse, 
				'' AS TagInfo,
				F.HTML
				FROM AutoVehicules AS AV
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F
				JOIN AutoConducteurs AS AC
				  ON AC.FKFicheClient = AV.FKFicheClient
				  AND AC.NoPolice = AV.NoPolice
				  AND AC.DLSequence = AV.DLSequence
				  AND AC.NoCond = AV.NoCondPrinc
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence
					FROM AutoVehicules
					GROUP BY FKFicheClient, NoPolice) AS Sec
				  ON Sec.DLSequence = AV.DLSequence
				  AND Sec.FKFicheClient = AV.FKFicheClient
				  AND Sec.NoPolice = AV.NoPolice
				JOIN Polices AS P
				  ON P.FKFicheClient = AV.FKFicheClient
				  AND P.PoliceNum = AV.NoPolice
				WHERE P.FKStatusPolice IN (3,4)
				  AND P.FKFicheClient = "", PKFicheClient);
				
 SET InfoCondOcc = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000  +0.00002 + F.DF as Profondeur, 
				AV.FKFicheClient, 
				AV.NoPolice, 
				CONCAT(AV.VehNo,'.2'), CONCAT('Conducteur occasionnel: ',AC.CondNom), 
				CONCAT('Ocasional driver: ',AC.CondNom), 
				'' AS ColColapse, 
				'' AS TagInfo,
				F.HTML
				FROM AutoVehicules AS AV
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F
				JOIN AutoConducteurs AS AC
				  ON AC.FKFicheClient = AV.FKFicheClient
				  AND AC.NoPolice = AV.NoPolice
				  AND AC.DLSequence = AV.DLSequence
				  AND AC.NoCond IN (IFNULL(AV.NoCondOcc1,0),IFNULL(AV.NoCondOcc2,0),IFNULL(AV.NoCondOcc3,0))
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence
					FROM AutoVehicules
					GROUP BY FKFicheClient, NoPolice) AS Sec
				  ON Sec.DLSequence = AV.DLSequence
				  AND Sec.FKFicheClient = AV.FKFicheClient
				  AND Sec.NoPolice = AV.NoPolice
				JOIN Polices AS P
				  ON P.FKFicheClient = AV.FKFicheClient
				  AND P.PoliceNum = AV.NoPolice
				WHERE P.FKStatusPolice IN (3,4)
				  AND P.FKFicheClient = "", PKFicheClient);

 SET InfoCondExclut = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000  +0.00003 + F.DF as Profondeur, 
				AV.FKFicheClient, 
				AV.NoPolice, 
				CONCAT(AV.VehNo,'.3'), 
				CONCAT('Conducteur exclut: ',AC.CondNom), 
				CONCAT('Excluded driver: ',AC.CondNom), 
				'' AS ColColapse, 
				'' AS TagInfo,
				F.HTML
				FROM AutoVehicules AS AV
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F
				JOIN AutoConducteurs AS AC
				  ON AC.FKFicheClient = AV.FKFicheClient
				  AND AC.NoPolice = AV.NoPolice
				  AND AC.DLSequence = AV.DLSequence
				  AND AC.NoCond = AV.NoCondSec
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence
					FROM AutoVehicules
					GROUP BY FKFicheClient, NoPolice) AS Sec
				  ON Sec.DLSequence = AV.DLSequence
				  AND Sec.FKFicheClient = AV.FKFicheClient
				  AND Sec.NoPolice = AV.NoPolice
				JOIN Polices AS P
				  ON P.FKFicheClient = AV.FKFicheClient
				  AND P.PoliceNum = AV.NoPolice
				WHERE P.FKStatusPolice IN (3,4)
				  AND P.FKFicheClient = "", PKFicheClient);

 SET InfoDocument = CONCAT(""SELECT W.FKPolice + 0.9 AS Profondeur, 
				W.FKFicheClient, 
				W.FKPolice,
				'', 
				concat('   <a href=\""showfile.php?fid=', FSP.FileID, '&file=''',FSP.FileName , '''&fdate=', FSP.FilesDate, '&ftype=', 'application/pdf', '\"">',FSP.FileName , '</a>') AS DescFR,
				concat('   <a href=\""showfile.php?fid=', FSP.FileID, '&file=''',FSP.FileName , '''&fdate=', FSP.FilesDate, '&ftype=', 'application/pdf', '\"">',FSP.FileName , '</a>') AS DescEN,
				'' AS ColColapse, 
				'' AS TagInfo,
				'?' AS HTML
				FROM WebDocumentClient AS W
				JOIN FilesSansPapier AS FSP
				  ON W.FKFicheClient = FSP.FKFicheClient
				  AND W.FKPolice = FSP.FKPolice
				  AND W.FileID = FSP.FileID
				  AND W.FileDate = FSP.FilesDate
				JOIN Polices AS P
				  ON P.FKFicheClient = W.FKFicheClient
				  AND P.PoliceNum = W.FKPolice
				WHERE P.FKStatusPolice IN (3,4)
				AND P.FKFicheClient = "", PKFicheClient,"" GROUP BY W.PKWebDocumentClient "");

SET InfoQuestionnaire= CONCAT(""SELECT cast(P.PoliceNum+0.0000001 as DECIMAL(20,18)) AS Profondeur, 
			P.FKFicheClient, 
			P.PoliceNum, 
			P.NoPolice, 
			CONCAT('<form method=""""post"""" class=""""defaultCol"""" action=""""AssurerQuestion.php"""">',
				'<input type=""""hidden"""" name=""""FKFicheClient"""" value=' ,P.FKFicheClient, '>',
				'<input type=""""hidden"""" name=""""PoliceNum"""" value=' ,P.PoliceNum, '>',
				GROUP_CONCAT('<button  class=""""btn btn-primary"""" name=""""FKQuestionnaire"""" value=' ,WQ.PKQuestionnaire, '>' ,WQ.NomFR, '</button>' ORDER BY WQ.NomFR SEPARATOR ''),
				'</form>') AS DescCourtFR, 
			CONCAT('<form method=""""post"""" class=""""defaultCol"""" action=""""AssurerQuestion.php"""">',
				'<input type=""""hidden"""" name=""""FKFicheClient"""" value=' ,P.FKFicheClient, '>',
				'<input type=""""hidden"""" name=""""PoliceNum"""" value=' ,P.PoliceNum, '>',
				GROUP_CONCAT('<button  class=""""btn btn-primary"""" name=""""FKQuestionnaire"""" value=' ,WQ.PKQuestionnaire, '>' ,WQ.NomEN, '</button>' ORDER BY WQ.NomFR SEPARATOR ''),
				'</form>') AS DescCourtEN, 
			'' AS ColColapse, 
			'' AS TagInfo,
			'?' AS HTML
			FROM Polices AS P
			JOIN `WebZoneClientQuestionnaire` AS WQ
			  ON WQ.`FKQuestionnaireType` = P.`FKClasse`
			WHERE P.FKStatusPolice IN (3,4)
			AND P.FKFicheClient = "", PKFicheClient, "" GROUP BY P.FKFicheClient, P.PoliceNum"");
							  
 SET OrderBy = "" ORDER BY FKFicheClient, PoliceNum, Profondeur "";

 SET @pRequete = CONCAT(InfoPolice, "" UNION "",InfoVehicule, "" UNION "",InfoCondPrinc, "" UNION "",InfoCondOcc, "" UNION "",InfoCondExclut, "" UNION "", InfoDocument, "" UNION "",InfoHabitation, "" UNION "", InfoQuestionnaire);
 SET @pRequete = CONCAT('SELECT FKFicheClient, PoliceNum, Profondeur, REPLACE(HTML,''?'',DescCourtFR) AS HTMLFR, ColColapse FROM (',@pRequete ,') AS DTA ', OrderBy);

 PREPARE stmt FROM @pRequete;
 EXECUTE stmt;
 DEALLOCATE PREPARE stmt;
END"
        ' Further details of SP_WebAssurerDetailInfo: the UNION's column names come from
        ' InfoPolice, so every branch's fifth column is read as DescCourtFR. The outer REPLACE
        ' puts that text in place of the '?' in each opening template, while closing templates
        ' contain no '?' and show nothing. The Sec subquery keeps only the highest DLSequence per
        ' client and policy, so only the latest version of vehicles, drivers and locations
        ' appears. Documents sit at PoliceNum+0.9, which places them inside the policy before its
        ' close. The questionnaire form sits at PoliceNum+0.0000001, just after the policy opens.
        ' Occasional drivers match NULL slots as NoCond 0. Plain UNION also removes identical
        ' rows.
        AddToDictio("SP_WebAssurerDetailInfo", Routine)

        ' Creates the reset-request table. FKCompteWebClient has no foreign key constraint,
        ' CreatedDate is filled automatically, and SentError accepts only 'Error', 'Sent' or NULL.
        ' The table's AUTO_INCREMENT counter starts at 3.
        G_DBConnection.CreateTableWhitSql("CompteWebResset", "CREATE TABLE `CompteWebResset` (
  `PKCompteWebResset` int(11) NOT NULL AUTO_INCREMENT,
  `FKCompteWebClient` int(11) DEFAULT NULL,
  `CreatedDate` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  `SentError` enum('Error','Sent') COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKCompteWebResset`)
) ENGINE=InnoDB AUTO_INCREMENT=3 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

        ' Adds FKClient and backfills it in the same SQL text from the matching future address
        ' change. The inner JOIN leaves FKClient NULL on rows whose
        ' FKClientChangementAdresseFuture has no match.
        G_DBConnection.AddColumnToTable("ClientOldAdress", "FKClient", "ALTER TABLE `ClientOldAdress` ADD COLUMN `FKClient` INT (11) NULL AFTER `FKClientChangementAdresseFuture`;
UPDATE `ClientOldAdress` AS COA
JOIN `ClientChangementAdresseFuture` AS CCAF
  ON CCAF.PKClientChangementAdresseFuture = COA.FKClientChangementAdresseFuture
 SET COA.FKClient = CCAF.FKClient;", True, "DATABASE()")

        Routine = New Routine()
        Routine.ChangeTab = False
        Routine.RoutineType = e_RoutineType.StoredProc
        Routine.RoutineVariables = "(pFicheClient INT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' Returns a client's operation history with a caller-chosen select list. A blank or
        ' whitespace-only pChamps falls back to pChampsDefault. pGroup and pOrder are appended
        ' verbatim after the WHERE, so callers must pass complete "GROUP BY ..." and "ORDER BY
        ' ..." text, or an empty string. TempFactureUnique is grouped to one row per client,
        ' policy and invoice, so the LEFT JOIN for CodeImp cannot multiply Operation rows and
        ' inflate the SUMs. The table is dropped before it is created, which clears any copy left
        ' in the session, and dropped again at the end.
        Routine.RoutineDefinition = "BEGIN  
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
	IF(MAX(IFNULL(`O`.`FkDownload`,0))>0 OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` "";  
  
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
        ' Notes on the Debit and Credit columns of SP_V_HistoriqueSomme: the net amount is gross
        ' plus tax (counted as 0 when TypePol is 'D' with codes N, P, Q, R, X, A or DEP, or for
        ' ACP and PRE), plus fees not paid by the company, plus FDMontant. For example, 100 + 15 +
        ' 10 + 0 = 125 gives Debit 125.00 and Credit NULL. A net of -50 gives Debit NULL and
        ' Credit 50.00, because Credit is negated. DUP rows and the excluded code cases leave both
        ' NULL.
        AddToDictio("SP_V_HistoriqueSomme", Routine)

        ' Must run after the earlier call that adds `D_Gestion--MsgSystemAutoTache`, because this
        ' ALTER places the new column AFTER it.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--SeparatorTask", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--SeparatorTask` TINYINT (1) DEFAULT 0 NULL AFTER `D_Gestion--MsgSystemAutoTache`;", True, "DATABASE()")
        ' The new columns are chained with AFTER, so each one must follow a column defined earlier
        ' in the same statement. Only TaskSeperateText is passed as the column argument, although
        ' five columns are added.
        G_DBConnection.AddColumnToTable("Cabinets", "TaskSeperateText", "ALTER TABLE `Cabinets`
  ADD COLUMN `TaskSeperateText` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  ADD COLUMN `TaskSeperateShowDate` TINYINT (1) DEFAULT 0 NULL AFTER `TaskSeperateText`,
  ADD COLUMN `TaskSeperateDateFormat` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `TaskSeperateShowDate`,
  ADD COLUMN `TaskSeperateShowEmploye` TINYINT (1) DEFAULT 0 NULL AFTER `TaskSeperateDateFormat`,
  ADD COLUMN `TaskSeperateAppendStart` TINYINT (1) DEFAULT 0 NULL AFTER `TaskSeperateShowEmploye`;", True, "DATABASE()")
    End Sub


End Module
