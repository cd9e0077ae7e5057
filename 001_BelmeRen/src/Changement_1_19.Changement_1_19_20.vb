' Runs two change routines in order, then sets SubUpdate on licence rows once the database's date
' reaches a fixed cutoff.
Partial Module Changement_1_19
    Private Sub Changement_1_19_20()
        ChangementIxmelix_1_19_20()
        ChangementMaxime_1_19_20()
        ' The UPDATE has no WHERE clause, so it rewrites SubUpdate on every Licences row each time
        ' this runs past the cutoff.
        If mEvroren.G_DBConnection.GetCurrentDateTime >= CDate("2021-04-10") Then mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 40;")
    End Sub
End Module
