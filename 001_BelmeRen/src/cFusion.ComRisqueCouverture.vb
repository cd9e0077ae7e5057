' Fills the shared placeholder dictionary used for document merging with values from a commercial
' policy: risk classes, coverages split into property and liability, guarantees with their
' locations and buildings, and one entry per coverage code. Each routine queries through
' G_DBConnection.GetDataTable, filtered on client, policy number and sequence, and reads the
' French or English text by appending CodeLang ("FR" or "EN") to a column alias. Three of the
' routines take their placeholder names and source columns from the ColumnDisplayName table. Every
' value is added with Dictionary.Add, so each key must not already be present, or the call throws.
Imports BelmeRen.cFusion
Imports BelmeRen.cFusion.Entite

Partial Public Class cFusion

	Private Shared Sub GetFusionComRisque(ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal Sequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByVal Champ As String)
		' Classe(s) risque
		Dim sSQl As String = "SELECT TRIM(CONCAT(TRIM(IFNULL(CCRT.`DescEN`,'')),' ',TRIM(IFNULL(CCR.ExtraDesc,'')))) AS DescEN,
TRIM(CONCAT(TRIM(IFNULL(CCRT.`DescFR`,'')),' ',TRIM(IFNULL(CCR.ExtraDesc,'')))) AS DescFR,
CCR.`Pourcentage` FROM `CommClasseRisque` AS CCR 
JOIN `CommClasseRisqueType` AS CCRT 
  ON CCR.`FKCommClasseRisqueType` = CCRT.`PKCommClasseRisqueType` 
WHERE CCR.FKFicheClient = {0}
  AND CCR.NoPolice = {1}
  AND CCR.DlSequence = {2}
ORDER BY CCRT.CustomOrder;"
		' Rows come back in the CustomOrder of each risk type; each description joins the type
		' text and the row's extra text with a space, then trims the result.
		Dim SelectedRisk As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sSQl, FKFicheClient, FKPolice, Sequence), False)
		Dim xx As Integer = 0
		' Exactly 15 slots, numbered 0 to 14, are always written, so the template's risk
		' placeholders are cleared when there are fewer rows; with 3 rows, slots 0 to 2 get values
		' and 3 to 14 get "", and any 16th row is ignored.
		While xx <= 14
			If SelectedRisk.Rows.Count > xx Then
				' "Desc" & CodeLang must match the DescFR or DescEN alias in the query, so
				' CodeLang has to be "FR" or "EN".
				FusionedData.Add("@ClasseRiskDesc" & xx & "@", SelectedRisk.Rows(xx).Item("Desc" & CodeLang).ToString)
				FusionedData.Add("@ClasseRiskPourcent" & xx & "@", SelectedRisk.Rows(xx).Item("Pourcentage").ToString)
			Else
				FusionedData.Add("@ClasseRiskDesc" & xx & "@", "")
				FusionedData.Add("@ClasseRiskPourcent" & xx & "@", "")
			End If
			xx += 1
		End While
	End Sub

	Private Shared Sub GetFusionComCouverture(ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal Sequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByVal Champ As String, ByVal BienPasRC As Boolean)
		' Commentaire de couverture
		Dim sSQl As String
		Dim TableToUse As String
		Dim NOT_DESC_INSERT As String
		' BienPasRC True inserts NOT, which keeps only non-liability rows (those not starting with
		' 'Responsabilité') and uses the FusionCommCouv definitions; False keeps only liability
		' rows and uses FusionCommCouvRC.
		If BienPasRC Then
			NOT_DESC_INSERT = " NOT "
			TableToUse = "FusionCommCouv"
		Else
			NOT_DESC_INSERT = " "
			TableToUse = "FusionCommCouvRC"
		End If

		' When CommCouvOrdre exists in the current database, the liability split uses its Categ
		' column; otherwise it tests the French CSIO description. In the first form, a coverage
		' with no CommCouvOrdre match drops out, because its Categ is null and the LIKE test is
		' then neither true nor false.
		If G_DBConnection.TableExist("CommCouvOrdre", "DATABASE()") Then
			sSQl = "SELECT CSIO.`Code Description` AS DescEN, CSIO.`Code Description (French Translation)` AS DescFR, FLOOR(CC.Franchise) AS Franchise, FLOOR(CC.Prime) AS Prime, CC.Pourcent, FLOOR(CC.LimitGarantie) AS LimitGarantie, CC.Description
FROM `CommCouvertures` AS CC
LEFT JOIN EvrorenPublic.CodeCSIOXML AS CSIO
  ON CSIO.`Code List Name` LIKE '%coverage%'
  AND CSIO.`SubCode List Name` LIKE '%comm%'
  AND CONCAT(CSIO.PKCodeCSIOXML,'-',CSIO.`XML CodeValue`) = CC.`Code`
