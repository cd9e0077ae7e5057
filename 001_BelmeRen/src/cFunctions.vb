' Shared helpers that read and write the application database through the global G_DBConnection,
' building each SQL statement as text with String.Format or concatenation. They look up commission
' and fee rates, spread an operation's amounts over its days, clamp old dates across the whole
' schema, and record which merge fields each stored document uses. GetLastAsDecimal falls back on
' GetTauxCie when asked to. UpdateAllFusionMissingChampUsed feeds each document to
' SaveChampFusionUsed, which calls GetChampFusionUsed unless a field list is supplied. The class
' keeps no state of its own.
Imports MySql.Data.MySqlClient
Public Class cFunctions

    ''' <summary>Get last value for the column specified of a client and a police single</summary>
    ''' <param name="NomColonne">String name of the colum to return</param>
    ''' <param name="FicheClient">Integer fkClient</param>
    ''' <param name="Police">Integer police:num</param>
    Public Shared Function GetLastAsDecimal(NomColonne As String, FicheClient As Integer, Police As Integer, Optional ByVal DateInf As Date = #12:00:00 AM#,
                                     Optional ByVal GetTauxDefaultValue As Boolean = False) As Decimal
        Dim ResultatDeLaDemande As Decimal = 0
        ' The default #12:00:00 AM# is the default Date value, so it equals Nothing; leaving
        ' DateInf out therefore means the database's current date and time.
        If DateInf = Nothing Then DateInf = G_DBConnection.GetCurrentDateTime()
        ' The subquery finds the latest DatePeriode among live operations (Renverse = 0) for this
        ' client and policy whose DateEff is on or before DateInf and whose Code is N or R, or DEP
        ' with SousCode N or R. The outer query keeps only rows at that DatePeriode and returns
        ' the MAX of the requested column. The -1D argument is the value the negative tests below
        ' watch for.
        ResultatDeLaDemande = G_DBConnection.GetDataScalar(String.Format("SELECT MAX({3}) FROM Operation AS O LEFT JOIN " &
                                                                   "(SELECT MAX(O.`DatePeriode`) AS DatePeriode, O.`FKClient`, O.`FkPolice` FROM Operation AS O " &
                                                                   "WHERE DATE_FORMAT(O.`DateEff`, '%Y-%m-%d') <= '{0}' AND (O.`Code` IN('N','R') OR (O.`Code` IN ('DEP') AND O.`SousCode` IN('N','R'))) AND O.`FKClient` = {1} AND O.`FkPolice` = {2} AND O.Renverse = 0 ) AS OO " &
                                                                   " ON O.`FkPolice` = OO.FkPolice AND O.`FKClient` = OO.FKClient AND O.`DatePeriode` = OO.DatePeriode " &
                                                                   "WHERE DATE_FORMAT(O.`DateEff`, '%Y-%m-%d') <= '{0}' AND (O.`Code` IN('N','R') OR (O.`Code` IN ('DEP') AND O.`SousCode` IN('N','R'))) AND O.`FKClient` = {1} AND O.`FkPolice` = {2} AND O.Renverse = 0 AND NOT OO.DatePeriode IS NULL;", DateInf.ToMysqlDateTimeString, FicheClient, Police, NomColonne), -1D)

        ' A negative result, whether the fallback or a real stored value, becomes the insurer rate
        ' from GetTauxCie when GetTauxDefaultValue is set, and 0 otherwise.
        If GetTauxDefaultValue AndAlso (ResultatDeLaDemande < 0) Then
            ResultatDeLaDemande = GetTauxCie(FicheClient, Police, DateInf)
        ElseIf ResultatDeLaDemande < 0 Then
            ResultatDeLaDemande = 0
        End If

        Return ResultatDeLaDemande
    End Function


    Public Shared Sub SetDoubleBuffered(control As Control)
        ' DoubleBuffered is a protected instance property, so it can only be set from outside the
        ' control through reflection with the NonPublic and Instance flags.
        GetType(Control).InvokeMember("DoubleBuffered", Reflection.BindingFlags.SetProperty _
        Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing,
        control, New Object() {True})
    End Sub



    Public Shared Sub InsertOperFactureMontantParJour(DateEff As Date, DateEcheance As Date, Dateperiode As Date, MontantComiComp As Decimal, Honoraire As Decimal, FDMontant As Decimal, FKOperation As Integer, FKFicheCLient As Integer, FKPolice As Integer, FKProducteur As Integer)

        ' When all three amounts are zero, nothing is inserted. A nonzero FDMontant alone still
        ' inserts a row, with a daily amount of 0.
        If MontantComiComp <> 0 Or Honoraire <> 0 Or FDMontant <> 0 Then

            ' Abs keeps the day count positive even when DateEcheance comes before DateEff. Only
            ' the date parts are compared, so the time of day is ignored.
            Dim NbJourOper As Integer = Math.Abs(CInt(DateDiff(DateInterval.Day, DateEff.Date, DateEcheance.Date)))
            Dim MontantJournalier As Decimal
            ' Equal dates give 0 days. Forcing 1 avoids dividing by zero and books the whole
            ' amount on one day.
            If NbJourOper = 0 Then NbJourOper = 1
            ' Only commission plus fee is spread across the days; FDMontant is stored whole. For
            ' example, 300 + 65 over 365 days gives 1.000000 per day.
            MontantJournalier = Math.Round((MontantComiComp + Honoraire) / NbJourOper, 6)

            Dim ListDesJours As New Dictionary(Of String, String) From {
              {"DateEff", DateEff.ToMysqlDateString},
              {"DateEcheance", DateEcheance.ToMysqlDateString},
              {"DatePeriode", Dateperiode.ToMysqlDateString},
              {"FKOperation", FKOperation.ToString},
              {"MontantJournalier", MontantJournalier.ToString(System.Globalization.CultureInfo.InvariantCulture)},
              {"MontantFD", FDMontant.ToString(System.Globalization.CultureInfo.InvariantCulture)},
              {"FKFicheClient", FKFicheCLient.ToString},
              {"FKPolice", FKPolice.ToString},
              {"FKEmployerProd", FKProducteur.ToString}
                }

            G_DBConnection.Insert("OperFactureMontantParJour", ListDesJours)


        End If

    End Sub

    ''' <summary>
    ''' Runs the same two-level query as GetLastAsDecimal but returns the value as text, with "" as
    ''' the fallback instead of -1D.
    ''' </summary>
    Public Shared Function GetLastAsString(NomColonne As String, FicheClient As Integer, Police As Integer, Optional ByVal DateInf As Date = #12:00:00 AM#) As String

        GetLastAsString = ""

        If DateInf = Nothing Then DateInf = G_DBConnection.GetCurrentDateTime()

        GetLastAsString = G_DBConnection.GetDataScalar(String.Format("SELECT MAX({3}) FROM Operation AS O LEFT JOIN " &
                                                                       "(SELECT MAX(O.`DatePeriode`) AS DatePeriode, O.`FKClient`, O.`FkPolice` FROM Operation AS O " &
                                                                       "WHERE DATE_FORMAT(O.`DateEff`, '%Y-%m-%d') <= '{0}' AND (O.`Code` IN('N','R') OR (O.`Code` = 'DEP' AND O.`SousCode` IN('N','R'))) AND O.`FKClient` = {1} AND O.`FkPolice` = {2} AND O.Renverse = 0 ) AS OO " &
                                                                       " ON O.`FkPolice` = OO.FkPolice AND O.`FKClient` = OO.FKClient AND O.`DatePeriode` = OO.DatePeriode " &
                                                                       "WHERE DATE_FORMAT(O.`DateEff`, '%Y-%m-%d') <= '{0}' AND (O.`Code` IN('N','R') OR (O.`Code` IN ('DEP') AND O.`SousCode` IN('N','R')))AND O.`FKClient` = {1} AND O.`FkPolice` = {2} AND O.Renverse = 0 AND NOT OO.DatePeriode IS NULL;", DateInf.ToMysqlDateTimeString, FicheClient, Police, NomColonne), "").ToString
    End Function

    ''' <summary>
    ''' The ByRef parameters are only read. Rows(0) throws when the policy or its CieDetails row is
    ''' missing.
    ''' </summary>
    Public Shared Function GetTauxCie(ByRef FicheClient As Integer, ByRef Police As Integer, ByRef DateEff As Date) As Decimal
        GetTauxCie = 0
        Dim SqlPolices As String = "SELECT FKCie, FKGenre, FKMode, FKClasse " &
            " FROM Polices WHERE FKFicheClient = {0} AND PoliceNum = {1} LIMIT 1;"
        Dim rowPolice As DataRow
        rowPolice = G_DBConnection.GetDataTable(String.Format(SqlPolices, FicheClient, Police), False).Rows(0)

        Dim SqlCieDetailTaux As String = "SELECT TauxAuto,TauxCom,TauxHabit FROM CieDetails WHERE PKCieDetail = {0} LIMIT 1;"
        Dim rowCieTauxs As DataRow = G_DBConnection.GetDataTable(String.Format(SqlCieDetailTaux, rowPolice("FKCie")), False).Rows(0)

        ' Takes the most recent insurer commission row for the policy's genre, mode and insurer
        ' created strictly before DateEff. IFNULL turns a null Taux into 0.
        Dim SqlCommissionAssureur As String = "SELECT IFNULL(Taux,0) AS Taux, Amount FROM CommissionAssureurGenre WHERE FKGenre = {0} AND FKMode = {1} AND CreateDate < '{2}' AND FKAssureur = {3} ORDER BY CreateDate DESC LIMIT 1;"
        Dim rowCommissionAssureurGenre As DataTable = G_DBConnection.GetDataTable(String.Format(SqlCommissionAssureur, rowPolice("FKGenre"), rowPolice("FKMode"), DateEff.ToMysqlDateString, rowPolice("FKCie")), False)


        ' A matching CommissionAssureurGenre row overrides the class rates. Without one, the rate
        ' comes from CieDetails by policy class, and any class other than Auto, Commercial or
        ' Habitation leaves the result at 0.
        If rowCommissionAssureurGenre.Rows.Count > 0 Then
            GetTauxCie = rowCommissionAssureurGenre.Rows(0).Item("Taux")
        Else
            Select Case CInt(rowPolice("FKClasse"))
                Case e_Classes.Auto
                    GetTauxCie = rowCieTauxs("TauxAuto")
                Case e_Classes.Commercial
                    GetTauxCie = rowCieTauxs("TauxCom")
                Case e_Classes.Habitation
                    GetTauxCie = rowCieTauxs("TauxHabit")
            End Select
        End If
    End Function


    ''' <summary>Return the Taux of a Producteur from the CommissionsHistory Table or SurchargeTauxProd (depending of FKRegroupementDeCies and FKGenre)</summary>
    ''' <param name="TauxType">CSIOxml_CodeCSIOxmlID</param>
    Public Shared Function GetTauxProd(rowToUse As DataRow, TauxType As Integer, DateEff As Date, PkProducteur As String,
                                       FKGenre As String, FKRegroupementDeCies As String) As Decimal

        ' Picks the producer's history rate in force on DateEff, meaning Cree on or before it and
        ' Expire after it, taking the most recently updated row when several qualify.
        Dim sqlTauxProd As String = "SELECT Taux " &
                                  "FROM `CommissionsHistory`" & vbNewLine &
                                  "WHERE FKSuccursale = {0}" & vbNewLine &
                                  "  AND FKModule = {1}" & vbNewLine &
                                  "  AND FKEmployer = {2}" & vbNewLine &
                                  "  AND FKType = {3}" & vbNewLine &
                                  "  AND TypeUser = 'Producteur' " & vbNewLine &
                                  "  AND `Cree` >= '1900-01-01'" & vbNewLine &
                                  "  AND  `cree` <= '{4}'" & vbNewLine &
                                  "  AND `Expire` > '{4}'" & vbNewLine &
                                  "ORDER BY `UpdateDate` DESC LIMIT 1;"

        ' Matches either a company-group rule (group, module, employer, type) or a genre rule
        ' (genre, employer, type). The descending sort puts rows that have a FKRegroupementDeCies
        ' ahead of rows where it is NULL, because MySQL sorts NULL last in descending order.
        Dim SqlSurchargeTauxProd As String = "SELECT TauxCommission, FKRegroupementDeCies" & vbNewLine &
                                             "FROM `SurchargeTauxProd`" & vbNewLine &
                                             "WHERE (FKRegroupementDeCies = {0}" & vbNewLine &
                                             "  AND FKModule = {1}" & vbNewLine &
                                             "  AND FKEmployer = {4}" & vbNewLine &
                                             "  AND FKType = {2})" & vbNewLine &
                                             "  OR (FKGenre = {3}" & vbNewLine &
                                             "    AND FKEmployer = {4}" & vbNewLine &
                                             "    AND FKType = {2})" & vbNewLine &
                                             "ORDER BY FKRegroupementDeCies DESC;"

        Dim TauxProducteur As Decimal = mEvroren.EvrorenCDec(G_DBConnection.GetDataScalar(String.Format(sqlTauxProd, mEvroren.EvrorenCInt(rowToUse("FKSucc"), 0).ToString, mEvroren.EvrorenCInt(rowToUse("FKModule"), 0).ToString, PkProducteur,
                                                              TauxType, DateEff.ToMysqlDateString)))

        'Get Surcharge commission
        Dim row As DataRow
        Dim Dtr As DataTable = G_DBConnection.GetDataTable(String.Format(SqlSurchargeTauxProd, FKRegroupementDeCies, rowToUse("FKModule").ToString, TauxType, FKGenre, PkProducteur), False)
        ' Any surcharge row replaces the history rate entirely; only the first row after sorting
        ' is used.
        If Dtr.Rows.Count > 0 Then
            row = Dtr.Rows(0)
            TauxProducteur = mEvroren.EvrorenCDec(row("TauxCommission"))
        End If

        Return TauxProducteur

    End Function

    Public Shared Function RealignementDeDate() As Boolean
        ' The log file is opened in append mode, so each run adds a block between its Start and
        ' End lines.
        Using sw As New IO.StreamWriter(g_FolderIntermediaireLocalApp & "\DateRealignmentLog.txt", True)
            sw.WriteLine($"{System.Environment.NewLine}{System.Environment.NewLine}----------------------- Start {DateTime.Now.ToString("yyyy-MM-dd-hh-mm-ss")} -------------------------------")
            Dim RowCounts As Integer = 0
            ' Builds one UPDATE statement per date or datetime column of every base table in the
            ' current schema; the join with TABLES leaves out views. Each statement raises values
            ' earlier than the fixed floor date up to that date.
            Dim Dtr As DataTable = G_DBConnection.GetDataTable("SELECT CONCAT('UPDATE ',OIS.table_name,' SET ', OIS.column_name, ' = ''1753-01-01'' WHERE ', OIS.column_name,' < ''1753-01-01'';') AS ssql FROM information_schema.`COLUMNS` AS OIS JOIN (SELECT table_name FROM information_schema.`TABLES` WHERE table_schema = DATABASE() AND table_type <> 'VIEW') AS NIS ON NIS.table_name = OIS.`TABLE_NAME` WHERE OIS.table_schema = DATABASE() AND OIS.data_type IN ('date','datetime');", False)
            For Each dr As DataRow In Dtr.Rows
                RowCounts = G_DBConnection.ExecuteNonQueryDistant(dr("ssql").ToString)
                ' Only statements that changed at least one row are written to the log.
                If RowCounts > 0 Then
                    sw.WriteLine($"{System.Environment.NewLine}Requetes: {dr("ssql").ToString} | Updated: {RowCounts.ToString} row(s).")
                End If
            Next
            sw.WriteLine($"{System.Environment.NewLine}100% We're going to sing the Doom Song now!! }}:) ")
            sw.WriteLine($"{System.Environment.NewLine}----------------------- End {DateTime.Now.ToString("yyyy-MM-dd-hh-mm-ss")} -------------------------------")
            sw.Flush()
        End Using
        ' The result is True whenever the loop finishes. A failing statement raises an exception
        ' rather than returning False.
        Return True
    End Function

    Public Shared Sub UpdateAllFusionMissingChampUsed()
        ' Lists each FileFusionList entry whose French or English file is set but whose matching
        ' Champ column is still NULL, one row per language. The chunk table name is FilesChunk
        ' followed by the year_month of UpdateDate, and ColonneName names the column to fill.
        Dim SSQL As String = "SELECT PKFusionFile, FkFileFR AS FileID, CONCAT('FilesChunk',DATE_FORMAT(UpdateDate,'%Y_%m')) AS TableName, 'ChampFR' As ColonneName FROM FileFusionList WHERE NOT IFNULL(FkFileFR,0) = 0 AND ChampFR IS NULL UNION SELECT PKFusionFile, FkFileEN AS FileID, CONCAT('FilesChunk',DATE_FORMAT(UpdateDate,'%Y_%m')) AS TableName, 'ChampEN' AS ColonneName FROM FileFusionList WHERE NOT IFNULL(FkFileEN,0) = 0 AND ChampEN IS NULL;"
        Dim DtrChamps As DataTable = G_DBConnection.GetDataTable(SSQL, False)
        Dim OverrideChamp As String = String.Empty
        For Each row As DataRow In DtrChamps.Rows
            ' An empty override makes SaveChampFusionUsed scan the stored file instead of taking a
            ' supplied list.
            OverrideChamp = String.Empty
            SaveChampFusionUsed(row("TableName").ToString, CInt(row("PKFusionFile")), CInt(row("FileID")), row("ColonneName").ToString, OverrideChamp)
        Next
    End Sub

    Public Shared Function SaveChampFusionUsed(ByRef TableName As String, ByRef PKFusionFile As Integer, ByRef FileID As Integer, ByRef ColonneName As String, DocxChamps As String) As Boolean
        Dim RetVal As Boolean = False
        Dim RowCounts As Integer = 0
        Dim ChampFusionUsed As String = ""
        ' The update happens only when the file exists in the given chunk table. Otherwise the
        ' column stays NULL and False is returned.
        RowCounts = G_DBConnection.GetDataScalar("SELECT COUNT(FileID) FROM " & TableName & " WHERE FileID = " & FileID, 0)
        If RowCounts > 0 Then
            ' A non-empty DocxChamps is stored as given, skipping the scan.
            If Not StringExtension.IsNullOrEmpty(DocxChamps) Then
                ChampFusionUsed = DocxChamps
            Else
                ChampFusionUsed = GetChampFusionUsed(TableName, FileID)
            End If
            G_DBConnection.Update("FileFusionList", New Dictionary(Of String, String) From {{ColonneName, ChampFusionUsed}}, "PKFusionFile = " & PKFusionFile, False)
            RetVal = True
        End If
        Return RetVal
    End Function

    Public Shared Function GetChampFusionUsed(ByRef TableName As String, ByRef FileID As Integer) As String

        Dim ChampFusionUsed As New List(Of String)
        ' Candidate fields come from two sources. The first is every ColumnDisplayName entry
        ' starting with '@'; names matching '%#@%' are expanded once with '#' removed and once for
        ' each of the first eight employer keys. The second is each FusionCommCouv template with
        ' '#' replaced by a coverage commission code value, an underscore and the code's key.
        ' GROUP BY BINARY drops case-sensitive duplicates.
        Dim ListDesChampsFusions As String = "SELECT * 
FROM
(SELECT IF(INSTR(DC.ChampName,'#') > 0,REPLACE(DC.ChampName,'#',TP.Nb),DC.ChampName) AS champ,
DC.ChampName
FROM EvrorenPublic.`ColumnDisplayName` AS DC
LEFT JOIN (SELECT '' AS Nb UNION (SELECT PKEmployer AS Nb FROM Employers ORDER BY PKEmployer LIMIT 8)) AS TP
  ON DC.ChampName LIKE '%#@%'
WHERE ChampName LIKE '@%'
UNION ALL
SELECT REPLACE(CDM.ChampName,'#',CONCAT(CSIO.`XML CodeValue`,'_',CSIO.PKCodeCSIOXML)) AS Champ,
       REPLACE(CDM.ChampName,'#',CONCAT(CSIO.`XML CodeValue`,'_',CSIO.PKCodeCSIOXML)) AS ChampName
FROM EvrorenPublic.ColumnDisplayName AS CDM
JOIN EvrorenPublic.CodeCSIOXML AS CSIO
WHERE TableName = 'FusionCommCouv'
  AND CSIO.`XML CodeValue` IS NOT NULL
  AND CSIO.`Code List Name` LIKE '%coverage%'
  AND CSIO.`SubCode List Name` LIKE '%comm%'
  AND CSIO.`XML CodeValue` IS NOT NULL) AS D
GROUP BY (BINARY champ);"

        Dim DtrChamps As DataTable = G_DBConnection.GetDataTable(ListDesChampsFusions, False)
        Dim texte As String
        texte = G_DBConnection.GetFileAsStringFromBD(FileID, TableName, Nothing, False)

        For Each row As DataRow In DtrChamps.Rows
            ' A field counts as used when its expanded form appears anywhere in the file text. The
            ' stored ChampName is recorded once, even if several expansions match.
            If texte.Contains(row("Champ").ToString) AndAlso Not ChampFusionUsed.Contains(row("ChampName").ToString) Then
                ChampFusionUsed.Add(row("ChampName").ToString)
            End If
        Next

        If ChampFusionUsed.Count = 0 Then
            'Verify if this is a docx, Old docx does not have champ fusion in the document, so the above will be blank.
            'New docx create with EvrorenFusion will have champ fusion like "@2_1000X"
            If G_DBConnection.GetDataScalarNumeric("SELECT UCASE(TRIM(REPLACE(FileType,'.','')))='DOCX' FROM `Files` WHERE FileID = " & FileID & " AND DATE_FORMAT(FilesDate,'%Y_%m')='" & TableName.Substring(TableName.IndexOf("Chunk") + 5) & "';", 0) Then
                ' Quoted like the text scan's list below, since the list goes into an SQL IN.
                Return "'" & Join(Split(FusionDocxs.GetChampsFusionUsed(G_DBConnection, G_DBConnection.GetFileFromBD(FileID, TableName, New g_FunctionStocker(AddressOf empty), "")), ","), "','") & "'"
            End If
        End If
        ' Each name is wrapped in single quotes and joined with ',', so {"@A","@B"} becomes
        ' '@A','@B' and an empty list becomes ''.
        Return "'" & Join(ChampFusionUsed.ToArray, "','") & "'"
    End Function

    ''' <summary>
    ''' A do-nothing callback handed to GetFileFromBD as its g_FunctionStocker.
    ''' </summary>
    Private Shared Sub empty(Args As Object)
    End Sub

    Private Shared Sub Append(ByRef row As DataRow, champlist As List(Of String), ByRef texte As String)
        ' Uses the same test as the loop in GetChampFusionUsed: a field is added when its
        ' expansion is in the text and its name is not yet listed.
        If texte.Contains(row("Champ").ToString) AndAlso Not champlist.Contains(row("ChampName").ToString) Then
            champlist.Add(row("ChampName").ToString)
        End If
    End Sub

    Public Shared Function GetListChampWithoutPK(ByRef TableName As String, Optional ByRef database As String = "DATABASE()") As String
        ' Placeholder {1} is inserted unquoted, so the default DATABASE() runs as a function, and
        ' a literal schema name must be passed with its own quotes. Every column whose COLUMN_KEY
        ' is PRI is excluded.
        Dim SqlStr As String = "SELECT C.`COLUMN_NAME` AS champs FROM information_schema.`COLUMNS` AS C WHERE C.`TABLE_SCHEMA` = {1} AND C.`COLUMN_KEY` <> 'PRI' AND C.`TABLE_NAME` = '{0}';"
        Dim Dtr As DataTable = G_DBConnection.GetDataTable(String.Format(SqlStr, TableName, database), False)
        Dim listeDeUpdate As New List(Of String)
        For Each row As DataRow In Dtr.Rows
            If Not row("champs").ToString = "" Then listeDeUpdate.Add(row("champs").ToString())
        Next
        ' The result is a comma-separated list of column names, or an empty string when the table
        ' has no matching columns.
        GetListChampWithoutPK = Join(listeDeUpdate.ToArray(), ",")

    End Function

    'Verrifie le(s) honoraire(s) reçu(s) envers un honoraire et/ou plusieur honoraires et les seperent.
    Public Shared Sub seperateHon(HonRecu As Decimal, Honoraire1 As Decimal, Honoraire2 As Decimal, ByRef Hon1 As Decimal, ByRef Hon2 As Decimal)
        ' A negative HonRecu is split in proportion to the two fees. With HonRecu -50, Honoraire1
        ' 60 and Honoraire2 40, the share is 0.4, so Hon2 = -20 and Hon1 = -30. With HonRecu -200,
        ' Hon2 would be -80, so it is capped at -40 and Hon1 becomes -160.
        Dim PourcentHonAIDP As Decimal

        ' A received amount of zero or more, or a non-positive fee total, goes entirely to Hon1.
        ' The total test also keeps the percentage division from running with a zero divisor.
        If HonRecu >= 0 Or (Honoraire2 + Honoraire1) <= 0 Then
            Hon1 = HonRecu
            Hon2 = 0
            Exit Sub
        End If

        '% de honoraire
        PourcentHonAIDP = Honoraire2 / (Honoraire2 + Honoraire1)
        'honoraire a emission (honoraire a remettre partiel)
        Hon2 = Math.Round(HonRecu * PourcentHonAIDP, 2)
        'Si la valeur de l'honoraire a remettre partiel est plus élevée que la charge il sera ramener le meme a la charge = keep the overpayment on the client for now. 
        If Math.Abs(Hon2) > Honoraire2 Then Hon2 = Honoraire2 * -1
        'Honoraire a recu envers l'honoraire 1
        Hon1 = HonRecu - Hon2
        Exit Sub
    End Sub

    Public Shared Sub StartSupportEvroren()
        Dim UpFolder As String = String.Empty
        ' The installation folder setting takes precedence over the process's current directory.
        If g_Settings.ContainsKey("ClientUpdateInstallationFolder") Then
            UpFolder = g_Settings.Item("ClientUpdateInstallationFolder")
        Else
            UpFolder = Environment.CurrentDirectory
        End If
        ' VB strings have no backslash escapes, so "\\" here is two characters.
        If Not UpFolder.EndsWith("\\") Then UpFolder &= "\\"
        ' Process.Start throws if SupportEvroren.exe is not in that folder.
        System.Diagnostics.Process.Start(UpFolder & "SupportEvroren.exe")
    End Sub

End Class
