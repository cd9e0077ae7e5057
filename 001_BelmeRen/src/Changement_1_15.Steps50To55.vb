' Applies the database changes for version 1.15, steps 50 and 55, through mEvroren.G_DBConnection.
' ChangementZenmelia_1_15_50 creates the commercial-guarantee and location tables, adds columns
' and sets NULL flags to 0. When it adds the two date columns to eDocs, it calls
' FillMissingeDocInfo to fill them from each document's stored XML, which must run after the
' ALTER. Changement_1_15_55 runs its two sub-steps in order, then sets Licences.SubUpdate to 60.
Partial Public Module Changement_1_15

    Private Sub ChangementZenmelia_1_15_50()
        mEvroren.G_DBConnection.CreateTableWhitSql("CommGarantie",
           "CREATE TABLE `CommGarantie`(  
  `PKCommGarantie` INT(11) NOT NULL AUTO_INCREMENT,
  `FKFicheClient` INT(11),
  `NoPolice` INT(11),
  `lblName` VARCHAR(255),
  `Franchise` INT(11),
  `RegleProp` INT(3),
  `MontantGarantie` INT(11),
  `DlSequence` INT(11),
  PRIMARY KEY (`PKCommGarantie`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        ' Only DateEnvoieAssureur is checked, but both date columns are added together. The ALTER
        ' and the backfill therefore run only on the pass where that column is still missing.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `information_schema`.Columns WHERE Table_name = 'eDocs' AND table_schema = DATABASE() AND column_name = 'DateEnvoieAssureur'") = 0 Then

            mEvroren.G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `eDocs`
  ADD COLUMN `DateEnvoieAssureur` DATE NULL AFTER `UploadDate`,
  ADD COLUMN `DateEffTrans` DATE NULL AFTER `DateEnvoieAssureur`;")

            ' This must follow the ALTER, because the backfill query filters on DateEffTrans,
            ' which does not exist before it.
            FillMissingeDocInfo()

        End If

        mEvroren.G_DBConnection.CreateTableWhitSql("CommEmplacement",
"CREATE TABLE `CommEmplacement`(  
  `PKCommEmplacement` INT(11) NOT NULL AUTO_INCREMENT,
  `DescEmp` VARCHAR(500) CHARSET utf8 COLLATE utf8_unicode_ci,
  `NoEmplacement` INT(11),
  `DlSequence` INT(11),
  `FKFicheClient` INT(11),
  `NoPolice` INT(11),
  `PerteReel` TINYINT(1) DEFAULT 0,
  `PerteLoyer` TINYINT(1) DEFAULT 0,
  `PerteLoyerFranchise` INT(11),
  `PerteLoyerMontGar` INT(11),
  `BrisMachine` TINYINT(1) DEFAULT 0,
  `BrisMachineFranchise` INT(11),
  `BrisMachineMontGar` INT(11),
  `RefoulementEgout` TINYINT(1) DEFAULT 0,
  `RefoulementEgoutFranchise` INT(11),
  `RefoulementEgoutMontGar` INT(11),
  PRIMARY KEY (`PKCommEmplacement`),
  INDEX (`NoEmplacement`, `DlSequence`, `FKFicheClient`, `NoPolice`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        ' The four bilingual rows are inserted in the same batch as the CREATE statement.
        ' CommEmpBatiment.FKBatimentList refers to these keys, although no foreign-key constraint
        ' is declared.
        mEvroren.G_DBConnection.CreateTableWhitSql("BatimentList",
"CREATE TABLE `BatimentList`(  
  `PKBatimentList` INT(11) NOT NULL AUTO_INCREMENT,
  `DescFR` VARCHAR(150) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DescEN` VARCHAR(150) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKBatimentList`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
insert into `BatimentList` (`DescFR`, `DescEN`) values('Bâtiment(s)','Building(s)');
insert into `BatimentList` (`DescFR`, `DescEN`) values('Matériel','Material');
insert into `BatimentList` (`DescFR`, `DescEN`) values('Contenu','Content');
insert into `BatimentList` (`DescFR`, `DescEN`) values('Bâtiment hercule','Hercule building');", "0", "DATABASE()")


        mEvroren.G_DBConnection.CreateTableWhitSql("CommEmpBatiment",
"CREATE TABLE `CommEmpBatiment`(  
  `PKCommEmpBatiment` INT(11) NOT NULL AUTO_INCREMENT,
  `NoEmp` INT(11),
  `FKFicheClient` INT(11),
  `NoPolice` INT(11),
  `DlSequence` INT(11),
  `FKBatimentList` INT(11),
  `Franchise` INT(11),
  `RegleProp` SMALLINT(3),
  `MontGar` INT(11),
  PRIMARY KEY (`PKCommEmpBatiment`),
  INDEX (`NoEmp`, `FKFicheClient`, `NoPolice`, `DlSequence`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        mEvroren.G_DBConnection.CreateTableWhitSql("CommGarantieExtra",
"CREATE TABLE `CommGarantieExtra`(  
  `PKCommGarantieExtra` INT(11) NOT NULL AUTO_INCREMENT,
  `lblName` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci,
  `Order` INT(11),
  `ExtraInfo` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKCommGarantieExtra`),
  INDEX(`lblName`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' The check is keyed on Franchise only. RegProp, MontantGar and the repositioning of
        ' NoEmplacement all depend on that one column being absent.
        mEvroren.G_DBConnection.AddColumnToTable("CommEmplacement", "Franchise",
"ALTER TABLE `CommEmplacement`   
  CHANGE `NoEmplacement` `NoEmplacement` INT(11) NULL  AFTER `PKCommEmplacement`,
  ADD COLUMN `Franchise` INT(11) NULL AFTER `DescEmp`,
  ADD COLUMN `RegProp` INT(11) NULL AFTER `Franchise`,
  ADD COLUMN `MontantGar` INT(11) NULL AFTER `RegProp`;", True, "DATABASE()")

        ' Only NULL values in the six yes/no columns become 0, and rows already holding a value
        ' are left alone, so running this again changes nothing.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE `HabiEmplacements`
SET `LiquideInflamableY` = 0
WHERE `LiquideInflamableY` IS NULL;

UPDATE `HabiEmplacements`
SET `LiquideInflamableN` = 0
WHERE `LiquideInflamableN` IS NULL;

UPDATE `HabiEmplacements`
SET `SoudureY` = 0
WHERE `SoudureY` IS NULL;

UPDATE `HabiEmplacements`
SET `SoudureN` = 0
WHERE `SoudureN` IS NULL;

UPDATE `HabiEmplacements`
SET `ServerFoodY` = 0
WHERE `ServerFoodY` IS NULL;

UPDATE `HabiEmplacements`
SET `ServerFoodN` = 0
WHERE `ServerFoodN` IS NULL;")

        ' Because of DEFAULT 1, existing CieDetails rows receive 1 when the column is added.
        mEvroren.G_DBConnection.AddColumnToTable("CieDetails", "FacturationPossible", "ALTER TABLE `CieDetails` ADD COLUMN `FacturationPossible` TINYINT(1) DEFAULT 1 NULL;", True, "DATABASE()")

        mEvroren.G_DBConnection.AddColumnToTable("QuickMessage", "FKTacheType",
"ALTER TABLE `QuickMessage`   
  ADD COLUMN `FKTacheType` INT(11) NULL AFTER `IsQuestionnaire`,
  ADD COLUMN `FKTacheSousType` INT(11) NULL AFTER `FKTacheType`,
  ADD COLUMN `TexteSujet` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FKTacheSousType`;", True, "DATABASE()")

        mEvroren.G_DBConnection.CreateTableWhitSql("Comission3000",
"CREATE TABLE `Comission3000`(  
  `PKComission3000` INT(11),
  `FKModule` INT(11),
  `FKEmployer` INT(11),
  `FKCommissionType` INT(11),
  INDEX (`FKModule`, `FKEmployer`, `FKCommissionType`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

    End Sub

    ''' <summary>
    ''' Walks the eDocs rows that have XML but no DateEffTrans and loads each XML into a DataSet. It
    ''' picks the two dates using a primary source and a fallback for each, then writes whatever it
    ''' found back to that row. Any exception for a row is swallowed, so one bad document does not
    ''' stop the others. Such a row keeps its NULL dates and is selected again if this runs later.
    ''' </summary>
    Private Sub FillMissingeDocInfo()

        Dim vDtEdocs As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("SELECT PKeDocs, XML FROM eDocs WHERE XML IS NOT NULL AND DateEffTrans IS NULL;", False)
        Dim vCurrDs As System.Data.DataSet
        Dim vCurrEdocID As Integer
        Dim xmlReader As System.Xml.XmlReader

        For Each vRow As System.Data.DataRow In vDtEdocs.Rows
            vCurrDs = New DataSet()
            Dim settings = New System.Xml.XmlReaderSettings()
            ' Fragment conformance lets the reader accept stored XML with several top-level
            ' elements or no XML declaration.
            settings.ConformanceLevel = System.Xml.ConformanceLevel.Fragment
            settings.IgnoreWhitespace = True
            settings.IgnoreComments = True
            vCurrEdocID = vRow("PKeDocs")
            Try
                Dim vSr As System.IO.StringReader = New System.IO.StringReader(vRow("XML"))
                xmlReader = System.Xml.XmlReader.Create(vSr, settings)
                ' Read() moves the reader onto the first node before DataSet.ReadXml consumes it.
                xmlReader.Read()

                Dim vReader As System.Xml.XmlReader = xmlReader
                Dim vColNameValue As New Dictionary(Of String, String)
                ' ReadXml infers the schema from the content: repeated or complex elements become
                ' tables, and simple child elements become columns. An element with attributes and
                ' text becomes a table whose text sits in a column named element name plus
                ' "_Text", which is why TransactionResponseDt_Text is looked up below.
                vCurrDs.ReadXml(vReader)
                ' The first row of ActivityNoteRs.TransactionResponseDt is preferred, with the
                ' standalone TransactionResponseDt table as the fallback. If a matched table has
                ' no rows, Rows(0) throws and the row is skipped by the Catch.
                If vCurrDs.Tables.Contains("ActivityNoteRs") AndAlso vCurrDs.Tables("ActivityNoteRs").Columns.Contains("TransactionResponseDt") AndAlso Not vCurrDs.Tables("ActivityNoteRs").Rows(0)("TransactionResponseDt").ToString.IsNullOrEmpty Then
                    vColNameValue.Add("DateEnvoieAssureur", vCurrDs.Tables("ActivityNoteRs").Rows(0)("TransactionResponseDt"))
                ElseIf vCurrDs.Tables.Contains("TransactionResponseDt") AndAlso vCurrDs.Tables("TransactionResponseDt").Columns.Contains("TransactionResponseDt_Text") AndAlso Not vCurrDs.Tables("TransactionResponseDt").Rows(0)("TransactionResponseDt_Text").ToString.IsNullOrEmpty Then
                    vColNameValue.Add("DateEnvoieAssureur", vCurrDs.Tables("TransactionResponseDt").Rows(0)("TransactionResponseDt_Text"))
                End If

                ' The effective date follows the same pattern:
                ' ActivityNoteRs.TransactionEffectiveDt first, else the first
                ' ContractTerm.EffectiveDt.
                If vCurrDs.Tables.Contains("ActivityNoteRs") AndAlso vCurrDs.Tables("ActivityNoteRs").Columns.Contains("TransactionEffectiveDt") AndAlso Not vCurrDs.Tables("ActivityNoteRs").Rows(0)("TransactionEffectiveDt").ToString.IsNullOrEmpty Then
                    vColNameValue.Add("DateEffTrans", vCurrDs.Tables("ActivityNoteRs").Rows(0)("TransactionEffectiveDt"))
                ElseIf vCurrDs.Tables.Contains("ContractTerm") AndAlso vCurrDs.Tables("ContractTerm").Columns.Contains("EffectiveDt") AndAlso Not vCurrDs.Tables("ContractTerm").Rows(0)("EffectiveDt").ToString.IsNullOrEmpty Then
                    vColNameValue.Add("DateEffTrans", vCurrDs.Tables("ContractTerm").Rows(0)("EffectiveDt"))
                End If

                ' A document yielding neither date is not written. Because the DataRow value is
                ' added to a Dictionary(Of String, String), the date is passed as a string and
                ' left to Update and the database to store as DATE.
                If vColNameValue.Count > 0 Then
                    mEvroren.G_DBConnection.Update("eDocs", vColNameValue, "PKeDocs = " & vRow("PKeDocs"), False)
                End If

            Catch ex As Exception

            End Try

        Next

    End Sub


    ''' <summary>
    ''' SubUpdate is set to 60 on every Licences row, and only after both sub-steps return. If
    ''' either throws, that statement is never reached.
    ''' </summary>
    Private Sub Changement_1_15_55()
        ChangementZenmelia_1_15_55()
        ChangementIxmelix_1_15_55()
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 60;")
    End Sub


    Private Sub ChangementIxmelix_1_15_55()
        ' Only rows whose Code is 'MON' and whose CodeIBM is the empty string are changed; a NULL
        ' CodeIBM does not match ''.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM418MONTMA' WHERE CodeIBM='' AND Code='MON';")
        ' The column and its index are added in one statement string, and the existence check on
        ' Channel decides whether either runs.
        mEvroren.G_DBConnection.AddColumnToTable("B2B2C", "Channel", "ALTER TABLE `B2B2C` ADD COLUMN `Channel` VARCHAR(200) NULL AFTER `UniqueID`;ALTER TABLE `B2B2C` ADD  INDEX `Channel` (`Channel`);", False, "DATABASE()")
        mEvroren.G_DBConnection.AddColumnToTable("B2B2CTransfert", "Channel", "ALTER TABLE `B2B2CTransfert` ADD COLUMN `Channel` VARCHAR(200) NULL AFTER `UniqueID`;ALTER TABLE `B2B2CTransfert` ADD  INDEX `Channel` (`Channel`);", False, "DATABASE()")
        ' Widens rawdata to VARCHAR(1000) with the utf8_unicode_ci collation, keeping it nullable.
        mEvroren.G_DBConnection.AlterColumnToTable("B2B2C", "rawdata", "VARCHAR(1000)", "ALTER TABLE `B2B2C` CHANGE `rawdata` `rawdata` VARCHAR(1000) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

        ' Replaces the select-column list of the PlacementAppel report. NomEmployer uses E's
        ' trimmed full name, or E2's name with "(N/A)" appended when E's is blank. A call counts
        ' as 'Sortant' when Calling equals CalledExtension or Called, otherwise 'Entrant', and
        ' Numereau shows the other party. For example, with Calling=1234 and CalledExtension=1234
        ' the row is 'Sortant', Numereau is Called and CallerID is empty.
        UpdateRapportTable.UpdateTable("PlacementAppel", "DISTINCT IF(TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) <> '', 
	TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))),  
	TRIM(CONCAT(TRIM(IFNULL(E2.`Prenom`,'')),' ',TRIM(IFNULL(E2.`Nom`,'')),'(N/A)'))) AS NomEmployer,   
CAST(B2.`StartTime` AS CHAR CHARACTER SET utf8) AS StartTime,   
CAST(B2.`EndTime` AS CHAR CHARACTER SET utf8) AS EndTime,  
B2.`UniqueID`,   
IF(B2.Calling = B2.CalledExtension OR Calling = Called, 'Sortant', 'Entrant') AS TypeDappel,   
IF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau,   
IF(Calling = B2.CalledExtension, '',CallerID) AS CallerID,  
B2.FKFicheClient,  
B2.FKPolice,  
TRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,'')),' ',TRIM(IFNULL(ET.`Nom`,'')))) AS NomEmployerTransfere,  
B2.Raison, 
B2.Duration", UpdateRapportCol.SelectColumns)

    End Sub

End Module
