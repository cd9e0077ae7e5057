''' <summary>
''' Prepares the database side of the SMS feature and registers three SMS stored procedures with the
''' caller. Changement keeps a reference to the caller's routine dictionary in dictioRoutine, runs
''' SMSChange, which issues every table, column, index, trigger, seed and report step through
''' G_DBConnection, and then runs SPChange, which only builds Routine objects and hands them to
''' AddToDictio without touching the database. The three procedure bodies share one pattern: collect
''' the wanted SMSConvo keys in the session temporary table SMSEmployer, then run a prepared SELECT
''' that joins those keys back to SMSConvo and the contact tables for display. They differ in which
''' phone and sending-number pairs they keep, and in whether they take the newest or the oldest
''' message of each pair.
''' </summary>
Module ChangementSMS
    ''' <summary>
    ''' Stays Nothing until Changement assigns it, so calling AddToDictio before that throws
    ''' NullReferenceException.
    ''' </summary>
    Dim dictioRoutine As Dictionary(Of String, mEvroren.Routine)
    ''' <summary>
    ''' Schema changes run first because the routine bodies registered next read columns such as
    ''' DefaultNumFrom and JustGotAssigned, which SMSChange adds.
    ''' </summary>
    Public Sub Changement(ByRef dictRout As Dictionary(Of String, mEvroren.Routine))
        ' Dictionary is a reference type, so the field holds the caller's own instance. Every
        ' AddToDictio call below writes into the dictionary the caller passed, and a later
        ' Changement call simply points the field at a new one.
        dictioRoutine = dictRout
        ' Nothing here catches exceptions, so an exception thrown by a schema step leaves
        ' Changement before SPChange runs, and the dictionary then receives none of the three
        ' routines.
        SMSChange()
        ' SPChange makes no database call itself, so the procedures reach the caller only as
        ' dictionary entries.
        SPChange()

    End Sub
    ''' <summary>
    ''' An existing key is overwritten, so the last registration under a name wins.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As mEvroren.Routine)
        ' ContainsKey throws ArgumentNullException for a Nothing key. Every caller in this module
        ' passes a string literal, so that path is not taken here.
        If dictioRoutine.ContainsKey(KeyItem) Then
            dictioRoutine(KeyItem) = ValueItem
        Else
            ' Add throws ArgumentException on a key that already exists, which is why the
            ' ContainsKey test comes first.
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub
    ''' <summary>
    ''' Each procedure body is MySQL text held in a VB string, so every double quote inside it is
    ''' doubled. SMSEmployer is dropped both at the start and at the end of each body, so a
    ''' procedure never reads rows another call left in the same session. MySQL temporary tables
    ''' belong to one connection, so concurrent sessions do not share the table.
    ''' </summary>
    Private Sub SPChange()
        ' SP_V_SMSAsigned returns one row for each phone and sending-number pair that pEmployer
        ' follows, built from the newest inserted message of that pair and ordered by UpdateDate
        ' ascending. The final SELECT is assembled with CONCAT and run through PREPARE, which in
        ' MySQL accepts only a literal or a user variable, so the text is copied into @pRequete
        ' first.
        Dim pmRoutine As New mEvroren.Routine
        pmRoutine.ChangeTab = False
        pmRoutine.RoutineType = e_RoutineType.StoredProc
        ' In every body, DisplayName takes the first and last name separately from the
        ' employer-specific SMSContact row (SCT), falls back to the shared row with FKEmployer 0
        ' (SCA), and then to ''. It then formats characters 3 to 12 of the phone. For example, a
        ' PhoneNumber of +15145550123 with no contact gives TRIM('  (514)555-0123'), which is
        ' (514)555-0123.
        pmRoutine.RoutineVariables = "(pEmployer INT, pDateVerif DATETIME)"
        ' MAX(PKSMSConvo) keeps only the newest message row for each phone and sending-number
        ' pair. The join on DateFrom ignores messages older than the follow row.
        pmRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	DROP TEMPORARY TABLE IF EXISTS SMSEmployer;
	CREATE TEMPORARY TABLE IF NOT EXISTS `SMSEmployer`(  
						  `PKSMSEmployer` INT(11),
						  `PKSMSNumberFollowed` INT(11),
						  INDEX (`PKSMSEmployer`)
						) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	
	TRUNCATE SMSEmployer;
	
	INSERT INTO SMSEmployer
	(SELECT MAX(PKSMSConvo), PKSMSNumberFollowed
	FROM SMSConvo AS SC
	JOIN SMSNumberFollowed AS SNF
	  ON SNF.`NoTelephone` = SC.`PhoneNumber`
	  AND SNF.`DefaultNumFrom` = SC.`NumberUsed`
	  AND SC.`UpdateDate` >= SNF.`DateFrom`
	WHERE SNF.`FKEmployer` = pEmployer
	  AND (SC.UpdateDate > pDateVerif OR SNF.JustGotAssigned)
	  AND SNF.`Actif`
	GROUP BY SC.PhoneNumber, SC.NumberUsed);
	
	UPDATE SMSNumberFollowed
	SET JustGotAssigned = 0
	WHERE JustGotAssigned = 1
	  AND FKEmployer = pEmployer;
	
	SET pChampsDefault = ""SC.PhoneNumber, 
			       SC.From,
			       SC.Conversation, 
                  TRIM(CONCAT(TRIM(IFNULL(SCT.Prenom,IFNULL(SCA.Prenom,''))), ' ', TRIM(IFNULL(SCT.Nom,IFNULL(SCA.Nom,''))),' (', SUBSTRING(SC.`PhoneNumber`,3,3),')',SUBSTRING(SC.`PhoneNumber`,6,3),'-',SUBSTRING(SC.`PhoneNumber`,9,4))) AS DisplayName,
			       SC.UpdateDate,
			       SE.PKSMSNumberFollowed"";
	SET pRequete = CONCAT(""FROM SMSConvo AS SC
			JOIN SMSEmployer AS SE
			  ON SE.PKSMSEmployer = SC.PKSMSConvo
           LEFT JOIN SMSContact AS SCT
             ON SCT.PhoneNumber = SC.`PhoneNumber`
             AND SCT.FKEmPloyer = "",pEmployer,""
           LEFT JOIN SMSContact AS SCA
             ON SCA.PhoneNumber = SC.`PhoneNumber`
             AND SCA.FKEmPloyer = 0
			ORDER BY UpdateDate"");
	SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete);
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
	DROP TEMPORARY TABLE IF EXISTS SMSEmployer;
END"

        ' In SP_V_SMSAsigned a pair qualifies when a message is newer than pDateVerif or the
        ' follow row has JustGotAssigned set, so a newly assigned number appears even without
        ' recent traffic. The UPDATE that clears JustGotAssigned for pEmployer runs after the
        ' INSERT has read it, so one call reports such a pair and later calls fall back to the
        ' date test. Swapping the two steps would drop the pair. Calling the procedure therefore
        ' writes to SMSNumberFollowed.
        AddToDictio("SP_V_SMSAsigned", pmRoutine)

        ' A new Routine object is needed for each registration. The dictionary stores the
        ' reference, so reusing the first object would leave all three keys pointing at the last
        ' definition.
        pmRoutine = New mEvroren.Routine
        ' SP_V_SMSOther returns, for the sending number pDefaultNum, the newest inserted message
        ' newer than pDateVerif of each pair that another employee actively follows. It adds that
        ' follower's FKEmployer to the columns. Unlike SP_V_SMSAsigned, it has no JustGotAssigned
        ' bypass and runs no UPDATE.
        pmRoutine.ChangeTab = False
        pmRoutine.RoutineType = e_RoutineType.StoredProc
        ' VARCHAR(15) matches the width of SMSConvo.NumberUsed and SMSConfig.DefaultNumFrom.
        pmRoutine.RoutineVariables = "(pEmployer INT, pDateVerif DATETIME, pDefaultNum VARCHAR(15))"
        ' Lists conversations on pDefaultNum that another employee actively follows. The SNFM
        ' self-join finds pEmployer's own active follow row, and SNFM.PKSMSNumberFollowed IS NULL
        ' keeps only the pairs without one.
        pmRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	DROP TEMPORARY TABLE IF EXISTS SMSEmployer;
	CREATE TEMPORARY TABLE IF NOT EXISTS `SMSEmployer`(  
						  `PKSMSEmployer` INT(11),
						  `FKEmployer` INT(11),
						  `PKSMSNumberFollowed` INT(11),
						  INDEX (`PKSMSEmployer`)
						) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	
	TRUNCATE SMSEmployer;
	
	INSERT INTO SMSEmployer
	(SELECT MAX(PKSMSConvo), SNF.FKEmployer, SNF.PKSMSNumberFollowed
	FROM SMSConvo AS SC
	JOIN SMSNumberFollowed AS SNF
	  ON SNF.`NoTelephone` = SC.`PhoneNumber`
	  AND SNF.`DefaultNumFrom` = SC.`NumberUsed`
	  AND SC.`UpdateDate` >= SNF.`DateFrom`
	  AND DefaultNumFrom = pDefaultNum
	LEFT JOIN SMSNumberFollowed AS SNFM
	  ON SNFM.`NoTelephone` = SNF.`NoTelephone`
	  AND SNFM.`DefaultNumFrom` = SNF.`DefaultNumFrom`
	  AND SNFM.`Actif`
	  AND SNFM.`FKEmployer` = pEmployer
	WHERE SC.UpdateDate > pDateVerif
	  AND SNF.`Actif`
	  AND SNFM.`PKSMSNumberFollowed` IS NULL 
	GROUP BY SC.PhoneNumber, SC.NumberUsed);
	
	SET pChampsDefault = ""SC.PhoneNumber, 
			       SC.From,
			       SC.Conversation, 
                   TRIM(CONCAT(TRIM(IFNULL(SCT.Prenom,IFNULL(SCA.Prenom,''))), ' ', TRIM(IFNULL(SCT.Nom,IFNULL(SCA.Nom,''))),' (', SUBSTRING(SC.`PhoneNumber`,3,3),')',SUBSTRING(SC.`PhoneNumber`,6,3),'-',SUBSTRING(SC.`PhoneNumber`,9,4))) AS DisplayName,
			       SC.UpdateDate,
			       SE.FKEmployer,
			       SE.PKSMSNumberFollowed"";
	SET pRequete = CONCAT(""FROM SMSConvo AS SC
			JOIN SMSEmployer AS SE
			  ON SE.PKSMSEmployer = SC.PKSMSConvo
            LEFT JOIN SMSContact AS SCT
              ON SCT.PhoneNumber = SC.`PhoneNumber`
              AND SCT.FKEmPloyer = "",pEmployer,""
            LEFT JOIN SMSContact AS SCA
              ON SCA.PhoneNumber = SC.`PhoneNumber`
              AND SCA.FKEmPloyer = 0
			ORDER BY UpdateDate"");
	SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete);
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
	DROP TEMPORARY TABLE IF EXISTS SMSEmployer;
END"

        ' The pDefaultNum test sits in the ON clause of the inner join, where it filters just as a
        ' WHERE test would. SNFM inherits that number through its match on SNF.DefaultNumFrom. An
        ' inactive follow row of pEmployer does not match SNFM, so a pair that pEmployer once
        ' followed is still listed when another employee follows it actively.
        AddToDictio("SP_V_SMSOther", pmRoutine)

        ' SP_V_SMSUnasigned takes MIN(PKSMSConvo), the first inserted qualifying message of each
        ' pair, rather than the newest. With qualifying keys 10, 12 and 15 for one pair, the row
        ' shown is 10, so its Conversation is the opening message after pDateVerif.
        pmRoutine = New mEvroren.Routine
        pmRoutine.ChangeTab = False
        pmRoutine.RoutineType = e_RoutineType.StoredProc
        ' Unlike the other two bodies, the follow lookup here ignores Actif and DateFrom. Any
        ' follow row hides a message that is not later than its DateTo. A follow closed with a
        ' DateTo of yesterday leaves today's messages on that pair unmatched, so the pair is
        ' listed again. SC.NumberUsed = pDefaultNum is never true for a NULL NumberUsed, so such
        ' messages are never returned, and a NULL pDefaultNum returns no rows.
        pmRoutine.RoutineVariables = "(pEmployer INT, pDateVerif DATETIME, pDefaultNum VARCHAR(15))"
        ' Keeps the pairs that no follow row covers. A follow row covers a message when the phone
        ' and sending number match, with NULL numbers compared as '', and the message is not later
        ' than DateTo, or than NOW() when DateTo is NULL.
        pmRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	DROP TEMPORARY TABLE IF EXISTS SMSEmployer;
	CREATE TEMPORARY TABLE IF NOT EXISTS `SMSEmployer`(  
						  `PKSMSEmployer` INT(11),
						  INDEX (`PKSMSEmployer`)
						) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
	
	TRUNCATE SMSEmployer;
	
	INSERT INTO SMSEmployer
	(SELECT MIN(PKSMSConvo)
	FROM SMSConvo AS SC
	LEFT JOIN SMSNumberFollowed AS SNF
	  ON SNF.`NoTelephone` = SC.`PhoneNumber`
	  AND IFNULL(SNF.`DefaultNumFrom`,'') = IFNULL(SC.`NumberUsed`,'')
	  AND SC.`UpdateDate` <= IFNULL(SNF.`DateTo`,NOW())
	WHERE SC.UpdateDate > pDateVerif
	  AND SNF.`PKSMSNumberFollowed` IS NULL
	  AND SC.NumberUsed = pDefaultNum
	GROUP BY SC.PhoneNumber, SC.NumberUsed);

	SET pChampsDefault = ""SC.PhoneNumber,
			       SC.From,
			       SC.From,
			       SC.Conversation,
			       TRIM(CONCAT(TRIM(IFNULL(SCT.Prenom,IFNULL(SCA.Prenom,''))), ' ', TRIM(IFNULL(SCT.Nom,IFNULL(SCA.Nom,''))),' (', SUBSTRING(SC.`PhoneNumber`,3,3),')',SUBSTRING(SC.`PhoneNumber`,6,3),'-',SUBSTRING(SC.`PhoneNumber`,9,4))) AS DisplayName,
			       SC.UpdateDate,
			       SC.NumberUsed"";
	SET pRequete = CONCAT(""FROM SMSConvo AS SC
			JOIN SMSEmployer AS SE
			  ON SE.PKSMSEmployer = SC.PKSMSConvo
			LEFT JOIN SMSContact AS SCT
			  ON SCT.PhoneNumber = SC.`PhoneNumber`
			  AND SCT.FKEmPloyer = "",pEmployer,""
			LEFT JOIN SMSContact AS SCA
			  ON SCA.PhoneNumber = SC.`PhoneNumber`
			  AND SCA.FKEmPloyer = 0
			ORDER BY UpdateDate"");
	SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete);
	PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
	DROP TEMPORARY TABLE IF EXISTS SMSEmployer;
END"

        ' The result carries NumberUsed instead of a follow key, because no follow row matches the
        ' messages kept here.
        AddToDictio("SP_V_SMSUnasigned", pmRoutine)

    End Sub
    ''' <summary>
    ''' Each step passes the table and the column, index or trigger name alongside its SQL. Several
    ''' ALTER statements use AFTER to name a column that an earlier step adds, so a new step belongs
    ''' at the end or after the step that creates the column it names.
    ''' </summary>
    Private Sub SMSChange()
        ' One row links an employee (FKEmployer) to a phone number. The follow-based procedures
        ' count only messages whose UpdateDate is at or after DateFrom, which defaults to the
        ' insert time. The reports treat a NULL DateTo as a conversation still open. The table is
        ' created without DefaultNumFrom, which a later step adds.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSNumberFollowed",
                                                  "CREATE TABLE `SMSNumberFollowed` (
  `PKSMSNumberFollowed` int(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` int(11) DEFAULT NULL,
  `NoTelephone` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `DateFrom` timestamp NULL DEFAULT CURRENT_TIMESTAMP,
  `DateTo` datetime DEFAULT NULL,
  `Actif` tinyint(1) DEFAULT '1',
  PRIMARY KEY (`PKSMSNumberFollowed`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci",
                                                  "0",
                                                  "DATABASE()")

        ' DefaultNumFrom here has the same VARCHAR(15) width as the procedures' pDefaultNum. Each
        ' row inserted into this table after the trigger step runs fires SMSConfig_AfterInsert.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSConfig",
                                                  "CREATE TABLE `SMSConfig` (
  `PKSMSConfig` int(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` int(11) DEFAULT NULL,
  `DefaultNumFrom` varchar(15) COLLATE utf8_unicode_ci DEFAULT NULL,
  `sID` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Token` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL,
  `WebPage` varchar(255) COLLATE utf8_unicode_ci DEFAULT NULL,
  PRIMARY KEY (`PKSMSConfig`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci",
                                                  "0",
                                                  "DATABASE()")


        ' PKSMSConvo grows with each insert, which lets MAX and MIN in the procedures pick the
        ' last and first inserted message of a pair. The reports treat a row whose From equals
        ' PhoneNumber as incoming ('Entrant') and any other row as outgoing ('Sortant').
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSConvo",
                                                  "CREATE TABLE `SMSConvo` (
  `PKSMSConvo` int(11) NOT NULL AUTO_INCREMENT,
  `PhoneNumber` varchar(15) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NumberUsed` varchar(15) COLLATE utf8_unicode_ci DEFAULT NULL,
  `From` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Conversation` text COLLATE utf8_unicode_ci,
  `UpdateDate` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  `RawData` text COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKSMSConvo`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci",
                                                  "0",
                                                  "DATABASE()")

        ' Each row holds one attachment in Chunk for the SMSConvo row named by FKSMSConvo. The
        ' reports join on that key to list attachments beside the messages. MEDIUMBLOB caps a
        ' chunk at about 16 MB.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSImage",
                                                  "CREATE TABLE `SMSImage` (
  `PKSMSImage` int(11) NOT NULL AUTO_INCREMENT,
  `FKSMSConvo` int(11) DEFAULT NULL,
  `FileTypeHTML` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FileSize` int(9) DEFAULT NULL,
  `Chunk` mediumblob,
  `Visione` tinyint(1) DEFAULT '0',
  PRIMARY KEY (`PKSMSImage`)
) ENGINE=InnoDB AUTO_INCREMENT=14 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci",
                                                  "0",
                                                  "DATABASE()")

        ' One statement adds both SMSSeeUnasigned and SMSSeeOthers under the single name
        ' SMSSeeUnasigned. The AccesSMS step places its column after SMSSeeOthers, so this step
        ' comes first.
        mEvroren.G_DBConnection.AddColumnToTable("Employers",
                                                "SMSSeeUnasigned",
                                                "ALTER TABLE `Employers`
  ADD COLUMN `SMSSeeUnasigned` TINYINT(1) DEFAULT 0 NULL,
  ADD COLUMN `SMSSeeOthers` TINYINT(1) DEFAULT 0 NULL",
                                                True,
                                                "DATABASE()")


        ' These two steps give Employers three flags, all defaulting to 0, so existing employees
        ' start with them off.
        mEvroren.G_DBConnection.AddColumnToTable("Employers",
                                                "AccesSMS",
                                                "ALTER TABLE `Employers` ADD COLUMN `AccesSMS` TINYINT(1) DEFAULT 0 NULL AFTER `SMSSeeOthers`;",
                                                True,
                                                "DATABASE()")

        ' DefaultNumFrom is added after the table is created. The stored procedures and the
        ' NoTelephone index depend on it.
        mEvroren.G_DBConnection.AddColumnToTable("SMSNumberFollowed",
                                                "DefaultNumFrom",
                                                "ALTER TABLE `SMSNumberFollowed` ADD COLUMN `DefaultNumFrom` VARCHAR(15) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NoTelephone`;",
                                                True,
                                                "DATABASE()")

        ' WebPage exists from the CREATE TABLE above, so this step depends only on SMSConfig
        ' having been created.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConfig",
                                                "PageImg",
                                                "ALTER TABLE `SMSConfig` ADD COLUMN `PageImg` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `WebPage`;",
                                                True,
                                                "DATABASE()")

        ' The row is inserted only when no TachesSousType row has CodeType 'SMS', so a rerun adds
        ' no duplicate.
        If CInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TachesSousType WHERE CodeType = 'SMS'")) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TachesSousType` (`NomSousTypeFR`,`NomSousTypeEN`,`FkType`,`CodeType`) VALUES ('SMS', 'SMS', '4', 'SMS');")
        End If

        ' FileSize exists from creation, so the placement has no earlier dependency. New
        ' attachments get their insert time by default.
        mEvroren.G_DBConnection.AddColumnToTable("SMSImage",
                                                "DateInserted",
                                                "ALTER TABLE `SMSImage` ADD COLUMN `DateInserted` TIMESTAMP DEFAULT CURRENT_TIMESTAMP NULL AFTER `FileSize`;",
                                                True,
                                                "DATABASE()")

        ' Placed after PageImg, which an earlier step adds.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConfig",
                                                "Actif",
                                                "ALTER TABLE `SMSConfig` ADD COLUMN `Actif` TINYINT (1) DEFAULT 1 NULL AFTER `PageImg`;",
                                                True,
                                                "DATABASE()")

        ' SMSid lands between Conversation and RawData, and it is nullable, so existing messages
        ' keep NULL.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConvo",
                                                "SMSid",
                                                "ALTER TABLE `SMSConvo` ADD COLUMN `SMSid` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Conversation`;",
                                                True,
                                                "DATABASE()")

        ' Without an AFTER clause, SMSChatSetting becomes the last column of EmployesPreference at
        ' that point. SMSAutoText is later placed right after it.
        mEvroren.G_DBConnection.AddColumnToTable("EmployesPreference",
                                                "SMSChatSetting",
                                                "ALTER TABLE EmployesPreference ADD COLUMN `SMSChatSetting` SMALLINT (3) NULL;",
                                                True,
                                                "DATABASE()")

        ' The key on NoTelephone and FKFicheClient is not UNIQUE, so the same phone can be linked
        ' to the same client more than once. Lookups by phone alone can still use the key through
        ' its leading column.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSAssoFC",
                                                  "CREATE TABLE `SMSAssoFC` (
  `PKSMSAssoFC` INT (11) NOT NULL AUTO_INCREMENT,
  `NoTelephone` VARCHAR (12) CHARSET utf8 COLLATE utf8_unicode_ci,
  `FKFicheClient` INT (11),
  PRIMARY KEY (`PKSMSAssoFC`),
  KEY `NoTelephone` (`NoTelephone`,`FKFicheClient`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;",
                                                  "0",
                                                  "DATABASE()")

        ' The default of 1 marks every existing attachment active when the column is added.
        mEvroren.G_DBConnection.AddColumnToTable("SMSImage",
                                                "Actif",
                                                "ALTER TABLE `SMSImage` ADD COLUMN `Actif` TINYINT (1) DEFAULT 1 NULL AFTER `Visione`;",
                                                True,
                                                "DATABASE()")

        ' Because the default is 'Attachement SMS', the reports' IFNULL(ImageName,'Attachement')
        ' fallback applies only when NULL is written explicitly.
        mEvroren.G_DBConnection.AddColumnToTable("SMSImage",
                                                "ImageName",
                                                "ALTER TABLE `SMSImage` ADD COLUMN `ImageName` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'Attachement SMS' NULL AFTER `FKSMSConvo`;",
                                                True,
                                                "DATABASE()")
        ' Placed after ImageName, so it depends on the ImageName step above.
        mEvroren.G_DBConnection.AddColumnToTable("SMSImage",
                                                "Description",
                                                "ALTER TABLE `SMSImage` ADD COLUMN `Description` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ImageName`;",
                                                True,
                                                "DATABASE()")


        ' The column names 50, 75 and 90 are numeric, so every query has to quote them in
        ' backquotes.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSWarning",
                                                  "CREATE TABLE `SMSWarning` (
  `PKSMSWarning` int(11) NOT NULL AUTO_INCREMENT,
  `Periode` date DEFAULT NULL,
  `NbSMS` int(11) DEFAULT NULL,
  `50` tinyint(1) DEFAULT '0',
  `75` tinyint(1) DEFAULT '0',
  `90` tinyint(1) DEFAULT '0',
  PRIMARY KEY (`PKSMSWarning`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci",
                                                  "0",
                                                  "DATABASE()")


        ' Placed after SMSid, so it depends on the SMSid step above.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConvo",
                                                "NumSegment",
                                                "ALTER TABLE `SMSConvo` ADD COLUMN `NumSegment` SMALLINT (3) NULL AFTER `SMSid`",
                                                True,
                                                "DATABASE()")

        ' ON UPDATE CURRENT_TIMESTAMP refreshes the value whenever any column of the row changes,
        ' for example when `75` is set to 1 for a Periode.
        mEvroren.G_DBConnection.AddColumnToTable("SMSWarning",
                                                "updateDate",
                                                "ALTER TABLE `SMSWarning` ADD COLUMN `updateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP NULL AFTER `90`;",
                                                True,
                                                "DATABASE()")

        ' There is no default, so configs present when the column is added keep NULL until the
        ' column is written.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConfig",
                                                "DateCreation",
                                                "ALTER TABLE `SMSConfig` ADD COLUMN `DateCreation` DATE NULL AFTER `Token`;",
                                                True,
                                                "DATABASE()")

        ' The default is 0. Nothing in this module sets the flag to 1; the only write here is the
        ' reset inside SP_V_SMSAsigned.
        mEvroren.G_DBConnection.AddColumnToTable("SMSNumberFollowed",
                                                 "JustGotAssigned",
                                                 "ALTER TABLE SMSNumberFollowed ADD COLUMN `JustGotAssigned` TINYINT (1) DEFAULT 0 NULL AFTER `Actif`;",
                                                 True,
                                                 "DATABASE()")


        ' Leads with NumberUsed, the column that SP_V_SMSUnasigned filters on by equality.
        mEvroren.G_DBConnection.AddIndexToTable("SMSConvo",
                                               "NumberUsed",
                                               "`NumberUsed`,`From`,`UpdateDate`")

        ' With no AFTER clause, the column is appended after the Employers flags that the earlier
        ' steps added.
        mEvroren.G_DBConnection.AddColumnToTable("Employers",
                                                "SMSAdmin",
                                                "ALTER TABLE `Employers` ADD COLUMN `SMSAdmin` TINYINT (1) DEFAULT 0 NULL;",
                                                True,
                                                "DATABASE()")


        ' None of the three procedures above reads Closed, so a closed conversation still appears
        ' in their results.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConvo",
                                                "Closed",
                                                "ALTER TABLE `SMSConvo` ADD COLUMN `Closed` TINYINT (1) DEFAULT 0 NULL;",
                                                True,
                                                "DATABASE()")

        ' The column has no default, so existing configs start with NULL auto-reply text.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConfig",
                                                "AutoReplyText",
                                                "ALTER TABLE `SMSConfig` ADD COLUMN `AutoReplyText` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL;",
                                                True,
                                                "DATABASE()")


        ' The seed gives every existing SMSConfig one row for each ChiffreEnLettre key below 49,
        ' timed at midnight plus 30 minutes times the key. Key 3 gives 01:30, and key 48 gives
        ' 1440 minutes, which TIME() wraps to 00:00.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSMessageReturnAuto",
                                                  "CREATE TABLE `SMSMessageReturnAuto` (
  `PKSMSMessageReturnAuto` int(11) NOT NULL AUTO_INCREMENT,
  `FKSMSConfig` int(11) DEFAULT NULL,
  `Timeframe` time DEFAULT NULL,
  `Lundi` tinyint(1) DEFAULT '1',
  `Mardi` tinyint(1) DEFAULT '1',
  `Mercredi` tinyint(1) DEFAULT '1',
  `Jeudi` tinyint(1) DEFAULT '1',
  `Vendredi` tinyint(1) DEFAULT '1',
  `Samedi` tinyint(1) DEFAULT '1',
  `Dimanche` tinyint(1) DEFAULT '1',
  PRIMARY KEY (`PKSMSMessageReturnAuto`)
) ENGINE=InnoDB AUTO_INCREMENT=128 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;
INSERT INTO `SMSMessageReturnAuto` (`FKSMSConfig`,`Timeframe`)
(SELECT SC.PKSMSConfig, TIME(DATE(NOW()) + INTERVAL (30 * CEL.PKChiffreEnLettre) MINUTE) AS newTime
FROM SMSConfig AS SC
JOIN EvrorenPublic.ChiffreEnLettre AS CEL
  ON CEL.PKChiffreEnLettre < 49
ORDER BY PKSMSConfig, newTime);",
                                                  "0",
                                                  "DATABASE()")

        ' DateTo exists since creation, so the placement depends on nothing earlier. Existing
        ' follow rows start with NULL.
        mEvroren.G_DBConnection.AddColumnToTable("SMSNumberFollowed",
                                                "LastConvoSeen",
                                                "ALTER TABLE `SMSNumberFollowed` ADD COLUMN `LastConvoSeen` DATETIME NULL AFTER `DateTo`;",
                                                True,
                                                "DATABASE()")

        ' Gives each SMSConfig inserted later the same half-hour slots that the seed gave the
        ' configs already present. Every insert into SMSConfig fails if SMSMessageReturnAuto is
        ' missing.
        mEvroren.G_DBConnection.GenerateTrigger("SMSConfig",
                                               "SMSConfig_AfterInsert",
                                               "AFTER INSERT",
                                               "
     INSERT INTO `SMSMessageReturnAuto` (`FKSMSConfig`,`Timeframe`)
       (SELECT SC.PKSMSConfig, TIME(DATE(NOW()) + INTERVAL (30 * CEL.PKChiffreEnLettre) MINUTE) AS newTime
       FROM SMSConfig AS SC
       JOIN EvrorenPublic.ChiffreEnLettre AS CEL
         ON CEL.PKChiffreEnLettre < 49
       WHERE SC.PKSMSConfig = new.PKSMSConfig
       ORDER BY PKSMSConfig, newTime)",
                                               False)

        ' Placed after SMSChatSetting, which an earlier step adds.
        mEvroren.G_DBConnection.AddColumnToTable("EmployesPreference",
                                                "SMSAutoText",
                                                "ALTER TABLE `EmployesPreference` ADD COLUMN `SMSAutoText` VARCHAR (200) DEFAULT '' NULL AFTER `SMSChatSetting`;",
                                                False,
                                                "DATABASE()")

        ' Creation and seed share one statement string. On the newly created empty table, the seed
        ' row takes key 1, the value a SMSReplyKeyChecker row would hold in
        ' FKSMSReplyKeyCheckerType to point at it.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSReplyKeyCheckerType",
                                                  "CREATE TABLE `SMSReplyKeyCheckerType` (
  `PKSMSReplyKeyChecker` INT (11) UNSIGNED NOT NULL AUTO_INCREMENT,
  `Description` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKSMSReplyKeyChecker`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO SMSReplyKeyCheckerType (Description) VALUES ('SimplePin - Facturation')",
                                                  "0",
                                                  "DATABASE()")

        ' FKSMSReplyKeyCheckerType is UNSIGNED, like the type table's key. No foreign-key
        ' constraint is declared, so the code that writes rows must keep the link valid.
        mEvroren.G_DBConnection.CreateTableWhitSql("SMSReplyKeyChecker",
                                                  "CREATE TABLE `SMSReplyKeyChecker` (
  `PKSMSReplyKeyChecker` INT (11) UNSIGNED NOT NULL AUTO_INCREMENT,
  `FKSMSConfig` INT (11) UNSIGNED,
  `FKSMSReplyKeyCheckerType` INT (11) UNSIGNED,
  `MotClef` VARCHAR (50) CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  `URL` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKSMSReplyKeyChecker`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;",
                                                  "0",
                                                  "DATABASE()")

        ' The column comment records the server date at the time this string is built. Over and
        ' PlanTextNumber are added together under the name Over. Both land after `90`, so
        ' updateDate moves behind them.
        mEvroren.G_DBConnection.AddColumnToTable("SMSWarning",
                                                "Over",
                                                $"ALTER TABLE `SMSWarning`
  ADD COLUMN `Over` TINYINT (1) DEFAULT 0 NULL AFTER `90`,
  ADD COLUMN `PlanTextNumber` MEDIUMINT (6) DEFAULT 0 NULL COMMENT 'Ajouter le: {DateExtension.ToMysqlDateString(G_DBConnection.GetCurrentDateTime)}' AFTER `Over`;",
                                                True,
                                                "DATABASE()")

        ' Column order matches the NoTelephone, DefaultNumFrom and DateFrom join used by the
        ' follow-based procedures.
        mEvroren.G_DBConnection.AddIndexToTable("SMSNumberFollowed",
                                               "NoTelephone",
                                               "NoTelephone, DefaultNumFrom, DateFrom")

        ' A conversation counts as closed when its follow row has a DateTo.
        mEvroren.G_DBConnection.addRapport("SMSFermer", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) values('0','SMSFermer','Conversation(SMS) terminé','Conversation(SMS) terminé','Conversation(SMS) terminé','Conversation(SMS) terminé','EntSort,Conversation,UpdateDate','EntSort,Conversation,UpdateDate','\'\' AS EntSort,\r\n\'\' AS Conversation,\r\nFALSE AS IsAttachement,\r\nNULL AS UpdateDate,\r\n0 AS PKAttachement,\r\n0 AS PKSMSConvo,\r\nPKSMSNumberFollowed - .5 AS Ordre,\r\n1 AS PutInOne,\r\n1 AS NeeToBeBold,\r\nCONCAT(\'Conversation entre le: \', SUBSTRING(NoTelephone,3), \' et l\\\'employé \', CONCAT(TRIM(IFNULL(E.Prenom,\'\')), \' \', TRIM(IFNULL(E.Nom,\'\')))) AS PutInOneText','`SMSNumberFollowed` AS SNF\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = SNF.FKEmployer\r\nWHERE DateTo IS NOT NULL\r\n  AND {0}\r\nUNION\r\nSELECT IF(SC.From = SC.`PhoneNumber`, \'Entrant\', \'Sortant\') AS EntSort, \r\nIFNULL(Conversation,\'\'),\r\nFALSE AS IsAttachement,\r\nUpdateDate,\r\n0,\r\nPKSMSConvo,\r\nPKSMSNumberFollowed AS Ordre, \r\n0, \r\n0, \r\n\'\'\r\nFROM `SMSNumberFollowed` AS SNF\r\nJOIN `SMSConvo` AS SC\r\n  ON SC.PhoneNumber = SNF.NoTelephone\r\n  AND SC.UpdateDate BETWEEN SNF.DateFrom AND IFNULL(SNF.DateTo,NOW())\r\nWHERE DateTo IS NOT NULL\r\n  AND {0}\r\nUNION\r\nSELECT IF(SC.From = SC.`PhoneNumber`, \'Entrant\', \'Sortant\') AS EntSort, \r\nIFNULL(SI.`ImageName`,\'Attachement\'),\r\nTRUE AS IsAttachement,\r\nUpdateDate,\r\nIFNULL(SI.PKSMSImage,0),\r\nPKSMSConvo,\r\nPKSMSNumberFollowed AS Ordre, \r\n0, \r\n0, \r\n\'\'\r\nFROM `SMSNumberFollowed` AS SNF\r\nJOIN `SMSConvo` AS SC\r\n  ON SC.PhoneNumber = SNF.NoTelephone\r\n  AND SC.UpdateDate BETWEEN SNF.DateFrom AND IFNULL(SNF.DateTo,NOW())\r\nJOIN SMSImage AS SI\r\n  ON SI.FKSMSConvo = SC.PKSMSConvo\r\nWHERE DateTo IS NOT NULL\r\n  AND {0}\r\nORDER BY Ordre, PKSMSConvo',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEch,DateEff','ChampDateEffName','Evroren',NULL,NULL,NULL,'SNF.DateFrom','SNF.DateTo',NULL,NULL,NULL,'SNF.FKEmployer',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','SMSFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-01-08 15:55:46');")

        ' Differs from SMSFermer only in Ident, the descriptions, the DateTo IS NULL test and
        ' Updatedate, so the two statements are kept in step by hand.
        mEvroren.G_DBConnection.addRapport("SMSOuvert", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) values('0','SMSOuvert','Conversation(SMS) ouvert','Conversation(SMS) ouvert','Conversation(SMS) ouvert','Conversation(SMS) ouvert','EntSort,Conversation,UpdateDate','EntSort,Conversation,UpdateDate','\'\' AS EntSort,\r\n\'\' AS Conversation,\r\nFALSE AS IsAttachement,\r\nNULL AS UpdateDate,\r\n0 AS PKAttachement,\r\n0 AS PKSMSConvo,\r\nPKSMSNumberFollowed - .5 AS Ordre,\r\n1 AS PutInOne,\r\n1 AS NeeToBeBold,\r\nCONCAT(\'Conversation entre le: \', SUBSTRING(NoTelephone,3), \' et l\\\'employé \', CONCAT(TRIM(IFNULL(E.Prenom,\'\')), \' \', TRIM(IFNULL(E.Nom,\'\')))) AS PutInOneText','`SMSNumberFollowed` AS SNF\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = SNF.FKEmployer\r\nWHERE DateTo IS NULL\r\n  AND {0}\r\nUNION\r\nSELECT IF(SC.From = SC.`PhoneNumber`, \'Entrant\', \'Sortant\') AS EntSort, \r\nIFNULL(Conversation,\'\'),\r\nFALSE AS IsAttachement,\r\nUpdateDate,\r\n0,\r\nPKSMSConvo,\r\nPKSMSNumberFollowed AS Ordre, \r\n0, \r\n0, \r\n\'\'\r\nFROM `SMSNumberFollowed` AS SNF\r\nJOIN `SMSConvo` AS SC\r\n  ON SC.PhoneNumber = SNF.NoTelephone\r\n  AND SC.UpdateDate BETWEEN SNF.DateFrom AND IFNULL(SNF.DateTo,NOW())\r\nWHERE DateTo IS NULL\r\n  AND {0}\r\nUNION\r\nSELECT IF(SC.From = SC.`PhoneNumber`, \'Entrant\', \'Sortant\') AS EntSort, \r\nIFNULL(SI.`ImageName`,\'Attachement\'),\r\nTRUE AS IsAttachement,\r\nUpdateDate,\r\nIFNULL(SI.PKSMSImage,0),\r\nPKSMSConvo,\r\nPKSMSNumberFollowed AS Ordre, \r\n0, \r\n0, \r\n\'\'\r\nFROM `SMSNumberFollowed` AS SNF\r\nJOIN `SMSConvo` AS SC\r\n  ON SC.PhoneNumber = SNF.NoTelephone\r\n  AND SC.UpdateDate BETWEEN SNF.DateFrom AND IFNULL(SNF.DateTo,NOW())\r\nJOIN SMSImage AS SI\r\n  ON SI.FKSMSConvo = SC.PKSMSConvo\r\nWHERE DateTo IS NULL\r\n  AND {0}\r\nORDER BY Ordre, PKSMSConvo',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEch,DateEff','ChampDateEffName','Evroren',NULL,NULL,NULL,'SNF.DateFrom','SNF.DateTo',NULL,NULL,NULL,'SNF.FKEmployer',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','SMSFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-01-09 16:10:45');")

        ' DefaultNumFrom is declared by the SMSConfig CREATE TABLE, so this placement works once
        ' that table exists.
        mEvroren.G_DBConnection.AddColumnToTable("SMSConfig",
                                                "FKSuccursaleAcces",
                                                "ALTER TABLE `SMSConfig` ADD COLUMN `FKSuccursaleAcces` INT NULL AFTER `DefaultNumFrom`;",
                                                True,
                                                "DATABASE()")

        ' Matches the reports' join on PhoneNumber with an UpdateDate range.
        mEvroren.G_DBConnection.AddIndexToTable("SMSConvo",
                                               "PhoneNumber",
                                               "PhoneNumber, UpdateDate")
    End Sub

End Module
