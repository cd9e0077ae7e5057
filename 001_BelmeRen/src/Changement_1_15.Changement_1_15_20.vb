' Runs change step 1_15_20: calls its companion routine first, then sets SubUpdate to 25 on every
' row of the remote Licences table.
Imports CompteV4
Imports Outils
Imports mEvroren
Partial Public Module Changement_1_15

    Private Sub Changement_1_15_20()

        ChangementMaxime_1_15_20()

        ' No WHERE clause, so every Licences row gets the value; an exception from the preceding
        ' call skips this update.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 25;")
    End Sub

End Module
