' Exposes one shared query returning every GLCodeType row, unfiltered.
Imports BelmeRen
Imports BelmeRen.mEvroren

Public Class GLCodeType

    Public Shared Function GetAllType(ByVal connexion As cConnectDatabase) As BelmeRen.cEvrorenDataTable
        Return connexion.GetDataTable("SELECT * FROM GLCodeType", False)
    End Function

End Class
