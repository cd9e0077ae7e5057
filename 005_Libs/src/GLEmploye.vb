' Returns the key and a "first last" display name for every employee whose TypeEmployer is
' 'Normal'.
Imports BelmeRen

Public Class GLEmploye
    Public Shared Function GetListOfVendeur(ByRef connexion As cConnectDatabaseForComptabilite) As cEvrorenDataTable
        Return connexion.GetDataTable("SELECT PKEmployer, CONCAT(Prenom, ' ', Nom) AS FormatedName FROM Employers WHERE TypeEmployer = 'Normal';", False)
    End Function
End Class
