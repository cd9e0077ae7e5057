' Adds to the Changement_1_17 module a private routine that runs two change routines in a fixed
' order.
Imports System.Runtime.CompilerServices
Imports System.Reflection
Partial Module Changement_1_17

#Region "Version 33"
    Private Sub Changement_1_17_30()
        ' The Ixmelix step always runs before the Zenmelia step.
        ChangementIxmelix_1_17_30()
        ChangementZenmelia_1_17_30()
    End Sub

#End Region

End Module
