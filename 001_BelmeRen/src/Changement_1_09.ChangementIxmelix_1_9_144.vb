' Appends three phone columns to one report definition, then adds a zero-defaulted flag column to
' employee preferences.
Partial Public Module Changement_1_09
    Private Sub ChangementIxmelix_1_9_144()
        ' FooterSum gains one empty-string column per added phone column, so both lists grow by
        ' the same three entries.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET SelectColumns = CONCAT(SelectColumns,',IFNULL(C.Telephone, '''') AS TelR,IFNULL(C.TelTrav, '''') AS TelT,IFNULL(C.TelCell, '''') AS TelA'),FooterSum = CONCAT(FooterSum,','''' AS TelR,'''' AS TelT,'''' AS TelA') WHERE Ident='PoliceEnVigueur';")

        ' The supplied SQL also sets the new flag to 0 on every existing row.
        mEvroren.G_DBConnection.AddColumnToTable("EmployesPreference", "ChiffreNegatifEntreParenthese", "alter table `EmployesPreference` add column `ChiffreNegatifEntreParenthese` tinyint(1) DEFAULT '0' NULL; UPDATE EmployesPreference SET ChiffreNegatifEntreParenthese=0;", True, "DATABASE()")
    End Sub
End Module
