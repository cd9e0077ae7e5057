' Abstract base for financier integrations: each subclass implements GetEncaissements, and shared
' helpers read the Financiers table. They return the financiers with an integration, the newest
' transfer request date, the web console address and the key for an integration name.
Imports BelmeRen

Public MustInherit Class Financier

    Public MustOverride Sub GetEncaissements(ByRef connexion As cConnectDatabase, userID As Integer, userName As String, password As String, fromDate As Date, toDate As Date)

    Public Shared Function GetFinancierForDownload(ByRef connexion As cConnectDatabase) As cEvrorenDataTable
        Return connexion.GetDataTable("SELECT * FROM Financiers WHERE Integration IS NOT NULL;", False)
    End Function

    Public Shared Function GetLastFetchDate(connexion As cConnectDatabase, idFinancier As Integer) As Date?
        Dim result As String = mEvroren.G_DBConnection.GetDataScalar("SELECT RequestedOn FROM FinancementTransfert JOIN Financiers ON FinancementTransfert.FKFinancier = Financiers.PKFinancier WHERE PKFinancier = '" & idFinancier.ToString & "' ORDER BY RequestedOn DESC LIMIT 1", String.Empty).ToString
        ' An empty result means the financier has no transfer yet, and Nothing tells the caller to
        ' use its own start date.
        If result.IsNullOrEmpty Then Return Nothing
        Dim paramDate As New Date(2013, 10, 1)
        ' Date.TryParse overwrites paramDate, so text that fails to parse yields Date.MinValue
        ' rather than the initial value.
        Date.TryParse(result, paramDate)
        Return paramDate
    End Function

    Public Shared Function GetAddressPortail(ByRef connexion As cConnectDatabase, integration As FinancierIntegrationPossible) As String
        Return GetAddressPortail(connexion, GetPKFinancier(connexion, integration))
    End Function

    Public Shared Function GetAddressPortail(ByRef connexion As cConnectDatabase, financierID As Integer) As String
        Return connexion.GetDataScalar(String.Format("SELECT ConsoleWeb FROM Financiers WHERE PKFinancier = {0}", financierID)).ToString
    End Function

    Friend Shared Function GetPKFinancier(ByRef connexion As cConnectDatabase, integration As FinancierIntegrationPossible) As Integer
        ' Matches the Integration column against the enum member's name, so the stored text must
        ' equal that name exactly.
        Return Integer.Parse(connexion.GetDataScalar("SELECT PKFinancier FROM Financiers WHERE Integration = '" + integration.ToString + "'").ToString)
    End Function

End Class
