' Applies the 1.12.48 and 1.12.57 steps of a database upgrade through the shared G_DBConnection
' object, with one private routine per version that calls two helpers. The helpers send MySQL
' statements that add columns, create tables, seed rows and reshape existing data. Several
' statements can be rerun without piling up rows, because a count check or a WHERE guard skips
' work that is already done. Where one SQL string holds several statements, each statement relies
' on the ones before it, so their order inside the string matters.
Imports System.Windows.Forms


Partial Public Module Changement_1_12


#Region "1.12.48"

    ''' <summary>
    ''' Runs the two 1.12.48 helpers in sequence. The first touches AssoFactureDocumentDefusion,
    ''' Clients, EmetteurGroupe, Cabinets and eDocsName, and the second touches Cies and Employers,
    ''' so neither depends on what the other writes.
    ''' </summary>
    Private Sub Changement_1_12_48()

        ChangementMaxime_1_12_48()
        ChangementDavid_1_12_48()


    End Sub

    ''' <summary>
    ''' Holds the schema changes for invoice defusion links, clients, issuer groups and electronic
    ''' document naming. Each call names its target table and column or table, so the SQL it carries
    ''' applies to that object.
    ''' </summary>
    Private Sub ChangementMaxime_1_12_48()

        ' The ALTER must run first because the INSERT and DELETE use the new columns. The joins
        ' have no ON clause, so they form a cross join: each old row is copied once for every mode
        ' and class pair. For example, 2 rows, 3 modes and 4 classes give 24 new rows. Old rows
        ' keep FKMode NULL, so the DELETE removes them and leaves only the copies. If LstMode or
        ' Classes is empty, no copies are made and every old row is deleted.
        G_DBConnection.AddColumnToTable("AssoFactureDocumentDefusion", "FKMode", "ALTER TABLE `AssoFactureDocumentDefusion` " & _
                                "ADD COLUMN `FKMode` INT(11) NULL AFTER `Code`, " & _
                                "ADD COLUMN `FKClasse` INT(11) NULL AFTER `FKMode`;" & vbCrLf & _
                                "INSERT INTO AssoFactureDocumentDefusion(`Code`,FKMode,FKClasse, FKFileFusionList)" & vbCrLf & _
                                "(SELECT AFDF.Code, M.PKMode, C.PKClasse, AFDF.FKFileFusionList" & vbCrLf & _
                                "FROM `AssoFactureDocumentDefusion` AS AFDF" & vbCrLf & _
                                "JOIN LstMode AS M" & vbCrLf & _
                                "JOIN Classes AS C);" & vbCrLf & _
                                "DELETE FROM AssoFactureDocumentDefusion WHERE FKMode IS NULL;", True, "DATABASE()")

        ' Existing clients get SameAsPrinc = 0 from the column default.
        G_DBConnection.AddColumnToTable("Clients", "SameAsPrinc", "ALTER TABLE `Clients` ADD COLUMN `SameAsPrinc` TINYINT(1) DEFAULT 0  NULL AFTER `Employeur`;", True, "DATABASE()")

        ' After the table is created, each Emetteur row is copied into one group named 'Default'
        ' that carries its pattern and counter settings. LstFKGenre stays NULL, and UpdateDate
        ' takes the current timestamp.
        G_DBConnection.CreateTableWhitSql("EmetteurGroupe", "CREATE TABLE `EmetteurGroupe`(  " & vbCrLf &
                                        "  `PKEmetteurGroupe` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                                        "  `FKEmetteur` INT(11)," & vbCrLf &
                                        "  `GroupName` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                        "  `LstFKGenre` TEXT CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                        "  `Patern` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                        "  `Compteur` INT(11)," & vbCrLf &
                                        "  `CompteurMin` INT(11)," & vbCrLf &
                                        "  `CompteurMax` INT(11)," & vbCrLf &
                                        "  `CompteurLength` INT(11)," & vbCrLf &
                                        "  `FKEmployer` INT(11)," & vbCrLf &
                                        "  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," & vbCrLf &
                                        "  PRIMARY KEY (`PKEmetteurGroupe`)" & vbCrLf &
                                        ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;" & vbCrLf &
                                        "INSERT INTO `EmetteurGroupe`(`FKEmetteur`,`GroupName`,`Patern`,`Compteur`,`CompteurMin`,`CompteurMax`,`CompteurLength`,`FKEmployer`)" & vbCrLf &
                                        "(SELECT `PKEmetteur`, 'Default',`Patern`,`Compteur`,`CompteurMin`,`CompteurMax`,`CompteurLength`,`FKEmployer` FROM Emetteur);", "0", "DATABASE()")

        G_DBConnection.AddColumnToTable("Cabinets", "eDocNameInfo", "ALTER TABLE `Cabinets` ADD COLUMN `eDocNameInfo` int(11) DEFAULT 1 NULL;", True, "DATABASE()")

        G_DBConnection.CreateTableWhitSql("eDocsName", "CREATE TABLE `eDocsName`(  " & vbCrLf &
                                        "`PKeDocsName` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                                        "`DisplayFR` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                        "`DisplayEN` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                        "`DisplayDate` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                        "PRIMARY KEY (`PKeDocsName`)" & vbCrLf &
                                        ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        ' Seeding runs only when the table is empty, so a repeated run does not add duplicate
        ' naming choices.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM eDocsName;") = 0 Then

            ' Inserts 15 naming layouts with French and English labels: the 6 orders of three
            ' parts, the 6 ordered pairs and the 3 single parts. DisplayDate is always NULL.
            G_DBConnection.ExecuteNonQueryDistant("insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('NoPolice, Date, Type de document','Policy No., Date, Document type',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Type de document, NoPolice, Date','Document type, Policy No., Date',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('NoPolice, Type de Document, Date','Policy No., Document type, Date',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Type de document, Date, NoPolice','Document type, Date, Policy No.',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Date, NoPolice, Type de document','Date, Policy No., Document type',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Date, Type de document, NoPolice','Date, Document type, Policy No.',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('NoPolice, Date','Policy No., Date',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('NoPolice, Type de document','Policy No., Document type',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Type de document, NoPolice','Document type, Policy No.',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Type de document, Date','Document type, Date',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Date, Type de document','Date, Document type',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Date, NoPolice','Date, Policy No.',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Type de document','Document type',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('Date','Date',NULL);" & vbCrLf &
                "insert into `eDocsName` (`DisplayFR`, `DisplayEN`, `DisplayDate`) values('NoPolice','Policy No',NULL);")

        End If

        ' Existing cabinets receive the column defaults: eDocDateFormat 3 here and
        ' FaceUpdateAdress 0 on the next line.
        G_DBConnection.AddColumnToTable("Cabinets", "eDocDateFormat", "ALTER TABLE `Cabinets` ADD COLUMN `eDocDateFormat` SMALLINT(3) DEFAULT 3  NULL;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Cabinets", "FaceUpdateAdress", "ALTER TABLE `Cabinets` ADD COLUMN `FaceUpdateAdress` TINYINT(1) DEFAULT 0  NULL;", True, "DATABASE()")

    End Sub

    Private Sub ChangementDavid_1_12_48()

        ' The WHERE clause limits the update to row 34, and only when its code is missing or
        ' different, so a rerun changes no rows.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM450BAGOT1' WHERE PKCie = 34 AND (CodeIBM IS NULL OR CodeIBM<>'IBM450BAGOT1');")

        ' The AFTER clause needs JappixPwd to already exist in Employers.
        G_DBConnection.AddColumnToTable("Employers", "MobileId", "ALTER TABLE `Employers` ADD COLUMN `MobileId` INT(11) NULL AFTER `JappixPwd`;", True, "DATABASE()")

    End Sub

#End Region

#Region "1.12.57"

    ''' <summary>
    ''' Calls the two 1.12.57 helpers in this fixed order.
    ''' </summary>
    Private Sub Changement_1_12_57()

        ChangementZenmelia_1_12_57()
        ChangementIxmelix_1_12_57()


    End Sub

#End Region

End Module
