Imports BelmeRen

Namespace Download
Public Class Assureur
#Region "Variable privees"
    ''' <summary>
    ''' Column aliases defined in the pChamps list below; GetTauxCommission reads its result through
    ''' them.
    ''' </summary>
    Private Const _colonneTauxAuto As String = "CFTC_TauxAuto"
    Private Const _colonneTauxCommercial As String = "CFTC_TauxCommercial"
    Private Const _colonneTauxHabit As String = "CFTC_TauxHabit"
    Private Const _colonneTypeCommission As String = "CFTC_TypeCommission"
    ''' <summary>
    ''' Selects the newest override for the exact insurer, genre, branch and mode whose CreateDate
    ''' is on or before the date given in {4}.
    ''' </summary>
    Private Const _SelectOverloadTaux As String = "SELECT Taux, Amount, CreateDate FROM CommissionAssureurGenre WHERE FKAssureur = {0} AND FKGenre = {1} AND FKSuccursale = {2} AND FKMode = {3} AND CreateDate <= '{4}' ORDER BY CreateDate DESC LIMIT 1"
#End Region


    ''' <summary>
    ''' Fonction qui retourne un DataTable de la commission de l'assureur
    ''' </summary>
    ''' <param name="G_DBConnection">Base de données</param>
    ''' <param name="assureurID">Identifiant de l'assureur(pour création Commission : CD_PKCieDetail)</param>
    ''' <param name="classe">Classe du produit(Auto, Commerciale, Habitation)</param>
    ''' <param name="genreID">Identifiant du genre</param>
    ''' <param name="succursaleID">Identifiant de la succursale</param>
    ''' <param name="modeID">Identifiant du mode de paiement</param>
    ''' <param name="dateEffective">Dernière date d'effectivité</param>
    ''' <param name="cabinetID">Identifiant du cabinet</param>
    ''' <returns></returns>
    Public Shared Function GetTauxCommission(ByRef G_DBConnection As cConnectDatabase, ByVal assureurID As String, ByVal classe As e_Classes, ByVal genreID As String, ByVal succursaleID As String, ByVal modeID As String, ByVal dateEffective As Date, ByVal cabinetID As String) As CommissionAssureur
        ' An override, when present, wins, and then classe and cabinetID are not used.
        Dim comAssureur As CommissionAssureur = GetOverloadedTauxCommission(G_DBConnection, assureurID, genreID, succursaleID, modeID, dateEffective)
        If comAssureur IsNot Nothing Then Return comAssureur

        Dim DTAssureur As DataTable = Nothing

        ' Rows for branch 0 and rows for the given branch both qualify. Only active details of the
        ' cabinet with DateEffet on or before dateEffective are returned.
        DTAssureur = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_ListCommissionAssureur",
                    New Dictionary(Of String, Object) From
                    {
                        {"pWhere", "WHERE  (CD.FKSuccursale = 0 OR CD.FKSuccursale = " & succursaleID & ") AND CD.Active <> 0 AND CD.FKCabinet = " & cabinetID & " AND (CD.PKCieDetail = " & assureurID & " AND CFTC.DateEffet <='" & dateEffective.ToMysqlDateString & "')"},
                        {"pOrder", "ORDER BY `CD`.`PKCieDetail`,`CFTC`.`DateEffet` DESC,`CFTC`.`PKCieDetailsTauxCommissions` DESC"},
                        {"pChamps", " CD.PKCieDetail AS CD_PKCieDetail, CFTC.PKCieDetailsTauxCommissions AS CFTC_PKCieDetailsTauxCommissions, CFTC.TauxAuto AS CFTC_TauxAuto, CFTC.TauxHabit AS CFTC_TauxHabit, CFTC.TauxCommercial AS CFTC_TauxCommercial,CFTC.TypeCommission AS CFTC_TypeCommission,CFTC.DateEffet AS CFTC_DateEffet"},
                        {"pGroup", String.Empty}
                    })

        ' Row 0 becomes the latest DateEffet, with ties broken by the highest rate key.
        DTAssureur.DefaultView.Sort = "CFTC_DateEffet desc,CFTC_PKCieDetailsTauxCommissions desc"

        ''(#4999) - Possibiliter d'ajouter une commission a taux fixe dans le fichier cie. Ceci n'a pas a gêner L'initialisation des Commission avec un taux par classe.
        Dim resTypeCommission = New CommissionAssureur
        If DTAssureur.DefaultView.Count > 0 Then
            ' Enum.Parse throws when the stored text is not a name or value of e_TypeCommission.
            resTypeCommission.Type = System.Enum.Parse(GetType(e_TypeCommission), DTAssureur.DefaultView(0).Item(_colonneTypeCommission).ToString())
            ' A classe other than these three leaves Valeur at its default.
            Select Case classe
                Case e_Classes.Auto
                    ' Math.Round on a Decimal rounds half to even, so 12.345 becomes 12.34 and
                    ' 12.355 becomes 12.36.
                    resTypeCommission.Valeur = Math.Round(mDeltek.EvrorenCDec(DTAssureur.DefaultView(0).Item(_colonneTauxAuto)), 2)
                Case e_Classes.Commercial
                    resTypeCommission.Valeur = Math.Round(mDeltek.EvrorenCDec(DTAssureur.DefaultView(0).Item(_colonneTauxCommercial)), 2)
                Case e_Classes.Habitation
                    resTypeCommission.Valeur = Math.Round(mDeltek.EvrorenCDec(DTAssureur.DefaultView(0).Item(_colonneTauxHabit)), 2)
            End Select
        Else
            ' With no rate row, the result is a conventional percentage of 0.
            resTypeCommission.Type = e_TypeCommission.POURCENTAGE_CONVENTIONNEL
            resTypeCommission.Valeur = 0
        End If

        Return resTypeCommission
    End Function

    ''' <summary>
    ''' Returns Nothing when no override row exists, which tells GetTauxCommission to use the
    ''' per-class rates.
    ''' </summary>
    Private Shared Function GetOverloadedTauxCommission(ByRef G_DBConnection As cConnectDatabase, ByVal assureurID As String, ByVal genreID As String, ByVal succursaleID As String, ByVal modeID As String, ByVal dateEffective As Date) As CommissionAssureur
        Dim dt = G_DBConnection.GetDataTable(String.Format(_SelectOverloadTaux, assureurID, genreID, succursaleID, modeID, dateEffective.ToMysqlDateString), False)
        If dt.Rows.Count > 0 Then
            Dim cm = New CommissionAssureur
            ' A row with a null Amount holds a percentage in Taux. Otherwise Amount is a fixed
            ' commission.
            If IsDBNull(dt.Rows(0).Item("Amount")) Then
                cm.Valeur = CDec(dt.Rows(0).Item("Taux"))
                cm.Type = e_TypeCommission.POURCENTAGE_CONVENTIONNEL
            Else
                cm.Valeur = CDec(dt.Rows(0).Item("Amount"))
                cm.Type = e_TypeCommission.Fixe
            End If
            Return cm
        End If
        Return Nothing
    End Function
End Class
End Namespace