LEFT JOIN `CommCouvOrdre` AS CCO   
  ON CCO.CodesXML =  CONCAT(CSIO.PKCodeCSIOXML,'-',CSIO.`XML CodeValue`)  
WHERE FKFicheClient = {0}
  AND NoPolice = {1}
  AND DlSequence = {2} 
  AND CCO.Categ {3} LIKE 'Responsabilité%'
ORDER BY PKCommCouverture;"
		Else
			sSQl = "SELECT CSIO.`Code Description` AS DescEN, CSIO.`Code Description (French Translation)` AS DescFR, FLOOR(CC.Franchise) AS Franchise, FLOOR(CC.Prime) AS Prime, CC.Pourcent, FLOOR(CC.LimitGarantie) AS LimitGarantie, CC.Description
FROM `CommCouvertures` AS CC
LEFT JOIN EvrorenPublic.CodeCSIOXML AS CSIO
  ON CSIO.`Code List Name` LIKE '%coverage%'
  AND CSIO.`SubCode List Name` LIKE '%comm%'
  AND CONCAT(CSIO.PKCodeCSIOXML,'-',CSIO.`XML CodeValue`) = CC.`Code`
WHERE FKFicheClient = {0}
  AND NoPolice = {1}
  AND DlSequence = {2} 
  AND CSIO.`Code Description (French Translation)` {3} LIKE 'Responsabilité%'
ORDER BY PKCommCouverture;"
		End If
		' {3} receives the NOT fragment chosen above; the rows keep their entry order
		' (PKCommCouverture).
		Dim SelectedCoverage As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sSQl, FKFicheClient, FKPolice, Sequence, NOT_DESC_INSERT), False)

		' Each definition row gives a placeholder pattern containing '#' and, for each language,
		' the name of the result column to read.
		Dim FusionDefinitionComCouv As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT ChampName, Display_FR, Display_EN FROM EvrorenPublic.ColumnDisplayName WHERE TableName = '" & TableToUse & "';", False)
		Dim Field As String
		Dim x As Integer = 0
		While x <= 14
			For Each dr As DataRow In FusionDefinitionComCouv.Rows
				Field = dr.Item("ChampName").ToString
				' The first coverage gets placeholders with no number and the others get x + 1, so
				' x = 0 gives "", x = 1 gives "2" and x = 14 gives "15"; slot 1 is never used.
				Field = Field.Replace("#", IIf(x = 0, String.Empty, CStr(x + 1).ToString).ToString)
				If SelectedCoverage.Rows.Count > x Then
					' The Display column holds a result column name, for example Franchise or
					' DescFR, which selects the value for this row.
					FusionedData.Add(Field, SelectedCoverage.Rows(x).Item(dr.Item("Display_" & CodeLang).ToString).ToString)
				Else
					' Slots past the last coverage still get their placeholders, set to "", so the
					' template's leftover fields are cleared.
					FusionedData.Add(Field, "")
				End If
			Next
			x += 1
		End While
	End Sub

	Private Shared Sub GetFusionComGarantie(ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal Sequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByVal Champ As String)
		' Garantie

		Dim sSQl As String = "SELECT T.Francais AS DescFR, T.Anglais AS DescEN, IF(IFNULL(CG.Franchise,0) <> 0, CG.Franchise, NULL) AS Franchise, IF(IFNULL(CG.RegleProp,0) <> 0,CONCAT(CG.RegleProp,' %'), NULL) AS RegProp, IF(IFNULL(CG.MontantGarantie,0) <> 0,CG.MontantGarantie, NULL) AS MontantGarantie, CGE.Order
FROM `CommGarantie` AS CG
JOIN EvrorenPublic.Textes AS T
  ON T.NomControl LIKE CONCAT('%',CG.lblName,'%')
  AND T.NomForm = 'FicheClientFacecom'
JOIN `CommGarantieExtra` AS CGE
  ON CGE.lblName = CG.`lblName`
WHERE CG.FKFicheClient = {0}
  AND CG.NoPolice = {1}
  AND CG.DlSequence = {2}
UNION
SELECT CONCAT('        ',BL.DescFR), CONCAT('        ',BL.DescEN), IF(IFNULL(CEB.Franchise,0) <> 0, CEB.Franchise,NULL), IF(IFNULL(CEB.RegleProp,0) <> 0,CONCAT(CEB.RegleProp,' %'), NULL), IF(IFNULL(CEB.MontGar,0) <> 0,CEB.MontGar, NULL), CGE.Order + (CEB.NoEmp / 100) + (BL.PKBatimentList / 1000) AS `Order`
FROM CommEmpBatiment AS CEB
LEFT JOIN BatimentList AS BL
  ON CEB.FKBatimentList = BL.PKBatimentList
