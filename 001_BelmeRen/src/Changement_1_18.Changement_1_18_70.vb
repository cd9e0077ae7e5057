' Applies the version 1.18.70 changes by running two change routines, one after the other.
Imports System.Data.SqlClient
Imports System.Reflection
Partial Module Changement_1_18
#Region "Version 1.18.70"
    Private Sub Changement_1_18_70()
        ChangementIxmelix_1_18_70()
        ChangementMaxime_1_18_70()
    End Sub
#End Region
End Module
