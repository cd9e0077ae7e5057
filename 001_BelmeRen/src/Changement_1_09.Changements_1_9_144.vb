' Groups the 1.9.144 changes, calling ChangementMaxime_1_9_144 and then ChangementIxmelix_1_9_144.
Imports System.Data.SqlClient
Partial Public Module Changement_1_09

#Region "1.9.144"

    Private Sub Changements_1_9_144()
        ChangementMaxime_1_9_144()
        ChangementIxmelix_1_9_144()
    End Sub

#End Region


End Module