JOIN CommGarantieExtra AS CGE
  ON CGE.ExtraInfo = 'CommEmpBatiment'
WHERE CEB.FKFicheClient = {0}
  AND CEB.NoPolice = {1}
  AND CEB.DlSequence = {2}
UNION 
SELECT CONCAT('    ',CE.DescEmp), CONCAT('    ',CE.DescEmp), IF(IFNULL(CE.Franchise,0) <> 0, CE.Franchise, NULL), IF(IFNULL(CE.RegProp,0) <> 0, CONCAT(CE.RegProp,' %'), NULL), IF(IFNULL(CE.MontantGar,0) <> 0, CE.MontantGar, NULL), CGE.Order + (CE.NoEmplacement / 100)
FROM CommEmplacement AS CE
JOIN CommGarantieExtra AS CGE
  ON CGE.ExtraInfo = 'CommEmpBatiment'
WHERE CE.FKFicheClient = {0}
  AND CE.NoPolice = {1}
  AND CE.DlSequence = {2}
UNION
SELECT CONCAT('    ',CE.DescEmp), CONCAT('    ',CE.DescEmp), IF(IFNULL(CE.RefoulementEgoutFranchise,0) <> 0, CE.RefoulementEgoutFranchise, NULL), NULL, IF(IFNULL(CE.RefoulementEgoutMontGar,0) <> 0, CE.RefoulementEgoutMontGar, NULL), CGE.Order + (CE.NoEmplacement / 100)
FROM CommEmplacement AS CE
JOIN CommGarantieExtra AS CGE
  ON CGE.ExtraInfo = 'RefoulementEgout'
WHERE CE.RefoulementEgout
  AND CE.FKFicheClient = {0}
  AND CE.NoPolice = {1}
  AND CE.DlSequence = {2}
UNION
SELECT CONCAT('    ',CE.DescEmp), CONCAT('    ',CE.DescEmp), NULL, NULL, NULL, CGE.Order + (CE.NoEmplacement / 100)
FROM CommEmplacement AS CE
JOIN CommGarantieExtra AS CGE
  ON CGE.ExtraInfo = 'PerteReel'
WHERE CE.PerteReel
  AND CE.FKFicheClient = {0}
  AND CE.NoPolice = {1}
  AND CE.DlSequence = {2}
UNION
SELECT CONCAT('    ',CE.DescEmp), CONCAT('    ',CE.DescEmp), IF(IFNULL(CE.PerteLoyerFranchise,0) <> 0, CE.PerteLoyerFranchise, NULL), NULL, IF(IFNULL(CE.PerteLoyerMontGar,0) <> 0, CE.PerteLoyerMontGar, NULL), CGE.Order + (CE.NoEmplacement / 100)
FROM CommEmplacement AS CE
JOIN CommGarantieExtra AS CGE
  ON CGE.ExtraInfo = 'PerteLoyer'
WHERE CE.PerteLoyer
  AND CE.FKFicheClient = {0}
  AND CE.NoPolice = {1}
  AND CE.DlSequence = {2}
UNION
SELECT CONCAT('    ',CE.DescEmp), CONCAT('    ',CE.DescEmp), IF(IFNULL(CE.BrisMachineFranchise,0) <> 0, CE.BrisMachineFranchise, NULL), NULL, IF(IFNULL(CE.BrisMachineMontGar,0) <> 0, CE.BrisMachineMontGar, NULL), CGE.Order + (CE.NoEmplacement / 100)
FROM CommEmplacement AS CE
JOIN CommGarantieExtra AS CGE
  ON CGE.ExtraInfo = 'BrisMachine'
WHERE CE.BrisMachine
  AND CE.FKFicheClient = {0}
  AND CE.NoPolice = {1}
  AND CE.DlSequence = {2}
