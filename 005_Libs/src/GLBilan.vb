' Builds a balance-sheet report by running six SQL queries over GLCode, GLCodeGroupTotal and
' GLOperation, in this order: assets, liabilities, share capital, profits, owners' equity and
' liabilities plus equity. Each query result becomes one DataTable in a DataSet. Most sections
' open with a header row and end with a bold total row computed in .NET. Those totals feed the
' last two single-row queries, so the order of steps matters, and so do the table indexes 0 to 5.
' Finally, every row is copied into one cEvrorenDataTable and given display columns NewTotal and
' NewTotalBankAccount.
Imports System.Data
Imports System.Globalization
Imports BelmeRen

Public Class GLBilan
	''' <summary>
	''' Génère le datatable pour le bilan
	''' </summary>
	''' <param name="startDate">Date de début</param>
	''' <param name="endDate">Date de fin</param>
	''' <param name="userID">Identifiant de l'usager</param>
	''' <param name="succursaleID">Identifiant de la succursale</param>
	''' <param name="connexion">Connexion à laBD</param>
	''' <returns>Retourne un DataTable</returns>
	Public Shared Function Generate(startDate As Date, endDate As Date, userID As Integer, succursaleID As Integer,
									ByRef connexion As cConnectDatabase) As cEvrorenDataTable

		' Later steps reach the sections by position (Tables(0) to Tables(5)), so each section
		' must be added in this exact order.
		Dim ds As New DataSet("BilanReport")

		' The first SELECT is a constant "ACTIF" header row with TotalNull = 1 and Code 0, so
		' ORDER BY Code puts it ahead of positive account codes. The second SELECT builds one row
		' per total code in GLCodeGroupTotal by netting its member codes over the half-open range
		' [startDate, endDate). Each side is pre-summed in a derived table, so joining both the
		' source and destination sides gives one row per member and does not multiply amounts. For
		' a bank account with destination 500 and source 200, TotalBankAccount is 300 and Total is
		' 0. For a non-bank account, Total is 300 and TotalBankAccount is 0. Type 3 always puts
		' the net in Total. HAVING keeps rows of type 2 and type 4 only when Total or
		' TotalBankAccount is non-zero.
		ds.Tables.Add(connexion.GetDataTable(
			String.Format(
				"SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode,CAST('ACTIF' AS CHAR(30)) AS NAME, " &
				"CAST(0 AS DECIMAL(12,2)) AS AmountSource, CAST(0 AS DECIMAL(12,2)) AS AmountDestination, " &
				"CAST(0 AS DECIMAL(12,2)) AS TotalBankAccount, CAST(0 AS DECIMAL(12,2)) AS Total, " &
				"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 1 AS TotalNull " &
				"UNION SELECT CAST(GLCode.PKGLCode AS SIGNED INTEGER) AS PKGLCode, " &
				"CAST(CONCAT(DeepPrequel,CODE,'-',NAME) AS CHAR(30)) AS NAME, " &
				"CAST(SUM(IFNULL(Source.Amount, 0)) AS DECIMAL(12,2)) AS AmountSource, " &
				"CAST(SUM(IFNULL(Destination.Amount, 0)) AS DECIMAL(12,2)) AS AmountDestination, " &
				"CAST(IF(GLCode.IsBankAccount, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)), 0) AS DECIMAL(12, 2)) AS TotalBankAccount, " &
				"CAST( IF( GLCode.FKTypeCode = 3, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)), " &
				"IF(GLCode.IsBankAccount, 0, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0))) ) AS DECIMAL(12, 2) ) AS Total, " &
				"GLCode.FKTypeCode, GLCode.DeepLevel, GLCode.Code, 0 AS TotalNull " &
				"FROM GLCode " &
				"LEFT JOIN GLCodeGroupTotal ON GLCodeGroupTotal.FKCodeTotal = GLCode.PKGLCode " &
				"LEFT JOIN (SELECT FKCodeSource, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{0}' AND DateEffective < '{1}' GROUP BY FKCodeSource) Source ON GLCodeGroupTotal.FKCode = Source.FKCodeSource " &
				"LEFT JOIN (SELECT FKCodeDestination, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{0}' AND DateEffective < '{1}' GROUP BY FKCodeDestination) Destination ON GLCodeGroupTotal.FKCode = Destination.FKCodeDestination " &
				"WHERE GLCode.Code < 2000 " &
				"GROUP BY GLCodeGroupTotal.FKCodeTotal " &
				" HAVING (FKTypeCode <> 2 OR (FKTypeCode = 2 AND Total <> 0 OR TotalBankAccount <> 0)) AND (FKTypeCode <> 4 OR (FKTypeCode = 4 AND Total <> 0 OR TotalBankAccount <> 0)) " &
				"ORDER BY Code",
				startDate.ToMysqlDateTimeString(),
				endDate.ToMysqlDateTimeString()
			),
			False
		))

		ds.Tables(0).TableName = "Actif"
		' NeeToBeBold marks rows the report shows in bold; here only the appended total row sets
		' it to True.
		ds.Tables(0).Columns.Add("NeeToBeBold", GetType(Boolean))
		ds.Tables(0).Columns("NeeToBeBold").DefaultValue = False

		' Calcul du total actif
		Dim totalActif As String = ds.Tables(0).Compute("SUM(Total)", "FKTypeCode = 3 OR FKTypeCode = 4 OR FKTypeCode = 5 OR FKTypeCode = 1").ToString()

		' When no rows have FKTypeCode 1, 3, 4 or 5, Compute returns DBNull, whose string is
		' empty, so the code substitutes "0" before parsing. The header row has FKTypeCode 0, so
		' it never counts toward this sum.
		If totalActif.IsNullOrEmpty() Then
			totalActif = "0"
		End If

		' Compute's result is turned into text with the current culture, and Decimal.Parse reads
		' it back with the same culture, so the value round-trips.
		Dim actif As Decimal = Decimal.Parse(totalActif)

		' The appended total row uses TotalNull = 0 and a zero TotalBankAccount, so the final pass
		' copies its Total into NewTotal.
		Dim newRow As DataRow = ds.Tables(0).NewRow()
		newRow("PKGLCode") = "0"
		newRow("Name") = "Total actif"
		newRow("AmountSource") = 0.00
		newRow("AmountDestination") = 0.00
		newRow("TotalBankAccount") = 0.00
		newRow("FKTypeCode") = 0
		newRow("DeepLevel") = 0
		newRow("Code") = 0
		newRow("TotalNull") = 0
		newRow("Total") = actif
		newRow("NeeToBeBold") = True
		ds.Tables(0).Rows.Add(newRow)
		' Fin Calcul du total actif


		ds.Tables.Add(connexion.GetDataTable(
			String.Format(
				"SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode,CAST('PASSIF' AS CHAR(30)) AS NAME, " &
				"CAST(0 AS DECIMAL(12,2)) AS AmountSource, CAST(0 AS DECIMAL(12,2)) AS AmountDestination, " &
				"CAST(0 AS DECIMAL(12,2)) AS TotalBankAccount, CAST(0 AS DECIMAL(12,2)) AS Total, " &
				"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 1 TotalNull " &
				"UNION SELECT CAST(GLCode.PKGLCode AS SIGNED INTEGER) AS PKGLCode, " &
				"CAST(CONCAT(DeepPrequel,CODE,'-',NAME) AS CHAR(30)) AS NAME, " &
				"CAST(SUM(IFNULL(Source.Amount, 0)) AS DECIMAL(12,2)) AS AmountSource, " &
				"CAST(SUM(IFNULL(Destination.Amount, 0)) AS DECIMAL(12,2)) AS AmountDestination, " &
				"CAST(IF(GLCode.IsBankAccount, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)), 0) AS DECIMAL(12, 2)) AS TotalBankAccount, " &
				"CAST( IF( GLCode.FKTypeCode = 3, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)), " &
				"IF(GLCode.IsBankAccount, 0, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0))) ) AS DECIMAL(12, 2) ) AS Total, " &
				"GLCode.FKTypeCode, GLCode.DeepLevel, GLCode.Code, 0 TotalNull " &
				"FROM GLCode " &
				"LEFT JOIN GLCodeGroupTotal ON GLCodeGroupTotal.FKCodeTotal = GLCode.PKGLCode " &
				"LEFT JOIN (SELECT FKCodeSource, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{0}' AND DateEffective < '{1}' GROUP BY FKCodeSource) Source ON GLCodeGroupTotal.FKCode = Source.FKCodeSource " &
				"LEFT JOIN (SELECT FKCodeDestination, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{0}' AND DateEffective < '{1}' GROUP BY FKCodeDestination) Destination ON GLCodeGroupTotal.FKCode = Destination.FKCodeDestination " &
				"WHERE GLCode.Code < 3000 AND GLCode.Code >= 2000 " &
				"GROUP BY GLCodeGroupTotal.FKCodeTotal " &
				" HAVING (FKTypeCode <> 2 OR (FKTypeCode = 2 AND Total <> 0 OR TotalBankAccount <> 0)) AND (FKTypeCode <> 4 OR (FKTypeCode = 4 AND Total <> 0 OR TotalBankAccount <> 0))" &
				"ORDER BY Code",
				startDate.ToMysqlDateTimeString(),
				endDate.ToMysqlDateTimeString()
			),
			False
		))

		' Same query shape as the assets query, restricted to codes 2000 to 2999.
		ds.Tables(1).TableName = "Passif"

		ds.Tables(1).Columns.Add("NeeToBeBold", GetType(Boolean))
		ds.Tables(1).Columns("NeeToBeBold").DefaultValue = False

		' Calcul du total passif
		Dim totalPassifStr As String = ds.Tables(1).Compute("SUM(Total)", " (FKTypeCode <> 2 OR (FKTypeCode = 2 AND Total <> 0 OR TotalBankAccount <> 0)) AND (FKTypeCode <> 4 OR (FKTypeCode = 4 AND Total <> 0 OR TotalBankAccount <> 0))").ToString()
		If totalPassifStr.IsNullOrEmpty() Then
			totalPassifStr = "0"
		End If
		' The Compute filter repeats the query's HAVING test, so every returned row is summed.
		' That includes the PASSIF header, whose FKTypeCode is 0 and whose Total is 0. The
		' empty-result guard above keeps Decimal.Parse from receiving an empty string.
		Dim totalPassif As Decimal = Decimal.Parse(totalPassifStr)
		newRow = ds.Tables(1).NewRow()
		newRow("PKGLCode") = "0"
		newRow("Name") = "Total passif"
		newRow("AmountSource") = 0.00
		newRow("AmountDestination") = 0.00
		newRow("TotalBankAccount") = 0.00
		newRow("Total") = "0"
		newRow("FKTypeCode") = 0
		newRow("DeepLevel") = 0
		newRow("Code") = 0
		newRow("TotalNull") = 0
		newRow("Total") = totalPassif
		newRow("NeeToBeBold") = True
		ds.Tables(1).Rows.Add(newRow)
		' Fin Calcul du total passif


		ds.Tables.Add(connexion.GetDataTable(
			"SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode,CAST('CAPITAL-ACTION' AS CHAR(30)) AS NAME, " &
			"CAST(0 AS DECIMAL(12,2)) AS AmountSource, CAST(0 AS DECIMAL(12,2)) AS AmountDestination, " &
			"CAST(0 AS DECIMAL(12,2)) AS TotalBankAccount, CAST(0 AS DECIMAL(12,2)) AS Total, " &
			"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 1 AS TotalNull " &
			"UNION SELECT CAST(GLCode.PKGLCode AS SIGNED INTEGER) AS PKGLCode, " &
			"CAST(CONCAT(DeepPrequel,CODE,'-',NAME) AS CHAR(30)) AS NAME, " &
			"CAST(SUM(IFNULL(Source.Amount, 0)) AS DECIMAL(12,2)) AS AmountSource, " &
			"CAST(SUM(IFNULL(Destination.Amount, 0)) AS DECIMAL(12,2)) AS AmountDestination, " &
			"CAST(IF(GLCode.IsBankAccount, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)), 0) AS DECIMAL(12, 2)) AS TotalBankAccount, " &
			"CAST( IF( GLCode.FKTypeCode = 3, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)), " &
			"IF(GLCode.IsBankAccount, 0, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0))) ) AS DECIMAL(12, 2) ) AS Total, " &
			"GLCode.FKTypeCode, GLCode.DeepLevel, GLCode.Code, 0 AS TotalNull " &
			"FROM GLCode " &
			"LEFT JOIN GLCodeGroupTotal ON GLCodeGroupTotal.FKCodeTotal = GLCode.PKGLCode " &
			"LEFT JOIN GLOperation Source ON GLCodeGroupTotal.FKCode = Source.FKCodeSource " &
			"LEFT JOIN GLOperation Destination ON GLCodeGroupTotal.FKCode = Destination.FKCodeDestination " &
			"WHERE (Source.PKGLOperation Is NULL And Destination.PKGLOperation Is NULL) " &
			"AND GLCode.Code >= 3000 AND GLCode.Code < 3000 " &
			"GROUP BY GLCodeGroupTotal.FKCodeTotal " &
			" HAVING (FKTypeCode <> 2 OR (FKTypeCode = 2 AND Total <> 0 OR TotalBankAccount <> 0)) AND (FKTypeCode <> 4 OR (FKTypeCode = 4 AND Total <> 0 OR TotalBankAccount <> 0)) " &
			"ORDER BY Code", False
		))


		' This query joins GLOperation rows directly, keeps only codes with no operation on either
		' side, and has no date range.
		ds.Tables(2).TableName = "Capital action"

		ds.Tables(2).Columns.Add("NeeToBeBold", GetType(Boolean))
		ds.Tables(2).Columns("NeeToBeBold").DefaultValue = False

		' The header row always carries Total 0, so SUM has at least one non-null value and the
		' result can be parsed without an empty-string guard.
		Dim totalCapitalAction As Decimal = Decimal.Parse(ds.Tables(2).Compute("SUM(Total)", String.Empty).ToString())

		newRow = ds.Tables(2).NewRow()
		newRow("PKGLCode") = 0
		newRow("Name") = "Total capital action"
		newRow("AmountSource") = 0.00
		newRow("AmountDestination") = 0.00
		newRow("TotalBankAccount") = 0.00
		newRow("FKTypeCode") = 0
		newRow("DeepLevel") = 0
		newRow("Code") = 0
		newRow("TotalNull") = 0
		newRow("Total") = totalCapitalAction
		newRow("NeeToBeBold") = True
		ds.Tables(2).Rows.Add(newRow)

		' This query returns exactly three rows: the header, then two summary rows. The two
		' summary SELECTs use aggregates with no GROUP BY, so each always yields one row.
		' "Bénéfice non répartis" sums codes under 2000 over the range shifted back one month ({0}
		' and {1}). "Bénéfice net" sums codes 3000 to 4999 over the requested range ({2} and {3}).
		' Both leave out groups whose total code has FKTypeCode 1, and each sets Total to NULL
		' when IsBankAccount holds.
		ds.Tables.Add(connexion.GetDataTable(
			String.Format(
				"SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode,CAST('BENEFICES' AS CHAR(30)) AS NAME, " &
				"CAST(0 AS DECIMAL(12,2)) AS AmountSource, CAST(0 AS DECIMAL(12,2)) AS AmountDestination, " &
				"CAST(0 AS DECIMAL(12,2)) AS TotalBankAccount, CAST(0 AS DECIMAL(12,2)) AS Total, " &
				"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 1 TotalNull " &
				"UNION SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode, CAST('  Bénéfice non répartis' AS CHAR(30)) AS NAME, " &
				"CAST(SUM(IFNULL(Source.Amount, 0)) AS DECIMAL(12,2)) AS AmountSource, " &
				"CAST(SUM(IFNULL(Destination.Amount, 0)) AS DECIMAL(12,2)) AS AmountDestination, " &
				"CAST(IF(GLCode.IsBankAccount, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0)), 0) AS DECIMAL(12,2)) AS TotalBankAccount, " &
				"CAST(IF(GLCode.IsBankAccount, NULL, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0))) AS DECIMAL(12,2)) AS Total, " &
				"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 0 TotalNull " &
				"FROM GLCode " &
				"LEFT JOIN GLCodeGroupTotal ON GLCodeGroupTotal.FKCodeTotal = GLCode.PKGLCode " &
				"LEFT JOIN (SELECT FKCodeSource, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{0}' AND DateEffective < '{1}' GROUP BY FKCodeSource) Source ON GLCodeGroupTotal.FKCode = Source.FKCodeSource " &
				"LEFT JOIN (SELECT FKCodeDestination, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{0}' AND DateEffective < '{1}' GROUP BY FKCodeDestination) Destination ON GLCodeGroupTotal.FKCode = Destination.FKCodeDestination " &
				"WHERE GLCodeGroupTotal.FKCodeTotal NOT IN (SELECT PKGLCode FROM GLCode WHERE GLCode.FKTypeCode = 1 AND GLCode.Code < 2000) AND GLCode.Code < 2000 " &
				"UNION SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode, CAST('  Bénéfice net' AS CHAR(30)) AS NAME, " &
				" CAST(SUM(IFNULL(Source.Amount, 0)) AS DECIMAL(12, 2)) AS AmountSource, " &
				" CAST(SUM(IFNULL(Destination.Amount, 0)) AS DECIMAL(12, 2)) AS AmountDestination, " &
				" CAST(0 AS DECIMAL(12,2)) AS TotalBankAccount, " &
				" CAST(IF(GLCode.IsBankAccount, NULL, SUM(IFNULL(Destination.Amount, 0)) - SUM(IFNULL(Source.Amount, 0))) AS DECIMAL(12,2)) AS Total, " &
				"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 0 TotalNull " &
				"FROM GLCode " &
				"LEFT JOIN GLCodeGroupTotal ON GLCodeGroupTotal.FKCodeTotal = GLCode.PKGLCode " &
				"LEFT JOIN (SELECT FKCodeSource, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{2}' AND DateEffective < '{3}' GROUP BY FKCodeSource) Source ON GLCodeGroupTotal.FKCode = Source.FKCodeSource " &
				"LEFT JOIN (SELECT FKCodeDestination, SUM(Amount) AS Amount FROM GLOperation WHERE DateEffective >= '{2}' AND DateEffective < '{3}' GROUP BY FKCodeDestination) Destination ON GLCodeGroupTotal.FKCode = Destination.FKCodeDestination " &
				"WHERE GLCodeGroupTotal.FKCodeTotal NOT IN (SELECT PKGLCode FROM GLCode WHERE GLCode.FKTypeCode = 1 AND GLCode.Code >= 3000 AND GLCode.Code < 5000)" &
				"AND GLCode.Code >= 3000 AND GLCode.Code < 5000",
				startDate.AddMonths(-1).ToMysqlDateTimeString(),
				endDate.AddMonths(-1).ToMysqlDateTimeString(),
				startDate.ToMysqlDateTimeString(),
				endDate.ToMysqlDateTimeString()
			), False
		))

		ds.Tables(3).TableName = "Benefice"

		ds.Tables(3).Columns.Add("NeeToBeBold", GetType(Boolean))
		ds.Tables(3).Columns("NeeToBeBold").DefaultValue = False

		' SUM skips a NULL Total from either summary row, and the header's 0 keeps the result
		' non-null, so Decimal.Parse always receives a number.
		Dim totalBenefice As Decimal = Decimal.Parse(ds.Tables(3).Compute("SUM(Total)", String.Empty).ToString())

		newRow = ds.Tables(3).NewRow()
		newRow("PKGLCode") = "0"
		newRow("Name") = "Total bénéfice"
		newRow("AmountSource") = 0.00
		newRow("AmountDestination") = 0.00
		newRow("TotalBankAccount") = 0.00
		newRow("Total") = 0.00
		newRow("FKTypeCode") = 0
		newRow("DeepLevel") = 0
		newRow("Code") = 0
		newRow("TotalNull") = 0
		newRow("Total") = totalBenefice
		newRow("NeeToBeBold") = True
		ds.Tables(3).Rows.Add(newRow)


		' The owners' equity total is computed in .NET and echoed back as a one-row query.
		' Formatting with InvariantCulture writes the decimal point as ".", which SQL requires.
		' For example, 1000.50 plus 250 becomes CAST(1250.50 AS DECIMAL(12,2)), whereas a comma
		' culture would produce invalid SQL.
		ds.Tables.Add(connexion.GetDataTable(
			String.Format(
				CultureInfo.InvariantCulture,
				"SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode, CAST('Avoir des propriétaires' AS CHAR(30)) AS NAME, " &
				"CAST(0 AS DECIMAL(12,2)) AS AmountSource, CAST(0 AS DECIMAL(12,2)) AS AmountDestination," &
				"CAST(0 AS DECIMAL(12,2)) AS TotalBankAccount, CASt({0} AS DECIMAL(12,2)) AS Total, " &
				"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 0 TotalNull",
				totalCapitalAction + totalBenefice), False
			))

		ds.Tables(4).TableName = "Avoir des propriértaires"

		ds.Tables(4).Columns.Add("NeeToBeBold", GetType(Boolean))
		ds.Tables(4).Columns("NeeToBeBold").DefaultValue = True

		' The default is set only after the column is added, so the one row already present is
		' marked bold explicitly.
		Dim row As DataRow = ds.Tables(4).Rows(0)
		row("NeeToBeBold") = True

		' The combined total adds liabilities to owners' equity (capital plus profits), again
		' formatted invariantly for SQL.
		ds.Tables.Add(connexion.GetDataTable(
			String.Format(
				CultureInfo.InvariantCulture,
				"SELECT CAST(0 AS SIGNED INTEGER) AS PKGLCode, CAST('Passif et avoir' AS CHAR(30)) AS NAME, " &
				"CAST(0 AS DECIMAL(12,2)) AS AmountSource, CAST(0 AS DECIMAL(12,2)) AS AmountDestination, " &
				"CAST(0 AS DECIMAL(12,2)) AS TotalBankAccount, CAST({0} AS DECIMAL(12,2)) AS Total, " &
				"0 AS FKTypeCode, 0 AS DeepLevel, 0 AS Code, 0 TotalNull",
				totalCapitalAction + totalBenefice + totalPassif), False
			))
		ds.Tables(5).TableName = "Passif et avoir"

		ds.Tables(5).Columns.Add("NeeToBeBold", GetType(Boolean))
		ds.Tables(5).Columns("NeeToBeBold").DefaultValue = True

		row = ds.Tables(5).Rows(0)
		row("NeeToBeBold") = True

		'****************************************************
		'*Traitement pour mettre les valeurs totaux à null
		' si les comptes de banque ne sont pas égaux à 0
		'****************************************************
		Dim table As DataTable
		' item accumulates the rows of all six sections into one table, in the order they were
		' added to ds.
		Dim item As New cEvrorenDataTable

		For Each table In ds.Tables
			' MariaDB types CAST(0 AS SIGNED) as INT where MySQL gives BIGINT, so later tables' rows are imported
			' into the first table's columns rather than merged.
			If CType(item, DataTable).Columns.Count = 0 Then item.Add(table) Else For Each r As DataRow In table.Rows : CType(item, DataTable).ImportRow(r) : Next
		Next

		' These two columns hold what the report displays. The original Total and TotalBankAccount
		' values stay unchanged beside them.
		CType(item, DataTable).Columns.Add("NewTotal", GetType(Decimal))
		CType(item, DataTable).Columns.Add("NewTotalBankAccount", GetType(Decimal))

		' Each row shows at most one amount: NewTotal or NewTotalBankAccount, never both.
		For Each aItem As DataRow In CType(item, DataTable).Rows
			' Decimal zero prints as "0.00" or "0" depending on its stored scale, so both forms
			' count as zero. A SQL value of 0.00 and a zero assigned in .NET can differ in scale.
			If (Convert.ToString(aItem("TotalBankAccount"), CultureInfo.InvariantCulture) = "0.00" Or Convert.ToString(aItem("TotalBankAccount"), CultureInfo.InvariantCulture) = "0") Then
				aItem("NewTotalBankAccount") = DBNull.Value
				' Header rows carry TotalNull = 1, so their amount cell stays blank. For example,
				' an account row with TotalBankAccount 0.00, TotalNull 0 and Total 150 gets
				' NewTotal 150.
				If aItem("TotalNull").ToString = "0" Then
					aItem("NewTotal") = aItem("Total")
				Else
					aItem("NewTotal") = DBNull.Value
					aItem("NewTotalBankAccount") = DBNull.Value
				End If
			Else
				' For a bank account with a non-zero net, NewTotal is cleared and only the bank
				' amount is shown. For example, TotalBankAccount 300 gives NewTotal DBNull and
				' NewTotalBankAccount 300.
				aItem("NewTotal") = DBNull.Value
				aItem("NewTotalBankAccount") = DBNull.Value
				aItem("NewTotalBankAccount") = aItem("TotalBankAccount")
			End If
		Next

		' The returned table lists the sections in order, each with its header, detail rows and
		' bold total where one was appended.
		Return item
	End Function
End Class
