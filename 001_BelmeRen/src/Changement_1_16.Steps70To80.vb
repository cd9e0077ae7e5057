' Applies 1.16 database update steps: step 70 adds columns to Polices and Succursales and
' redefines a report field, while step 80 only calls two other routines in order.
Partial Public Module Changement_1_16

#Region "Version 1.16.70"
    Private Sub ChangementMaxime_1_16_70()
        G_DBConnection.AddColumnToTable("Polices", "CommissionIsFixe", "ALTER TABLE `Polices` ADD COLUMN `CommissionIsFixe` TINYINT (1) DEFAULT 0 NULL AFTER `CommissionMontant`;", True, "DATABASE()")
        ' The user-key field takes the first non-NULL of B2.FKEmployer, EL.FKEmploye, then
        ' E2.PKEmployer.
        UpdateRapportTable.UpdateTable("PlacementAppel", "IFNULL(B2.FKEmployer, IFNULL(EL.`FKEmploye`,E2.PKEmployer))", UpdateRapportCol.ChampFKUserName)
        G_DBConnection.AddColumnToTable("Succursales", "FonecoMissCallUrl", "ALTER TABLE `Succursales` ADD COLUMN `FonecoMissCallUrl` VARCHAR (255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `B2B2CMonthBeforeTrf`;", True, "DATABASE()")
    End Sub
#End Region
#Region "1.16.80"
    Private Sub changement_1_16_80()
        ' The Zenmelia routine runs before the David routine.
        ChangementZenmelia_1_16_80()
        ChangementDavid_1_16_80()
    End Sub
#End Region
End Module