ORDER BY `Order`"
		' The UNION puts the main guarantees together with location rows (indented 4 spaces) and
		' building rows (indented 8). The extra rows sort just after their guarantee through
		' fractional orders: with order 5, location 2 and building 3, the location is 5.02 and the
		' building is 5.023. Zero amounts become NULL, which prints as empty text, and UNION drops
		' rows that are exact duplicates.
		Dim SelectedGarantie As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sSQl, FKFicheClient, FKPolice, Sequence), False)
		' Colonnes estimé
		Dim FusionDefinitionComGarantie As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT ChampName, Display_FR, Display_EN FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionCommGarantie';", False)
		' Each placeholder name is mapped to the list of its values, one entry per guarantee row,
		' in query order.
		Dim dicGarantie As New Dictionary(Of String, List(Of String))
		Dim LstTemp As List(Of String)

		For Each drGarantie As DataRow In SelectedGarantie.Rows
			For Each drColDisplay As DataRow In FusionDefinitionComGarantie.Rows
				If dicGarantie.ContainsKey(drColDisplay.Item("ChampName").ToString) Then
					dicGarantie.Item(drColDisplay.Item("ChampName").ToString).Add(drGarantie.Item(drColDisplay.Item("Display_" & CodeLang).ToString).ToString)
				Else
					LstTemp = New List(Of String)
					LstTemp.Add(drGarantie.Item(drColDisplay.Item("Display_" & CodeLang).ToString).ToString)
					dicGarantie.Add(drColDisplay.Item("ChampName").ToString, LstTemp)
				End If
			Next
		Next

		' With no guarantee rows, no key is added at all, unlike the other routines, which write
		' empty strings.
		If dicGarantie.Count > 0 Then
			For Each kvp As KeyValuePair(Of String, List(Of String)) In dicGarantie
				' Values are joined with the RTF line-break word, so rows "1000" and "" give "1000
				' \line ", one row per line in the merged text.
				FusionedData.Add(kvp.Key, Join(kvp.Value.ToArray, " \line "))
			Next
		End If
	End Sub

	Private Shared Sub GetFusionComCouvertureUnique(ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal Sequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByVal Champ As String)
		' Commentaire de couverture unique
		Dim sSQl As String = "SELECT CONCAT(CSIO.`XML CodeValue`,'_',CSIO.PKCodeCSIOXML) AS CodeFusion,
GROUP_CONCAT(CSIO.`Code Description`) AS DescEN,
GROUP_CONCAT(CSIO.`Code Description (French Translation)`) AS DescFR,
GROUP_CONCAT(DISTINCT CC.Franchise) AS Franchise,
GROUP_CONCAT(DISTINCT CC.Prime) AS Prime,
GROUP_CONCAT(DISTINCT CC.Pourcent) AS Pourcent,
GROUP_CONCAT(DISTINCT CC.LimitGarantie) AS LimitGarantie,
GROUP_CONCAT(DISTINCT CC.Description) AS Description
FROM EvrorenPublic.CodeCSIOXML AS CSIO
LEFT JOIN `CommCouvertures` AS CC
  ON  CONCAT(CSIO.PKCodeCSIOXML,'-',CSIO.`XML CodeValue`) = CC.`Code`
  AND FKFicheClient = {0}
  AND NoPolice = {1}
  AND DlSequence = {2} 
WHERE CSIO.`XML CodeValue` IS NOT NULL
  AND CSIO.`Code List Name` LIKE '%coverage%'
  AND CSIO.`SubCode List Name` LIKE '%comm%'
  AND CSIO.`XML CodeValue` IS NOT NULL
GROUP BY CONCAT(CSIO.PKCodeCSIOXML,'-',CSIO.`XML CodeValue`)"
		' The query starts from every commercial CSIO coverage code and LEFT JOINs this policy's
		' coverages, so each code yields a row with empty values when the policy lacks it. Several
		' coverages with the same code are merged by GROUP_CONCAT, with duplicate values removed.
		Dim SelectedCoverage As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sSQl, FKFicheClient, FKPolice, Sequence), False)
		Dim FusionDefinitionComCouv As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT ChampName, Display_FR, Display_EN FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionCommCouv';", False)
		Dim Field As String
		Dim ResGroup As String
		For Each drCouverture As DataRow In SelectedCoverage.Rows
			For Each drColDisplay As DataRow In FusionDefinitionComCouv.Rows
				Field = drColDisplay.Item("ChampName").ToString
				' The '#' is replaced by CodeFusion (the XML code value, '_', then the CSIO key),
				' which gives one placeholder set per code.
				Field = Field.Replace("#", drCouverture.Item("CodeFusion").ToString)
				' Only placeholders that appear in Champ are added, which keeps the dictionary
				' limited to fields the template uses.
				If Champ.Contains(Field) Then
					ResGroup = drCouverture.Item(drColDisplay.Item("Display_" & CodeLang).ToString).ToString
					' Numeric values are rounded to two decimals, so "1234.5678" becomes 1234.57.
					If IsNumeric(ResGroup) Then
						ResGroup = Math.Round(EvrorenCDec(ResGroup), 2).ToString()
					End If
					' A negative sequence still adds the key, but blanks its value.
					If Sequence < 0 Then
						ResGroup = ""
					End If
					FusionedData.Add(Field, ResGroup)
				End If
			Next
		Next
	End Sub

End Class
