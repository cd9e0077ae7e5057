Imports BelmeRen

Public Class GLFournisseur
    Inherits GLFournisseurClient
    Public Shared ReadOnly EntityType As EntityType = Libs.EntityType.Fournisseur

    ''' <summary>
    ''' Suppliers and clients share one table, and this flag is what separates them. It is saved as
    ''' IsClient = 0.
    ''' </summary>
    Public Sub New()
        _isClient = False
    End Sub

    ''' <summary>
    ''' Lists only active suppliers of the given GLGestion (the table's FKGLGestion).
    ''' </summary>
    Public Overloads Shared Function GetFournisseursList(ByVal succursaleID As Integer, ByRef connexion As cConnectDatabase) As cEvrorenDataTable
        Return connexion.GetDataTable("SELECT * FROM GLFournisseurClient WHERE IsClient = 0 AND Actif = 1 AND FKGLGestion = " & succursaleID.ToString, False)
    End Function
End Class
