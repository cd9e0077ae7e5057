' Stores a user's print choice by writing the enum member's name into ChoixImpFacture of the
' matching Employers row.
Imports BelmeRen

Public Module ApplicationUser
    Public Sub SavePreferedPrintMethode(userID As Integer, preferedPrintMethod As PreferedPrintMethod, ByRef connexion As cConnectDatabase)
        Dim str As String = String.Format("UPDATE Employers SET ChoixImpFacture = '{0}' WHERE PKEmployer = {1}", preferedPrintMethod.ToString(), userID)
        connexion.ExecuteNonQueryDistant(str)
    End Sub
End Module
