Imports BelmeRen
Public Class Taxes
    ''' <summary>
    ''' Générique qui permet de retourner une liste de formule pour le Genre et le délimiteur fournit en paramètre.
    ''' Les délimiteurs sont exclus de la formule fournit en paramètre.
    ''' Prend en consideration l'ordre.
    ''' </summary>
    ''' <param name="genreId">Identifiant du genre a rechercher pour les taxes</param>
    ''' <param name="delimiteurTaxe">Délimiteur le delimiteur de formule de Taxes</param>
    ''' <param name="G_DBConnection">Instance de database pour faire la requete</param>
    ''' <returns></returns>
    Public Shared Function GetListFormule(ByVal genreID As String, ByVal delimiteurTaxe As String, ByRef G_DBConnection As cConnectDatabase) As List(Of String)
        Dim formules As New List(Of String)
        Dim dtFormule = G_DBConnection.GetDataTable("SELECT Formule FROM taxe WHERE EXISTS(SELECT * FROM taxesgenres WHERE FKGenre = " & genreID & " AND FKTaxe = PkTaxe) ORDER BY `Order`;", False)
        'Filet de sécurité la formule pour le genre ne doit pas être vide
        If dtFormule.Rows.Count = 0 OrElse dtFormule.Rows(0)("Formule") = "" Then
            Throw New Exception("No formula for genre " & genreID)
        End If
        'Bâtie la liste de chaque compostant de formule
        For Each dr As DataRow In dtFormule.Rows
            Dim listFormule = dr("Formule").Split(delimiteurTaxe)
            'Puis l'ajoute a la liste du résultat
            For Each formule In listFormule
                formules.Add(formule)
            Next
        Next
        Return formules
    End Function
End Class
