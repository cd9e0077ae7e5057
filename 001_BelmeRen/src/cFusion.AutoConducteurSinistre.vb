Partial Public Class cFusion
    ''' <summary>
    ''' Fills FusionedData with placeholder values for up to four drivers of the policy, ranked by
    ''' their roles on the vehicles in VehNo. Each driver's slot also gets its record fields from
    ''' the three helper methods, and all found drivers are then passed together to
    ''' GetFusionAutoConducteurCondamAll. VehNo and Champ are pasted into SQL IN lists, so each must
    ''' already be a comma-separated list of SQL literals. Add throws on a duplicate key, so
    ''' FusionedData must not already hold any key produced here.
    ''' </summary>
    Private Shared Sub GetFusionAutoConducteur(FKFicheClient As Integer, NoPolice As Integer, VehNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim result As DataTable
        Dim resultConvert As DataTable
        ' Suffix per slot, indexed by i from 1 to 4; index 0 is never read. Slot 1 gets no suffix,
        ' so "@X#@" becomes "@X@", and slots 2 to 4 become "@X2@" to "@X4@".
        Dim keys As String() = {"", "", "2", "3", "4"}
        Dim lstNoCond As String = String.Empty
        Dim ChampFilter As String = Nothing
        ' When Champ is non-blank, only mapping rows whose ChampName is listed in Champ, with or
        ' without its '#', are read. When Champ is blank, ChampFilter stays Nothing, which
        ' concatenates as an empty string, so every mapping row is read.
        If Champ.Trim <> "" Then
            ChampFilter = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If
        ' Each mapping row pairs a ChampName placeholder with a Display_<CodeLang> column that
        ' names the result column holding its value.
        resultConvert = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionAutoConducteur#' " + ChampFilter, False)
        ' Every UNION branch tags each driver row with a weight: 7 for the main driver, 3, 2 and 1
        ' for the occasional drivers 1 to 3, and 0 for the secondary driver. The 0-weight branch
        ' with no NoCond condition lets a driver with no role still appear. Grouping by NoCond
        ' sums the weights. For example, main driver on one vehicle (7) ranks above occasional
        ' driver 1 on two vehicles (3+3=6). Ties sort by NoCond, and only the top four are kept.
        result = mEvroren.G_DBConnection.GetDataTable("SELECT SUM(Weight),T.* FROM 
(SELECT csio.`DescFR` AS LienAssFR, csio.DescEN AS LienAssEN, AC.*,fctDateFormat(CondNaissance) AS CondNaissance_fromated,CoursConduite AS CoursConduite_fromated,fctDateFormat(DatePermCan)   AS DatePermCan_fromated,fctDateFormat(DatePermExt)   AS DatePermExt_fromated,fctDateFormat(DateEmb)       AS DateEmb_fromated,fctDateFormat(DateCondam1)   AS DateCondam1_fromated,fctDateFormat(DateCondam2)   AS DateCondam2_fromated,fctDateFormat(DateCondam3)   AS DateCondam3_fromated,fctDateFormat(DateCondam4)   AS DateCondam4_fromated,AV.VehNo, 7 AS Weight FROM `AutoConducteurs` AC LEFT JOIN `AutoVehicules` AV ON AV.`FKFicheClient` = AC.`FKFicheClient` AND AV.`NoPolice` = AC.`NoPolice` AND AV.`DlSequence` = AC.`DlSequence` AND AC.`NoCond` = NoCondPrinc LEFT JOIN `EvrorenPublic`.`CodeCSIO` as csio on csio.`Groupe` = 'DRACD' and csio.`Code` = AC.`LienAss` 
WHERE AC.`FKFicheClient` = " & FKFicheClient & "
  AND AC.`NoPolice` = " & NoPolice & "
  AND `VehNo` IN (" & VehNo & ")
  AND AC.`DlSequence`= " & DlSequence & "
UNION ALL
SELECT csio.`DescFR` AS LienAssFR, csio.DescEN AS LienAssEN, AC.*,fctDateFormat(CondNaissance) AS CondNaissance_fromated,CoursConduite AS CoursConduite_fromated,fctDateFormat(DatePermCan)   AS DatePermCan_fromated,fctDateFormat(DatePermExt)   AS DatePermExt_fromated,fctDateFormat(DateEmb)       AS DateEmb_fromated,fctDateFormat(DateCondam1)   AS DateCondam1_fromated,fctDateFormat(DateCondam2)   AS DateCondam2_fromated,fctDateFormat(DateCondam3)   AS DateCondam3_fromated,fctDateFormat(DateCondam4)   AS DateCondam4_fromated,AV.VehNo, 3 AS Weight FROM `AutoConducteurs` AC LEFT JOIN `AutoVehicules` AV ON AV.`FKFicheClient` = AC.`FKFicheClient` AND AV.`NoPolice` = AC.`NoPolice` AND AV.`DlSequence` = AC.`DlSequence` AND AC.`NoCond` = NoCondOcc1 LEFT JOIN `EvrorenPublic`.`CodeCSIO` as csio on csio.`Groupe` = 'DRACD' and csio.`Code` = AC.`LienAss` 
WHERE AC.`FKFicheClient` = " & FKFicheClient & "
  AND AC.`NoPolice`= " & NoPolice & "
  AND `VehNo` IN (" & VehNo & ")
  AND AC.`DlSequence`= " & DlSequence & "
UNION ALL
SELECT csio.`DescFR` AS LienAssFR, csio.DescEN AS LienAssEN, AC.*,fctDateFormat(CondNaissance) AS CondNaissance_fromated,CoursConduite AS CoursConduite_fromated,fctDateFormat(DatePermCan)   AS DatePermCan_fromated,fctDateFormat(DatePermExt)   AS DatePermExt_fromated,fctDateFormat(DateEmb)       AS DateEmb_fromated,fctDateFormat(DateCondam1)   AS DateCondam1_fromated,fctDateFormat(DateCondam2)   AS DateCondam2_fromated,fctDateFormat(DateCondam3)   AS DateCondam3_fromated,fctDateFormat(DateCondam4)   AS DateCondam4_fromated,AV.VehNo, 2 AS Weight FROM `AutoConducteurs` AC LEFT JOIN `AutoVehicules` AV ON AV.`FKFicheClient` = AC.`FKFicheClient` AND AV.`NoPolice` = AC.`NoPolice` AND AV.`DlSequence` = AC.`DlSequence` AND AC.`NoCond` = NoCondOcc2 LEFT JOIN `EvrorenPublic`.`CodeCSIO` as csio on csio.`Groupe` = 'DRACD' and csio.`Code` = AC.`LienAss` 
WHERE AC.`FKFicheClient` = " & FKFicheClient & "
  AND AC.`NoPolice` = " & NoPolice & "
  AND `VehNo` IN (" & VehNo & ")
  AND AC.`DlSequence`= " & DlSequence & "
UNION ALL
SELECT csio.`DescFR` AS LienAssFR, csio.DescEN AS LienAssEN, AC.*,fctDateFormat(CondNaissance) AS CondNaissance_fromated,CoursConduite AS CoursConduite_fromated,fctDateFormat(DatePermCan)   AS DatePermCan_fromated,fctDateFormat(DatePermExt)   AS DatePermExt_fromated,fctDateFormat(DateEmb)       AS DateEmb_fromated,fctDateFormat(DateCondam1)   AS DateCondam1_fromated,fctDateFormat(DateCondam2)   AS DateCondam2_fromated,fctDateFormat(DateCondam3)   AS DateCondam3_fromated,fctDateFormat(DateCondam4)   AS DateCondam4_fromated,AV.VehNo, 1 AS Weight FROM `AutoConducteurs` AC LEFT JOIN `AutoVehicules` AV ON AV.`FKFicheClient` = AC.`FKFicheClient` AND AV.`NoPolice` = AC.`NoPolice` AND AV.`DlSequence` = AC.`DlSequence` AND AC.`NoCond` = NoCondOcc3 LEFT JOIN `EvrorenPublic`.`CodeCSIO` as csio on csio.`Groupe` = 'DRACD' and csio.`Code` = AC.`LienAss`
WHERE AC.`FKFicheClient` = " & FKFicheClient & "
  AND AC.`NoPolice`= " & NoPolice & "
  AND `VehNo` IN (" & VehNo & ")
  AND AC.`DlSequence`= " & DlSequence & "
UNION ALL
SELECT csio.`DescFR` AS LienAssFR, csio.DescEN AS LienAssEN, AC.*,fctDateFormat(CondNaissance) AS CondNaissance_fromated,CoursConduite AS CoursConduite_fromated,fctDateFormat(DatePermCan)   AS DatePermCan_fromated,fctDateFormat(DatePermExt)   AS DatePermExt_fromated,fctDateFormat(DateEmb)       AS DateEmb_fromated,fctDateFormat(DateCondam1)   AS DateCondam1_fromated,fctDateFormat(DateCondam2)   AS DateCondam2_fromated,fctDateFormat(DateCondam3)   AS DateCondam3_fromated,fctDateFormat(DateCondam4)   AS DateCondam4_fromated,AV.VehNo, 0 AS Weight FROM `AutoConducteurs` AC LEFT JOIN `AutoVehicules` AV ON AV.`FKFicheClient` = AC.`FKFicheClient` AND AV.`NoPolice` = AC.`NoPolice` AND AV.`DlSequence` = AC.`DlSequence`                              LEFT JOIN `EvrorenPublic`.`CodeCSIO` as csio on csio.`Groupe` = 'DRACD' and csio.`Code` = AC.`LienAss`
WHERE AC.`FKFicheClient` = " & FKFicheClient & "
  AND AC.`NoPolice` = " & NoPolice & "
  AND `VehNo` IN (" & VehNo & ")
  AND AC.`DlSequence`= " & DlSequence & "
UNION ALL
SELECT csio.`DescFR` AS LienAssFR, csio.DescEN AS LienAssEN, AC.*,fctDateFormat(CondNaissance) AS CondNaissance_fromated,CoursConduite AS CoursConduite_fromated,fctDateFormat(DatePermCan)   AS DatePermCan_fromated,fctDateFormat(DatePermExt)   AS DatePermExt_fromated,fctDateFormat(DateEmb)       AS DateEmb_fromated,fctDateFormat(DateCondam1)   AS DateCondam1_fromated,fctDateFormat(DateCondam2)   AS DateCondam2_fromated,fctDateFormat(DateCondam3)   AS DateCondam3_fromated,fctDateFormat(DateCondam4)   AS DateCondam4_fromated,AV.VehNo, 0 AS Weight FROM `AutoConducteurs` AC LEFT JOIN `AutoVehicules` AV ON AV.`FKFicheClient` = AC.`FKFicheClient` AND AV.`NoPolice` = AC.`NoPolice` AND AV.`DlSequence` = AC.`DlSequence` AND AC.`NoCond` = NoCondSec  LEFT JOIN `EvrorenPublic`.`CodeCSIO` as csio on csio.`Groupe` = 'DRACD' and csio.`Code` = AC.`LienAss` 
WHERE AC.`FKFicheClient` = " & FKFicheClient & "
  AND AC.`NoPolice`= " & NoPolice & "
  AND `VehNo` IN (" & VehNo & ")

  AND AC.`DlSequence`= " & DlSequence & ") AS T 
GROUP BY NoCond 
ORDER BY SUM(Weight)DESC ,NoCond LIMIT 4;", False)
        ' Always runs four times, so the same set of keys is produced however many drivers were
        ' found.
        Dim i As Integer = 1
        While (i <= 4)
            ' Row i-1 holds the i-th ranked driver. For example, with two drivers found, slots 1
            ' and 2 are filled and slots 3 and 4 take the empty branch.
            If result.Rows.Count >= i Then
                For Each elem As DataRow In resultConvert.Rows
                    ' The mapping row's Display_<CodeLang> value is used as a column name in
                    ' result, so it must match a column of the driver query.
                    FusionedData.Add(elem("ChampName").ToString().Replace("#", keys(i)), result.Rows(i - 1)(elem("Display_" & CodeLang).ToString()).ToString())
                Next
                ' The helpers receive the slot number i, not keys(i), and apply the same rule
                ' themselves: no suffix for slot 1, otherwise the number.
                GetFusionAutoConducteurCondam(Integer.Parse(result.Rows(i - 1)("NoCond").ToString()), FKFicheClient, NoPolice, DlSequence, CodeLang, i, FusionedData, Champ)
                GetFusionAutoConducteurCondamOther(Integer.Parse(result.Rows(i - 1)("NoCond").ToString()), FKFicheClient, NoPolice, DlSequence, CodeLang, i, FusionedData, "T", Champ)
                GetFusionAutoConducteurCondamOther(Integer.Parse(result.Rows(i - 1)("NoCond").ToString()), FKFicheClient, NoPolice, DlSequence, CodeLang, i, FusionedData, "Q", Champ)
                ' Builds a comma-separated NoCond list for the IN clause in
                ' GetFusionAutoConducteurCondamAll, e.g. "3,5".
                If lstNoCond.Length <> 0 Then
                    lstNoCond = lstNoCond & ","
                End If
                lstNoCond = lstNoCond & result.Rows(i - 1)("NoCond").ToString()
            Else
                ' Empty slot: writes blank values under the same keys a filled slot would produce.
                For Each elem As DataRow In resultConvert.Rows
                    FusionedData.Add(elem("ChampName").ToString().Replace("#", keys(i)), "")
                Next
                ' NoCond 0 is passed so the helpers still add their keys for this slot, normally
                ' with blank values.
                GetFusionAutoConducteurCondam(0, FKFicheClient, NoPolice, DlSequence, CodeLang, i, FusionedData, Champ)
                GetFusionAutoConducteurCondamOther(0, FKFicheClient, NoPolice, DlSequence, CodeLang, i, FusionedData, "T", Champ)
                GetFusionAutoConducteurCondamOther(0, FKFicheClient, NoPolice, DlSequence, CodeLang, i, FusionedData, "Q", Champ)
            End If
            i = i + 1
        End While
        ' Runs once after all slots, over every found driver together. When no driver was found,
        ' lstNoCond is empty and that method replaces it itself.
        GetFusionAutoConducteurCondamAll(lstNoCond, FKFicheClient, NoPolice, DlSequence, CodeLang, keys, FusionedData, Champ)
        resultConvert.Dispose()
        result.Dispose()
    End Sub
    ''' <summary>
    ''' Adds fields for one record of one driver: with codeToUse "T", the second-oldest record; with
    ''' "Q", the third-oldest. Only mapping rows whose ChampName contains codeToUse followed by '#'
    ''' are used. The key suffix follows the slot rule (none for slot 1, else the slot number).
    ''' Blank values are written when the driver has too few records.
    ''' </summary>
    Public Shared Sub GetFusionAutoConducteurCondamOther(noConducteur As Integer, ficheClient As Integer, noPolice As Integer, DlSequence As Integer, condeLang As String, curretlyFound As Integer, ByRef FusionedData As Dictionary(Of String, String), codeToUse As String, ByRef Champ As String)
        Dim result As DataTable
        Dim resultConvert As DataTable
        Dim condamFusionedData As Dictionary(Of String, String)
        Dim isAssProvOk As Integer
        Dim currentIndex As String
        Dim ChampFilter As String

        If Champ.Trim <> "" Then
            ChampFilter = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If

        ' The LIKE pattern picks out the mapping rows for this code only, e.g. names containing
        ' "T#" when codeToUse is "T".
        resultConvert = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionAutoConducteurCondamOther#' AND ChampName LIKE '%" & codeToUse & "#%' " + ChampFilter, False)
        ' Records are ordered oldest first and capped at three, so positions 1 and 2 are the
        ' second and third oldest.
        result = mEvroren.G_DBConnection.GetDataTable("SELECT NoCond, Code, fctDateFormat(DateCondam) AS DateCondam1_fromated FROM AutoConducteurCondamnation WHERE FKFicheClient = " & ficheClient.ToString() & " AND NoPolice = " & noPolice.ToString() & " AND NoCond = " & noConducteur.ToString() & " AND `DlSequence`=" & DlSequence & " ORDER BY DateCondam LIMIT 3", False)
        condamFusionedData = New Dictionary(Of String, String)
        currentIndex = If(curretlyFound = 1, String.Empty, curretlyFound.ToString())
        isAssProvOk = 0
        ' Position within the ordered records: "T" reads position 1 and any other code reads
        ' position 2.
        If codeToUse = "T" Then
            isAssProvOk = 1
        Else
            isAssProvOk = 2
        End If
        ' The record exists only if the count exceeds its position. For example, with two records
        ' "T" reads row 1, while "Q" needs more than 2 rows and gets blanks.
        If result.Rows.Count > isAssProvOk Then
            For i As Integer = isAssProvOk To result.Rows.Count - 1
                For Each elem As DataRow In resultConvert.Rows
                    condamFusionedData.Add(elem("ChampName").ToString().Replace("#", currentIndex), result(i)(elem("Display_" & condeLang).ToString()).ToString())
                Next
                ' Setting the counter to Rows.Count ends the For loop after its first pass, so
                ' exactly one record, at position isAssProvOk, is written.
                i = result.Rows.Count
            Next
        Else
            For Each elem As DataRow In resultConvert.Rows
                condamFusionedData.Add(elem("ChampName").ToString().Replace("#", currentIndex), String.Empty)
            Next
        End If

        ' Entries are staged in a local dictionary first and then copied, and the copy throws if
        ' FusionedData already holds one of these keys.
        For Each c As KeyValuePair(Of String, String) In condamFusionedData
            FusionedData.Add(c.Key, c.Value)
        Next

        resultConvert.Dispose()
        result.Dispose()
    End Sub
    Public Shared Sub GetFusionAutoConducteurCondamAll(lsnoConducteur As String, ficheClient As Integer, noPolice As Integer, DlSequence As Integer, condeLang As String, Keys As String(), ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim result As DataTable
        Dim resultConvert As DataTable
        Dim condamFusionedData As Dictionary(Of String, String)
        Dim supplementInformation As String = ""
        Dim index As Integer = 0
        Dim currentIndexToAdd As String
        Dim ChampFilter As String

        If Champ.Trim <> "" Then
            ChampFilter = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If

        ' An empty list would give "IN ()", which is invalid SQL, so "-1" is put in its place.
        If lsnoConducteur.Length = 0 Then
            lsnoConducteur = "-1"
        End If

        resultConvert = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionAutoConducteurCondamAll#' " + ChampFilter, False)
        ' The description column is built as Desc plus condeLang, so condeLang must name an
        ' existing DescXX column of CodeCSIO. The LEFT JOIN keeps records that have no CONCD
        ' description, with Desc left empty.
        result = mEvroren.G_DBConnection.GetDataTable("SELECT NoCond, CC.Desc" & condeLang & " as `Desc`, fctDateFormat(ACC.DateCondam) AS DateCondam_fromated FROM AutoConducteurCondamnation AS ACC LEFT JOIN EvrorenPublic.CodeCSIO AS CC ON ACC.Code=CC.Code AND Groupe='CONCD' WHERE `FKFicheClient`=  " & ficheClient.ToString() & " AND `NoPolice`= " & noPolice.ToString() & " AND `DlSequence`= " & DlSequence & " and NoCond in (" & lsnoConducteur & ") ORDER BY ACC.DateCondam DESC", False)

        condamFusionedData = New Dictionary(Of String, String)
        index = 0
        supplementInformation = String.Empty
        ' Rows 0 to 3 go to slots 1 to 4. After the loop, index equals Rows.Count, or stays 0 when
        ' there are no rows; the padding below relies on that value.
        For index = 0 To result.Rows.Count - 1
            If index < 4 Then
                currentIndexToAdd = (index + 1).ToString()
                For Each elem As DataRow In resultConvert.Rows
                    condamFusionedData.Add(elem("ChampName").ToString().Replace("#", currentIndexToAdd), result.Rows(index)(elem("Display_" & condeLang).ToString()).ToString())
                Next
            Else
                ' Each extra record is appended as "NoCond - date: description", with " || "
                ' between entries. For example: "3 - d1: x || 5 - d2: y".
                If supplementInformation.Length <> 0 Then
                    supplementInformation += " || "
                End If

                supplementInformation = supplementInformation & result.Rows(index)("NoCond").ToString() & " - " & result.Rows(index)("DateCondam_fromated").ToString() & ": " & result.Rows(index)("Desc").ToString()
            End If
        Next

        ' Pads the slots with no record. For example, with 2 records index is 2, so slots 3 and 4
        ' get blanks; with 4 or more records nothing is padded.
        For i = index To 3
            currentIndexToAdd = (i + 1).ToString()
            For Each elem As DataRow In resultConvert.Rows
                If Not condamFusionedData.ContainsKey(elem("ChampName").ToString().Replace("#", currentIndexToAdd)) Then
                    condamFusionedData.Add(elem("ChampName").ToString().Replace("#", currentIndexToAdd), String.Empty)
                End If
            Next
        Next
        ' "@CondamSup@" is added only when there are more than four records, so callers may find
        ' it missing.
        If supplementInformation.Length <> 0 Then
            condamFusionedData.Add("@CondamSup@", supplementInformation.ToString())
        End If

        For Each c As KeyValuePair(Of String, String) In condamFusionedData
            FusionedData.Add(c.Key, c.Value)
        Next

        resultConvert.Dispose()
        result.Dispose()

    End Sub

    ''' <summary>
    ''' Adds the fields of one driver's oldest record under the slot's key suffix: none for slot 1,
    ''' else the slot number. When the driver has no record, for instance NoCond 0 for an empty
    ''' slot, the same keys get blank values.
    ''' </summary>
    Public Shared Sub GetFusionAutoConducteurCondam(noConducteur As Integer, ficheClient As Integer, noPolice As Integer, DlSequence As Integer, condeLang As String, curretlyFound As Integer, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim result As DataTable
        Dim resultConvert As DataTable
        Dim condamFusionedData As Dictionary(Of String, String)
        Dim ChampFilter As String
        Dim currentIndex As String

        If Champ.Trim <> "" Then
            ChampFilter = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If

        resultConvert = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionAutoConducteurCondam#' " + ChampFilter, False)
        ' Oldest first with LIMIT 1, so the For Each below runs at most once and cannot produce
        ' duplicate keys.
        result = mEvroren.G_DBConnection.GetDataTable("SELECT NoCond, Code, fctDateFormat(DateCondam) AS DateCondam1_fromated FROM AutoConducteurCondamnation WHERE FKFicheClient = " & ficheClient.ToString() & " AND NoPolice = " & noPolice.ToString() & " AND NoCond = " & noConducteur.ToString() & " AND `DlSequence`=" & DlSequence & " ORDER BY DateCondam LIMIT 1", False)
        condamFusionedData = New Dictionary(Of String, String)
        currentIndex = If(curretlyFound = 1, String.Empty, curretlyFound.ToString())
        ' The mapped values can only come from the three selected columns: NoCond, Code and
        ' DateCondam1_fromated.
        If result.Rows.Count > 0 Then
            For Each res As DataRow In result.Rows
                For Each elem As DataRow In resultConvert.Rows
                    condamFusionedData.Add(elem("ChampName").ToString().Replace("#", currentIndex), res(elem("Display_" & condeLang).ToString()).ToString())
                Next
            Next
        Else
            For Each elem As DataRow In resultConvert.Rows
                condamFusionedData.Add(elem("ChampName").ToString().Replace("#", currentIndex), String.Empty)
            Next
        End If
        For Each c As KeyValuePair(Of String, String) In condamFusionedData
            FusionedData.Add(c.Key, c.Value)
        Next

        resultConvert.Dispose()
        result.Dispose()
    End Sub

    ''' <summary>
    ''' Fills four numbered slots, "#" replaced by "1" to "4", from the policy's Sinistres rows.
    ''' Filled slots skip keys already present in FusionedData. Empty slots mark the date
    ''' placeholder as none in the chosen language and blank out the rest.
    ''' </summary>
    Private Shared Sub GetFusionAutoSinistre(FKFicheClient As Integer, NoPolice As Integer, VehNo As String, DlSequence As Integer, CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim result As DataTable
        Dim resultConvert As DataTable

        Dim ChampFilter As String

        If Champ.Trim <> "" Then
            ChampFilter = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ)
        End If
        resultConvert = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName
WHERE TableName = 'FusionAutoSinistre#' " + ChampFilter, False)
        ' There is no ORDER BY, so which four rows are returned, and in what order, is up to the
        ' database.
        result = mEvroren.G_DBConnection.GetDataTable("SELECT fctDateFormat(S.SDateEff) AS SDateEff_formated, S.*
FROM `Sinistres` AS S
WHERE `FKFicheClient` = " & FKFicheClient & "
  AND `NoPolice`= " & NoPolice & "
  AND `DlSequence`=" & DlSequence & "
LIMIT 4", False)
        ' Unlike the driver methods, slot 1 here gets the suffix "1".
        For i As Integer = 1 To 4 Step 1
            If result.Rows.Count >= i Then
                For Each elem As DataRow In resultConvert.Rows
                    ' Keys already in FusionedData are kept, so an earlier value for a slot is not
                    ' overwritten.
                    If Not FusionedData.ContainsKey(elem("ChampName").ToString().Replace("#", i.ToString())) Then
                        FusionedData.Add(elem("ChampName").ToString().Replace("#", i.ToString()), result.Rows(i - 1)(elem("Display_" & CodeLang).ToString()).ToString())
                    End If
                Next
            Else
                For Each elem As DataRow In resultConvert.Rows
                    ' Only the "@SDateEff#@" placeholder of an empty slot gets a word. CodeLang
                    ' "FR" gives "Aucune", "EN" gives "None", and any other code gives an empty
                    ' string.
                    If elem("ChampName").ToString() = "@SDateEff#@" Then

                        If Not FusionedData.ContainsKey(elem("ChampName").ToString().Replace("#", i.ToString())) Then
                            If CodeLang = "FR" Then
                                FusionedData.Add(elem("ChampName").ToString().Replace("#", i.ToString()), "Aucune")
                            ElseIf CodeLang = "EN" Then
                                FusionedData.Add(elem("ChampName").ToString().Replace("#", i.ToString()), "None")
                            Else
                                FusionedData.Add(elem("ChampName").ToString().Replace("#", i.ToString()), "")
                            End If
                        End If
                    Else
                        ' Other placeholders of an empty slot are added without a ContainsKey
                        ' check, so FusionedData must not already hold them or Add throws.
                        FusionedData.Add(elem("ChampName").ToString().Replace("#", i.ToString()), "")
                    End If
                Next
            End If
        Next
        resultConvert.Dispose()
        result.Dispose()
    End Sub

End Class
