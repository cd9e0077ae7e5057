Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography

Imports ToolboxProWord = MELRENORWordCtl.ToolboxProWord
Imports TextTranslate = MELRENORWordCtl.TextTranslate

Imports EvrorenDocument = BelmeRen.EvrorenDocument
Imports EvrorenDocCategorie = BelmeRen.cEvrorenDocCategorieList.cEvrorenDocCategorie
Imports System.Collections.Generic


Partial Public Class cFusion

    ''' <summary>
    ''' Builds the merge fields for one AutoProp record, identified by client, policy number and
    ''' DlSequence, and stores them in FusionedData. The field names come from ColumnDisplayName
    ''' rows whose TableName is 'FusionAutoProp'. For each row, the column read from DtAuto is named
    ''' by that row's "Display_" &amp; CodeLang value; for a CodeLang of "EN", for example, that is
    ''' the Display_EN column. When a record is found, existing keys are overwritten. When none is
    ''' found, existing keys are left as they are.
    ''' </summary>
    Private Shared Sub GetFusionAutoProp(ByVal FKFicheClient As Integer, ByVal NoPolice As Integer, ByVal VehNo As String, ByVal DlSequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim DtColumnDisplayName As DataTable
        Dim TotPrm, Prm1, Prm2 As Decimal
        Dim ExtraCriteria As String

        ' Champ is placed inside IN (...) as it stands, so it must already be a comma-separated
        ' list of quoted SQL literals. When Champ is blank, ExtraCriteria stays Nothing and adds
        ' no text to the query, so every mapping for the table is loaded.
        If Champ.Trim() <> "" Then
            ExtraCriteria = "AND ChampName IN (" & Champ & ")"
        End If

        ' Each mapping row pairs a merge-field name (ChampName) with one column alias per
        ' language. Those aliases must exist in the DtAuto query below, or the lookup in the loop
        ' fails.
        DtColumnDisplayName = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName" & vbCrLf &
                                                            "WHERE TableName = 'FusionAutoProp' " & ExtraCriteria, False)

        'Cumuler les vehicules & accessoires en une seule variable
        If StringExtension.IsNullOrEmpty(VehNo) Then VehNo = "-1"

        ' Prm1 is the sum of Prm over the listed vehicles of this policy and sequence. VehNo is a
        ' comma-separated list inserted into IN (...) as it stands. A null or empty list was
        ' replaced by "-1" above, which keeps the IN clause valid and matches only a vehicle
        ' numbered -1.
        Prm1 = G_DBConnection.GetDataScalarNumeric("SELECT SUM(IFNULL(A.Prm,0))" & vbCrLf &
                                                   "FROM AutoVehicules AS A" & vbCrLf &
                                                   "WHERE A.`VehNo` IN (" & VehNo & ")" & vbCrLf &
                                                   "  AND A.NoPolice = " & NoPolice & vbCrLf &
                                                   "  AND A.FKFicheClient = " & FKFicheClient & vbCrLf &
                                                   "  AND DlSequence = " & DlSequence, 0)

        ' Prm2 is the policy-level OPrm. SQL turns a NULL or empty value into 0, so the sum below
        ' always has a number to add.
        Prm2 = G_DBConnection.GetDataScalar(String.Format("SELECT IF(IFNULL(OPrm,'') = '',0,OPrm)" & vbCrLf &
                                                          "FROM AutoProp" & vbCrLf &
                                                          "WHERE FKFicheClient = {0}" & vbCrLf &
                                                          "  AND NoPolice = {1}" & vbCrLf &
                                                          "  AND DlSequence = {2}", FKFicheClient, NoPolice, DlSequence), 0)

        ' For example, vehicles at 1200.50 plus an OPrm of 300 give a TotPrm of 1500.50.
        TotPrm = Prm1 + Prm2

        ' @TotPrm@ adds up across calls on the same dictionary. The text stored earlier has its
        ' spaces removed so TryParse can read it back, and the new total is added to it. If
        ' parsing fails, OldTotPrm stays 0, and only this call's total is written.
        If FusionedData.ContainsKey("@TotPrm@") Then
            Dim OldTotPrm As Decimal
            Decimal.TryParse(FusionedData("@TotPrm@").Replace(" ", ""), OldTotPrm)
            FusionedData("@TotPrm@") = (OldTotPrm + TotPrm).ToString("# ### ##0.00")
        Else
            FusionedData.Add("@TotPrm@", TotPrm.ToString("# ### ##0.00"))
        End If

        ' Returns AP.* along with derived, display-ready columns. Flags become 'X' or ''. Immat
        ' and Reel become Oui/Non and Yes/No. Dates are formatted by fctDateFormat. Tax amounts
        ' use the policy genre's TauxTaxe on the TotPrm column from the query, not on the VB total
        ' above. The insurer address is split into two lines. DlkRef falls back to
        ' 'c'+client+'p'+policy when EvrorenRef is 'non traité', giving c12p3 for client 12 and
        ' policy 3. In each Y/N checkbox pair, NULL defaults differently on each side, so NULL
        ' leaves both boxes blank.
        Dim DtAuto As DataTable = G_DBConnection.GetDataTable("SELECT CAST(IF(AP.EvrorenRef = 'non traité',CONCAT('c',AP.FKFicheClient,'p',AP.NoPolice),AP.EvrorenRef) AS CHAR) AS DlkRef," & vbCrLf &
                                                   "IF(IFNULL(`Poids45Kg`,0) <> 0, 'X', '') AS Poids45Kgx," & vbCrLf &
                                                   "IF(IFNULL(`Rayon40Km`,0) <> 0, 'X', '') AS Rayon40Kmx," & vbCrLf &
                                                   "IF(IFNULL(`FA`,0) <> 0, 'X', '') AS FAx," & vbCrLf &
                                                   "IF(IFNULL(`FD`,0) <> 0, 'X', '') AS FDx," & vbCrLf &
                                                   "IF(IFNULL(`PP`,0) <> 0, 'X', '') AS PPx," & vbCrLf &
                                                   "IF(IFNULL(`CC`,0) <> 0, 'X', '') AS CCx," & vbCrLf &
                                                   "IF(IFNULL(`CN`,0) <> 0, 'X', '') AS CNx," & vbCrLf &
                                                   "IF(IFNULL(AP.`AP`,0) <> 0, 'X', '') AS APx," & vbCrLf &
                                                   "IF(IFNULL(`CkCertT`,1) = 0 AND IFNULL(`CkCertP`,1) = 0,'X','') AS CkCertAx," & vbCrLf &
                                                   "IF(IFNULL(`CkCertT`,0) <> 0, 'X', '') AS CkCertTx," & vbCrLf &
                                                   "IF(IFNULL(`CkCertP`,0) <> 0, 'X', '') AS CkCertPx," & vbCrLf &
                                                   "IF(IFNULL(`CkGarY`,1) = 0, 'X', '') AS CkGarNx," & vbCrLf &
                                                   "IF(IFNULL(`CkGarY`,0) <> 0, 'X', '') AS CkGarYx," & vbCrLf &
                                                   "IF(IFNULL(`CkNBY`,1) = 0, 'X', '') AS CkNBNx," & vbCrLf &
                                                   "IF(IFNULL(`CkNBY`,0) <> 0, 'X', '') AS CkNBYx," & vbCrLf &
                                                   "IF(IFNULL(`CkOrphY`,1) = 0, 'X', '') AS CkOrphNx," & vbCrLf &
                                                   "IF(IFNULL(`CkOrphY`,0) <> 0, 'X', '') AS CkOrphYx," & vbCrLf &
                                                   "IF(`CkAutreInf` <> 0, 'X', '') AS CkAutreInfx," & vbCrLf &
                                                   "IF(`Immat` <> 'Non', 'Oui', 'Non') AS Immat_FR," & vbCrLf &
                                                   "IF(`Reel` <> 'Non', 'Oui', 'Non') AS Reel_FR," & vbCrLf &
                                                   "IF(`Immat` <> 'Non', 'Yes', 'No') AS Immat_EN," & vbCrLf &
                                                   "IF(`Reel` <> 'Non', 'Yes', 'No') AS Reel_EN," & vbCrLf &
                                                   "fctDateFormat(DatePrel) AS DatePrel_formated," & vbCrLf &
                                                   "fctDateFormat(Naissance1) AS Naissance1_formated," & vbCrLf &
                                                   "fctDateFormat(Naissance2) AS Naissance2_formated," & vbCrLf &
                                                   "fctDateFormat(DateEff) AS DateEff_formated," & vbCrLf &
                                                   "fctDateFormat(DateEch) AS DateEch_formated," & vbCrLf &
                                                   "fctDateFormat(DateSign) AS DateSign_formated," & vbCrLf &
                                                   "fctDateFormat(DateEffPolice) AS DateEffPolice_formated," & vbCrLf &
                                                   "fctDateFormat(DateAssDepuis) AS DateAssDepuis_formated," & vbCrLf &
                                                   "fctDateFormat(OldDteEch) AS OldDteEch_formated," & vbCrLf &
                                                   "fctDateFormat(DteProp) AS DteProp_formated," & vbCrLf &
                                                   "fctDateFormat(DteCond) AS DteCond_formated," & vbCrLf &
                                                   "IF(AP.FKLangue = 0, 'X', '') AS LF," & vbCrLf &
                                                   "IF(AP.FKLangue = 1, 'X', '') AS LE," & vbCrLf &
                                                   "IF(Nv <> 0, 'X', '   ') AS Nvx," & vbCrLf &
                                                   "IF(Rn <> 0, 'X', '') AS Rnx," & vbCrLf &
                                                   "E.`CodeUtil`," & vbCrLf &
                                                   "CONCAT(E.`Prenom`, ' ', E.`Nom`) AS NomCompProd," & vbCrLf &
                                                   "(G.TauxTaxe) / 100 * (IFNULL(TotPrm, 0)) AS MontantTaut," & vbCrLf &
                                                   "(1 + (G.TauxTaxe) / 100) * (IFNULL(TotPrm, 0)) AS TotalPlusTaux," & vbCrLf &
                                                   "DATE_FORMAT(NOW(), '%Y-%m-%d') AS DateNow," & vbCrLf &
                                                   "DateDlk (NOW(), 0) AS DLKDateFR," & vbCrLf &
                                                   "DateDlk (NOW(), 1) AS DLKDateEN," & vbCrLf &
                                                   "JourTexte (NOW(), 0) AS DayFR," & vbCrLf &
                                                   "JourTexte (NOW(), 1) AS DayEN," & vbCrLf &
                                                   "TRIM(CONCAT(TRIM(IFNULL(CD.Rue,'')), ' ', TRIM(IFNULL(CD.App,'')))) AS RueAppAssureur," & vbCrLf &
                                                   "TRIM(CONCAT(TRIM(IFNULL(CD.Ville,'')), ' ',TRIM(IFNULL(CD.Province,'')), ' ', TRIM(IFNULL(CD.CPPostal,'')))) AS VilleProvCPAssureur," & vbCrLf &
                                                   "AP.*," & vbCrLf &
                                                   "AP.Fax AS TelFax " & vbCrLf &
                                                   "FROM AutoProp AS AP " & vbCrLf &
                                                   "LEFT JOIN `Employers` E " & vbCrLf &
                                                   "  ON AP.`Prod` = E.`PKEmployer`" & vbCrLf &
                                                   "LEFT JOIN `Polices` P " & vbCrLf &
                                                   "  ON AP.`FKFicheClient` = P.`FKFicheClient` " & vbCrLf &
                                                   "  AND AP.`NoPolice` = P.`PoliceNum`" & vbCrLf &
                                                   "LEFT JOIN `Genres` G " & vbCrLf &
                                                   "  ON P.`FKGenre` = G.`PKGenre` " & vbCrLf &
                                                   "LEFT JOIN CieDetails AS CD" & vbCrLf &
                                                   "  ON CD.PKCieDetail = AP.FKCieDetail" & vbCrLf &
                                                   "WHERE AP.`FKFicheClient` = " & FKFicheClient & vbCrLf &
                                                   "  AND AP.`NoPolice`= " & NoPolice & vbCrLf &
                                                   "  AND AP.`DlSequence`=" & DlSequence, False)
        ' Only the first matching AutoProp row is used. Each mapped field is added or overwritten
        ' with that row's value, as text, from the language-specific column.
        If DtAuto.Rows.Count > 0 Then
            For Each DrColumnDisplayName As DataRow In DtColumnDisplayName.Rows
                If Not FusionedData.ContainsKey(DrColumnDisplayName.Item("ChampName").ToString()) Then
                    FusionedData.Add(DrColumnDisplayName.Item("ChampName").ToString(), DtAuto.Rows(0).Item(DrColumnDisplayName.Item("Display_" & CodeLang).ToString()).ToString())
                Else
                    FusionedData.Item(DrColumnDisplayName.Item("ChampName").ToString()) = DtAuto.Rows(0).Item(DrColumnDisplayName.Item("Display_" & CodeLang).ToString()).ToString()
                End If
            Next DrColumnDisplayName
        Else
            ' When there is no AutoProp row, mapped fields are added as empty strings only if they
            ' are missing. Values already set by an earlier call are kept.
            For Each DrColumnDisplayName As DataRow In DtColumnDisplayName.Rows
                If Not FusionedData.ContainsKey(DrColumnDisplayName.Item("ChampName").ToString()) Then
                    FusionedData.Add(DrColumnDisplayName.Item("ChampName").ToString(), "")
                End If
            Next
        End If

        DtColumnDisplayName.Dispose()
        DtAuto.Dispose()

    End Sub

    Private Shared Sub GetFusionHabiSinistre(ByVal FKFicheClient As Integer, ByVal NoPolice As Integer, ByVal EmpNo As String, ByVal DlSequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim DtColumnDisplayName As DataTable
        Dim DtSin As DataTable
        Dim ExtraCriteria As String
        Dim Counter As Integer

        ' A stored name containing '#' is selected either when Champ lists it with the '#' removed
        ' or when Champ lists it exactly as stored.
        If Champ.Trim() <> "" Then
            ExtraCriteria = "AND (REPLACE(ChampName,'#','') IN (" & Champ & ") OR ChampName IN (" & Champ & "))"
        End If

        DtColumnDisplayName = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName" & vbCrLf &
                                                       "WHERE TableName = 'FusionHabiSin#' " & ExtraCriteria, False)

        ' Two sets of losses are joined by UNION. The first set, with Poid 1, covers the given
        ' locations (the EmpNo list) and location -2. The second set, with Poid 0, covers every
        ' other location of the same policy and sequence. Sorting by Poid DESC puts the first set
        ' ahead, and within each set the formatted date sorts descending. MtnReserve shows '' for
        ' a reserve of 0, and Montant shows '' unless it is positive. val keeps the raw amount.
        DtSin = G_DBConnection.GetDataTable("SELECT 1 AS Poid," & vbCrLf &
                                                   "IF(`TypeSin` IS NULL OR `TypeSin` = '',`Details`,`TypeSin`) AS TypeSin_Detail," & vbCrLf &
                                                   "fctDateFormat(SDateEff) AS SDateEff_formated," & vbCrLf &
                                                   "CAST(IF(S.`Reserve` = 0,'', S.`Reserve`) AS CHAR) AS MtnReserve," & vbCrLf &
                                                   "cd.`NomLongEN`," & vbCrLf &
                                                   "cd.`NomLongFR`," & vbCrLf &
                                                   "p.NoPolice AS NoIARD," & vbCrLf &
                                                   "S.`NoEmplacement`," & vbCrLf &
                                                   "CAST(IF(S.`Montant` > 0, S.`Montant`,'') AS CHAR) AS Montant," & vbCrLf &
                                                   "S.Montant as val" & vbCrLf &
                                                   "FROM `Sinistres` AS S" & vbCrLf &
                                                   "LEFT JOIN `CieDetails` AS cd" & vbCrLf &
                                                   "  ON S.`Cie` = cd.`Code`" & vbCrLf &
                                                   "  AND cd.`FKMode` = 1" & vbCrLf &
                                                   "  AND cd.`FKSuccursale` = S.`FKSuccursales`" & vbCrLf &
                                                   "LEFT JOIN `Polices` AS p" & vbCrLf &
                                                   "  ON p.`PoliceNum` = S.`NoPolice`" & vbCrLf &
                                                   "  AND p.`FKFicheClient` = S.`FKFicheClient`" & vbCrLf &
                                                   "WHERE S.`FKFicheClient` = " & FKFicheClient & vbCrLf &
                                                   "  AND S.`NoPolice`= " & NoPolice & vbCrLf &
                                                   "  AND S.`NoEmplacement` IN (" & EmpNo & ",-2)" & vbCrLf &
                                                   "  AND S.`DlSequence`=" & DlSequence & vbCrLf &
                                                   "UNION SELECT 0 AS Poid," & vbCrLf &
                                                   "IF(`TypeSin` IS NULL OR `TypeSin` = '',`Details`,`TypeSin`) AS TypeSin_Detail," & vbCrLf &
                                                   "fctDateFormat(SDateEff) AS SDateEff_formated," & vbCrLf &
                                                   "CAST(IF(S.`Reserve` = 0,'', S.`Reserve`) AS CHAR) AS MtnReserve," & vbCrLf &
                                                   "cd.`NomLongEN`," & vbCrLf &
                                                   "cd.`NomLongFR`," & vbCrLf &
                                                   "p.NoPolice AS NoIARD," & vbCrLf &
                                                   "S.`NoEmplacement`," & vbCrLf &
                                                   "CAST(IF(S.`Montant` > 0, S.`Montant`,'') AS CHAR) AS Montant," & vbCrLf &
                                                   "S.Montant as val" & vbCrLf &
                                                   "FROM `Sinistres` AS S" & vbCrLf &
                                                   "LEFT JOIN `CieDetails` AS cd" & vbCrLf &
                                                   "  ON S.`Cie` = cd.`Code`" & vbCrLf &
                                                   "  AND cd.`FKMode` = 1" & vbCrLf &
                                                   "  AND cd.`FKSuccursale` = S.`FKSuccursales`" & vbCrLf &
                                                   "LEFT JOIN `Polices` AS p" & vbCrLf &
                                                   "  ON p.`PoliceNum` = S.`NoPolice`" & vbCrLf &
                                                   "  AND p.`FKFicheClient` = S.`FKFicheClient`" & vbCrLf &
                                                   "WHERE S.`FKFicheClient` = " & FKFicheClient & vbCrLf &
                                                   "  AND S.`NoPolice`= " & NoPolice & vbCrLf &
                                                   "  AND S.`NoEmplacement` NOT IN (" & EmpNo & ", -2)" & vbCrLf &
                                                   "  AND S.`DlSequence`=" & DlSequence & vbCrLf &
                                                   "ORDER BY Poid DESC,SDateEff_formated DESC", False)

        ' The @SinY@/@SinN@ checkbox pair marks whether at least one loss exists in either set.
        If DtSin.Rows.Count > 0 Then
            FusionedData.Add("@SinY@", "X")
            FusionedData.Add("@SinN@", "")
        Else
            FusionedData.Add("@SinY@", "")
            FusionedData.Add("@SinN@", "X")
        End If

        ' All three slots are always written. Slot n takes the sorted row n-1, or empty strings if
        ' there are fewer rows. For example, two losses fill slots 1 and 2 and leave slot 3 blank,
        ' while five losses show only the first three.
        For Counter = 1 To 3
            If DtSin.Rows.Count >= Counter Then
                For Each DrColumnDisplayName As DataRow In DtColumnDisplayName.Rows
                    FusionedData.Add(DrColumnDisplayName.Item("ChampName").ToString().Replace("#", Counter.ToString()), DtSin.Rows(Counter - 1).Item(DrColumnDisplayName.Item("Display_" & CodeLang).ToString()).ToString())
                Next DrColumnDisplayName
            Else
                For Each DrColumnDisplayName As DataRow In DtColumnDisplayName.Rows
                    FusionedData.Add(DrColumnDisplayName.Item("ChampName").ToString().Replace("#", Counter.ToString()), "")
                Next
            End If
        Next

        DtColumnDisplayName.Dispose()
        DtSin.Dispose()

    End Sub


    ''' <summary>
    ''' Fills the rebate/surcharge fields for the given locations in eight numbered slots. '#' in
    ''' each 'FusionHabiRabMaj#' name becomes the slot number 1 to 8. Only rows with Actif='O' are
    ''' read. RABx and MAJx are 'X' when the value is non-null and non-zero. NIncYx and NIncNx are
    ''' always '' and 'X'. RMMontantVal is blank unless the amount is positive.
    ''' </summary>
    Private Shared Sub GetFusionHabiRabMaj(ByVal FKFicheClient As Integer, ByVal NoPolice As Integer, ByVal EmpNo As String, ByVal DlSequence As Integer, ByVal CodeLang As String, ByRef FusionedData As Dictionary(Of String, String), ByRef Champ As String)
        Dim DtColumnDisplayName As DataTable
        Dim DtHabiRab As DataTable
        Dim ExtraCriteria As String
        Dim Counter As Integer

        If Champ.Trim() <> "" Then
            ' A stored name containing '#' is selected either when Champ lists it with the '#'
            ' removed or when Champ lists it exactly as stored.
            ExtraCriteria = "AND (REPLACE(ChampName,'#','') IN (" & Champ & ") OR ChampName IN (" & Champ & "))"
        End If

        DtColumnDisplayName = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionHabiRabMaj#' " & ExtraCriteria, False)

        DtHabiRab = G_DBConnection.GetDataTable("SELECT IF (NOT `RAB` IS NULL AND `RAB` <> 0,'X','') AS RABx," & vbCrLf &
                                                "IF (NOT `MAJ` IS NULL AND `MAJ` <> 0,'X','') AS MAJx," & vbCrLf &
                                                "'' AS NIncYx,'X' AS NIncNx," & vbCrLf &
                                                "CAST(IF(RMMontant > 0, RMMontant, '') AS CHAR) AS RMMontantVal," & vbCrLf &
                                                "HRB.* " & vbCrLf &
                                                "FROM `HabiRabMaj` HRB " & vbCrLf &
                                                "WHERE HRB.Actif='O'" & vbCrLf &
                                                "  AND `FKFicheClient` = " & FKFicheClient & vbCrLf &
                                                "  AND `NoPolice`= " & NoPolice & vbCrLf &
                                                "  AND `NoEmplacement` IN (" & EmpNo & ")" & vbCrLf &
                                                "  AND `DlSequence`=" & DlSequence, False)

        ' Slots follow the order in which the query returns rows, since it has no ORDER BY. Unused
        ' slots are set to empty strings. As in the loss method, Add throws if an expanded name is
        ' already in FusionedData.
        For Counter = 1 To 8
            If DtHabiRab.Rows.Count >= Counter Then
                For Each DrColumnDisplayName As DataRow In DtColumnDisplayName.Rows
                    FusionedData.Add(DrColumnDisplayName.Item("ChampName").ToString().Replace("#", Counter.ToString()), DtHabiRab.Rows(Counter - 1).Item(DrColumnDisplayName.Item("Display_" & CodeLang).ToString()).ToString())
                Next DrColumnDisplayName
            Else
                For Each DrColumnDisplayName As DataRow In DtColumnDisplayName.Rows
                    FusionedData.Add(DrColumnDisplayName.Item("ChampName").ToString().Replace("#", Counter.ToString()), "")
                Next
            End If
        Next

        DtColumnDisplayName.Dispose()
        DtHabiRab.Dispose()

    End Sub

End Class
