' Applies step 11 of the 1.14 schema changes by calling two routines in order: the second adds
' three columns and one LogType row, passing each column's SQL together with the schema expression
' DATABASE().
Partial Public Module Changement_1_14

    Private Sub Changement_1_14_11()
        ChangementZenmelia_1_14_11()
        ChangementIxmelix_1_14_11()
    End Sub

    Private Sub ChangementIxmelix_1_14_11()
        G_DBConnection.AddColumnToTable("FilesSansPapier", "Folders",
                                        "ALTER TABLE `FilesSansPapier` ADD COLUMN `Folders` VARCHAR(200) DEFAULT '' NULL AFTER `FileSize`;", True, "DATABASE()")
        ' The INSERT runs only when no row with key 69 exists, so rerunning this step does not
        ' duplicate it.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType = 69;", 0) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LogType` (`PKLogType`, `DescFR`, `DescEN`, `UpdateDate`) VALUES (69, 'Téléchargement, changement d\'adresse', 'Download, address change', '2017-06-22');")
        End If
        ' The ALTER and the UPDATE share one string, so rows with FkType 1 get IsTelRouge set to 1
        ' as part of this column's SQL.
        G_DBConnection.AddColumnToTable("TachesSousType", "IsTelRouge",
                                        "ALTER TABLE `TachesSousType` ADD COLUMN `IsTelRouge` TINYINT(1) DEFAULT 0 NULL AFTER `CodeType`;" &
                                        "UPDATE TachesSousType SET IsTelRouge=1 WHERE FkType=1;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Sans-Papier_ToWeb",
                                        "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Sans-Papier_ToWeb` TINYINT(1) DEFAULT 0 NULL AFTER `D_PutMeAsProd`;", True, "DATABASE()")
    End Sub


End Module
