' Produces a one-month sales tax summary for the ledger. Generate turns the given date into a
' month range, builds one SQL statement from it, and returns whatever table the connection gives
' back, unchanged. Nothing is kept between calls.
Imports BelmeRen

Public Class GLDetailsTaxe

    ''' <summary>
    ''' Builds the sales tax summary as one UNION query: account rows, then a bold total for each
    ''' tax, then the balance of code 9. There is no ORDER BY, so the row order is whatever the
    ''' server returns. Operations count when their DatePeriode falls in the month of periode,
    ''' from its first day up to but not including the first day of the next month.
    ''' </summary>
    Public Function Generate(ByVal configuration As GLConfiguration, ByVal periode As Date, ByRef connexion As cConnectDatabaseForComptabilite) As BelmeRen.cEvrorenDataTable

        ' The day is forced to 1, so any date in the month gives the same range. For a periode on
        ' the 17th, the bounds become the 1st of that month and the 1st of the next. AddMonths(1)
        ' carries a December range into January of the following year.
        Dim debut As New Date(periode.Year, periode.Month, 1)
        ' Both bounds go into every {0}/{1} slot as quoted text, so the whole statement shares one
        ' range. Single-account rows sum GLOperation directly. Each bold total first groups
        ' operations per code in subqueries and only then joins them, which keeps source and
        ' destination sums from multiplying each other. A total takes all destination amounts of
        ' its two codes minus all their source amounts: if account 57 received 150, 56 received 20
        ' and 56 sent 100, Total TPS is 170 − 100 = 70. Because this is UNION and not UNION ALL,
        ' two identical rows collapse into one.
        Dim query As String = String.Format("SELECT GLCode.Name AS Compte, SUM(IFNULL(Source.Amount, 0)), 0 AS NeeToBeBold" &
            "	FROM   GLCode " &
            "	  LEFT JOIN GLOperation Source ON GLCode.FKCode = Source.FKCodeSource" &
            "	WHERE  GLCode.PKGLCode = 56 AND (Source.DatePeriode >= '{0}' AND Source.DatePeriode < '{1}')" &
            "	UNION" &
            "	SELECT GLCode.Name AS Compte, SUM(IFNULL(Destination.Amount, 0)), 0 AS NeeToBeBold" &
            "	FROM   GLCode " &
            "	  LEFT JOIN GLOperation Destination ON GLCode.FKCode = Destination.FKCodeDestination" &
            "	WHERE  GLCode.PKGLCode = 57 AND (Destination.DatePeriode >= '{0}' AND Destination.DatePeriode < '{1}')" &
            "	UNION" &
            "	SELECT 'Total TPS' AS Compte, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)) AS 'Total', 1 AS NeeToBeBold" &
            "	FROM   GLCode" &
            "	       LEFT JOIN (SELECT FKCodeSource, SUM(Amount) AS Amount FROM GLOperation" &
            "	         WHERE DatePeriode >= '{0}' AND DatePeriode < '{1}' GROUP BY FKCodeSource) Source" &
            "	         ON GLCode.FKCode = Source.FKCodeSource" &
            "	       LEFT JOIN (SELECT FKCodeDestination, SUM(Amount) AS Amount FROM GLOperation" &
            "	         WHERE DatePeriode >= '{0}' AND DatePeriode < '{1}' GROUP BY FKCodeDestination) Destination" &
            "	         ON GLCode.FKCode = Destination.FKCodeDestination" &
            "	WHERE  GLCode.PKGLCode IN (56, 57)" &
            "	UNION" &
            "	SELECT GLCode.Name AS Compte, SUM(IFNULL(Source.Amount, 0)), 0 AS NeeToBeBold" &
            "	FROM   GLCode " &
            "	  LEFT JOIN GLOperation Source ON GLCode.FKCode = Source.FKCodeSource" &
            "	WHERE  GLCode.PKGLCode = 62 AND (Source.DatePeriode >= '{0}' AND Source.DatePeriode < '{1}')" &
            "	UNION" &
            "	SELECT GLCode.Name AS Compte, SUM(IFNULL(Destination.Amount, 0)), 0 AS NeeToBeBold" &
            "	FROM   GLCode " &
            "	  LEFT JOIN GLOperation Destination ON GLCode.FKCode = Destination.FKCodeDestination" &
            "	WHERE  GLCode.PKGLCode = 63 AND (Destination.DatePeriode >= '{0}' AND Destination.DatePeriode < '{1}')" &
            "	UNION" &
            "	SELECT 'Total TVQ' AS Compte, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)) AS 'Total', 1 AS NeeToBeBold" &
            "	FROM   GLCode" &
            "	       LEFT JOIN (SELECT FKCodeSource, SUM(Amount) AS Amount FROM GLOperation" &
            "	         WHERE DatePeriode >= '{0}' AND DatePeriode < '{1}' GROUP BY FKCodeSource) Source" &
            "	         ON GLCode.FKCode = Source.FKCodeSource" &
            "	       LEFT JOIN (SELECT FKCodeDestination, SUM(Amount) AS Amount FROM GLOperation" &
            "	         WHERE DatePeriode >= '{0}' AND DatePeriode < '{1}' GROUP BY FKCodeDestination) Destination" &
            "	         ON GLCode.FKCode = Destination.FKCodeDestination" &
            "	WHERE  GLCode.PKGLCode IN (62, 63)" &
            "	UNION" &
            "	SELECT Name AS Compte, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)) AS 'Total', 1 AS NeeToBeBold" &
            "	FROM   GLCode" &
            "	       LEFT JOIN (SELECT FKCodeSource, SUM(Amount) AS Amount FROM GLOperation" &
            "	         WHERE DatePeriode >= '{0}' AND DatePeriode < '{1}' GROUP BY FKCodeSource) Source" &
            "	         ON GLCode.FKCode = Source.FKCodeSource" &
            "	       LEFT JOIN (SELECT FKCodeDestination, SUM(Amount) AS Amount FROM GLOperation" &
            "	         WHERE DatePeriode >= '{0}' AND DatePeriode < '{1}' GROUP BY FKCodeDestination) Destination" &
            "	         ON GLCode.FKCode = Destination.FKCodeDestination" &
            "	WHERE  GLCode.PKGLCode = 9", debut.ToMysqlDateString(), debut.AddMonths(1).ToMysqlDateString())

        ' The returned table keeps the query's column names, Compte and NeeToBeBold, with 1
        ' marking the tax totals and the code 9 row, so callers can style those rows by that
        ' column.
        Return connexion.GetDataTable(query, False)

    End Function

End Class
