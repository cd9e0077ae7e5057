''' <summary>
''' Client form of GLFournisseurClient: the constructor sets the inherited _isClient flag, and the
''' shared lookup returns the active client rows of one GLGestion, sorted by Name.
''' </summary>
Public Class GLClient
    Inherits GLFournisseurClient

    Public Shared ReadOnly EntityType As EntityType = Libs.EntityType.Client

    Public Sub New()
        _isClient = True
    End Sub

    Public Shared Function GetClientsList(ByVal GLID As Integer, ByRef connexion As BelmeRen.cConnectDatabase) As BelmeRen.cEvrorenDataTable
        Return connexion.GetDataTable("SELECT * FROM GLFournisseurClient WHERE IsClient = 1 AND Actif = 1 AND FKGLGestion = " & GLID & " ORDER BY Name", False)
    End Function

End Class
