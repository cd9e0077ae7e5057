' Runs the two 1.15.30 change steps in order, then updates the Licences table.
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Partial Public Module Changement_1_15

#Region "Version 1.15.30"

    Private Sub Changement_1_15_30()

        ChangementZenmelia_1_15_30()

        ChangementIxmelix_1_15_30()


        ' Has no WHERE clause, so every Licences row gets SubUpdate 35.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 35;")
    End Sub

#End Region

End Module
