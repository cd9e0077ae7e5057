' Database changes for version 1.18: step 30 creates a filter lookup table and links QuickMessage
' to it, and step 40 runs two further routines in turn, then records sub-update 41.
Imports BelmeRen.mEvroren
Imports BelmeRen.CHttpServer
Partial Module Changement_1_18
#Region "Maxime"


    Private Sub ChangementMaxime_1_18_30()
        G_DBConnection.CreateTableWhitSql("QuickMessageTaskFiltre", "CREATE TABLE `QuickMessageTaskFiltre` (
  `PKQuickMessageTaskFiltre` INT (11) NOT NULL AUTO_INCREMENT,
  `DescFR` VARCHAR (40) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DescEN` VARCHAR (40) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKQuickMessageTaskFiltre`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO QuickMessageTaskFiltre (DescFR, DescEN)
VALUES ('Aucun', 'None');", "0", "DATABASE()")
        ' The statement also makes FKSuccursale, FKTacheType and FKTacheSousType nullable and
        ' reorders them. DEFAULT 1 points each message at the seeded 'Aucun'/'None' row, the first
        ' row of the new table.
        G_DBConnection.AddColumnToTable("QuickMessage", "FKQuickMessageTaskFiltre", "ALTER TABLE `QuickMessage`
  CHANGE `FKSuccursale` `FKSuccursale` INT (11) NULL AFTER `PKQuickMessage`,
  CHANGE `FKTacheType` `FKTacheType` INT (11) NULL AFTER `FKSuccursale`,
  CHANGE `FKTacheSousType` `FKTacheSousType` INT (11) NULL AFTER `FKTacheType`,
  ADD COLUMN `FKQuickMessageTaskFiltre` INT (11) DEFAULT 1 NULL AFTER `FKTacheSousType`;", True, "DATABASE()")
    End Sub


#End Region

#Region "Update"

    Private Sub Changement_1_18_40()
        ChangementIxmelix_1_18_40()
        ChangementMaxime_1_18_40()

        ' Runs only after both routines above return without throwing.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 41;")
    End Sub

#End Region

End Module
