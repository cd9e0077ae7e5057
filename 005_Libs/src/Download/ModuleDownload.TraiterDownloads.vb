Imports BelmeRen
Imports MySql.Data.MySqlClient

Namespace Download
Partial Public Module ModuleDownload

#Region "Traitement des downloads"

    ''' <summary>
    ''' Applies every download never handled (Statut 1), oldest first. Each one ends TraiteeOK, or
    ''' ErronneAVerifier when it cannot be applied; its warnings go to Avertissement. Returns the
    ''' number applied.
    ''' </summary>
    Public Function TraiterDownloads(ByRef userDL As cEmployee, ByVal AutomatDL As Boolean) As Integer
        Dim NbTraite As Integer = 0
        Dim dtDL As cEvrorenDataTable = G_DBConnection.GetDataTableWithCommands("SELECT * FROM Downloads WHERE Statut=" & CInt(cDownload.eDownloadStatus.JamaisTraitee) & " ORDER BY PKDownload;", "PKDownload", "Downloads")
        For Each rDL As DataRow In dtDL.Rows
            Dim trans As New cDownload(rDL("Contenue").ToString) With {.PkDownload = rDL("PKDownload"), .DateReception = rDL("DateReception")}
            ' The status is set to ErronneAVerifier before the attempt, so a False return or an
            ' exception leaves it there. Only a True result turns it into TraiteeOK.
            rDL("Statut") = cDownload.eDownloadStatus.ErronneAVerifier
            Try
                If TraiterUnDownload(trans, userDL, AutomatDL) Then
                    rDL("Statut") = cDownload.eDownloadStatus.TraiteeOK
                    NbTraite += 1
                End If
            Catch ex As Exception
                ' An exception becomes a warning on that download instead of stopping the loop, so
                ' the later downloads are still processed.
                AjouterUnWarming(ex.Message, trans, False, AutomatDL)
            End Try
            ' Only the first 255 characters of the collected warnings are kept.
            rDL("Avertissement") = Left(trans.GetWarnings, 255)
            rDL("TraiterPar") = userDL.ID
            rDL("TraiterLe") = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Next
        ' All the status rows are saved once, after the loop. Until this runs, the new statuses
        ' exist only in memory.
        G_DBConnection.UpdateDataTableWithCommand(dtDL, False)
        Return NbTraite
    End Function

    ''' <summary>
    ''' One transaction: the insurer's corrections, then the policy of that number at that insurer,
    ''' created with its client file when absent, its auto or home face, the premium operation
    ''' unless already billed, and the policy balances.
    ''' </summary>
    Private Function TraiterUnDownload(ByRef trans As cDownload, ByRef userDL As cEmployee, ByVal AutomatDL As Boolean) As Boolean
        ' The corrections run first, so every record read below already has the adjusted values.
        AjustementAssureur(trans)
        Dim BPI As cDownload.ld_5BPI = trans.Get_5BPI
        Dim CBPUR As String = trans.Get_2TRG.CBPUR.Value.Trim.ToUpper
        ' Only BLMCD "A" selects agency mode. Any other value, blank included, gives Direct.
        Dim Mode As String = IIf(BPI.BLMCD.Value.Trim.ToUpper = "A", g_Config.Mode.Agence, g_Config.Mode.Direct)
        ' Both insurer lookups below reuse this base query and add their own WHERE clause.
        Dim Sql As String = "SELECT CieDetails.*, Cies.*, DownloadConfig.* FROM (Cies INNER JOIN CieDetails ON Cies.PKCie = CieDetails.FKCie) INNER JOIN DownloadConfig ON (DownloadConfig.FKCieDetail = CieDetails.PKCieDetail) "
        ' Takes the newest policy, the one with the highest PKPolice, that has this number at an
        ' insurer with this code. It is Nothing when no row matches.
        Dim PkPolice As Object = MySqlHelper.ExecuteScalar(G_DBConnection.GetCOnnString, "SELECT P.PKPolice FROM Polices P INNER JOIN CieDetails CD ON CD.PKCieDetail = P.FKCie INNER JOIN Cies C ON C.PKCie = CD.FKCie WHERE P.NoPolice = @NoPolice AND C.Code = @Code ORDER BY P.PKPolice DESC LIMIT 1;",
                                                           New MySqlParameter("@NoPolice", BPI.POLNO.Value.Trim), New MySqlParameter("@Code", BPI.COCD.Value.Trim))
        Dim dtPolice, dtClient As cEvrorenDataTable
        Dim InfoCie As DataRow
        If PkPolice Is Nothing Then
            ' A new policy needs an active configuration for the code and mode. If several rows
            ' match, the first one is used.
            Dim dtCie As DataTable = MySqlHelper.ExecuteDataset(G_DBConnection.GetCOnnString, Sql & "WHERE Cies.Code = @Code AND CieDetails.FKMode = @Mode AND Active<>0;",
                                                                 New MySqlParameter("@Code", BPI.COCD.Value.Trim), New MySqlParameter("@Mode", Mode)).Tables(0)
            If dtCie.Rows.Count = 0 Then
                AjouterUnWarming("Assureur non configuré: " & BPI.COCD.Value.Trim, trans, False, AutomatDL)
                Return False
            End If
            InfoCie = dtCie.Rows(0)
            Dim PkFiche As Long = CreerFicheClient(trans, InfoCie, userDL, eCSIOMode.Cies)
            dtClient = G_DBConnection.GetDataTableWithCommands("SELECT * FROM FicheClient WHERE PKFicheClient=" & PkFiche & ";", "PKFicheClient", "FicheClient")
            ' The key matches no row, so CreerPolice gets an empty table that still has the
            ' Polices columns.
            dtPolice = G_DBConnection.GetDataTableWithCommands("SELECT * FROM Polices WHERE PKPolice=-1;", "PKPolice", "Polices")
            If Not CreerPolice(dtPolice, InfoCie, trans, dtClient, AutomatDL, userDL, userDL, False) Then Return False
        Else
            dtPolice = G_DBConnection.GetDataTableWithCommands("SELECT * FROM Polices WHERE PKPolice=" & CLng(PkPolice) & ";", "PKPolice", "Polices")
            dtClient = G_DBConnection.GetDataTableWithCommands("SELECT * FROM FicheClient WHERE PKFicheClient=" & dtPolice.Rows(0)("FKFicheClient") & ";", "PKFicheClient", "FicheClient")
            ' An existing policy takes its configuration from its own FKCie, whether or not that
            ' configuration is active. Rows(0) throws when nothing matches, and TraiterDownloads
            ' records that exception as a warning.
            InfoCie = G_DBConnection.GetDataTable(Sql & "WHERE CieDetails.PKCieDetail=" & dtPolice.Rows(0)("FKCie") & ";", False).Rows(0)
            TrouverCreerClient(CLng(dtPolice.Rows(0)("FKFicheClient")), trans, userDL)
        End If

        ' Only LOBRC "A" (auto) and "P" (home) update a face. Other lines of business skip this
        ' step.
        Select Case trans.Get_2TRG.LOBRC.ValueAPC
            Case "A"
                FaireFaceAuto(dtPolice, InfoCie, trans, dtClient, eCSIOMode.Cies, AutomatDL, userDL)
            Case "P"
                FaireFaceHabi(dtPolice, InfoCie, trans, dtClient, eCSIOMode.Cies, AutomatDL, userDL)
        End Select

        ' Any value other than -1 means the transaction is already billed. The face changes are
        ' still saved, and True marks the download TraiteeOK without creating an operation.
        If VerifierSiTransExiste(dtPolice, trans) <> -1 Then
            AjouterUnWarming("Transaction déjà facturée", trans, False, AutomatDL)
            G_DBConnection.UpdateDataTableWithCommand(dtPolice, True)
            Return True
        End If
        RIIAvecRenversement(trans, InfoCie, dtPolice.Rows(0)("FKFicheClient"), dtPolice.Rows(0)("PoliceNum"), userDL)

        ' The premium operation: the same codes GetHon gives each purpose.
        Dim Codes As List(Of String)
        ' The ranges compare strings, so "XLN" falls under cancellation and "RWL" under renewal.
        ' "PCQ" and "NBS" reach Case Else.
        Select Case CBPUR
            Case "XAA" To "XZZ"
                Codes = g_Config.Codes.Raison_Annul
            Case "PCH"
                Codes = g_Config.Codes.Avenant
            Case "REW", "REI", "RII", "RAA" To "RZZ"
                Codes = g_Config.Codes.Renew
            Case Else
                Codes = g_Config.Codes.NewPolice
        End Select
        Dim DateEff As Date = BPI.EFFDT.Value
        ' For "PCH" and for codes starting with X or R, the date of the 2TRG transaction replaces
        ' the 5BPI policy date.
        If CBPUR = "PCH" Or CBPUR.StartsWith("X") Or CBPUR.StartsWith("R") Then DateEff = trans.Get_2TRG.EFFDT.Value
        Dim tbOper As DataTable = Nothing
        ' tbOper is Nothing, so Get_Row_Oper creates a new operation number and loads its table. A
        ' Nothing result means no number was obtained, and the download stays ErronneAVerifier.
        Dim Oper As DataRow = Get_Row_Oper(DateEff, tbOper, dtPolice, userDL, AutomatDL, EvrorenCDec(dtPolice.Rows(0)("CommissionPourcent")), InfoCie)
        If Oper Is Nothing Then Return False
        Dim Prime As Decimal = BPI.CPREM.ValueSinon(0)
        ' Each code list must hold at least two entries: the code, then the subcode.
        Oper("Code") = Codes(0)
        Oper("SousCode") = Codes(1)
        ' Without a matching pair the column gets -1.
        Oper("FKCodeSousCode") = If(MySqlHelper.ExecuteScalar(G_DBConnection.GetCOnnString, "SELECT PKCodeSousCode FROM LstCodeSousCodes WHERE `Code` = @Code AND SousCode = @SousCode;",
                                                              New MySqlParameter("@Code", Codes(0)), New MySqlParameter("@SousCode", Codes(1))), -1)
        Oper("FkDownload") = trans.PkDownload
        ' When both dates are missing, the fallbacks still give 12 months: the absolute difference
        ' between 2001-01-01 and 2000-01-01.
        Oper("Periode") = Math.Abs(DateDiff(DateInterval.Month, BPI.EFFDT.ValueSinon("2001-01-01"), BPI.EXPDT.ValueSinon("2000-01-01")))
        Oper("MontantBrut") = Prime
        Oper("NonTaxable") = BPI.NTAMT.ValueSinon(0)
        Oper("TauxTaxe") = dtPolice.Rows(0)("TaxeTaux")
        ' Tax applies only to the taxable part. For example, a premium of 1000 with 100
        ' non-taxable at a rate of 9 gives 81.00.
        Oper("MontantTaxe") = Math.Round((Prime - Oper("NonTaxable")) * EvrorenCDec(dtPolice.Rows(0)("TaxeTaux")) / 100, 2)
        Oper("TauxComiComp") = EvrorenCDec(dtPolice.Rows(0)("CommissionPourcent"))
        ' Commission is taken on the full premium. For example, 1000 at 12.5 gives 125.00.
        Oper("MontantComiComp") = Math.Round(Prime * Oper("TauxComiComp") / 100, 2)
        ' The operation must be saved before UpdatePolice, which adds the tbOper amounts to the
        ' policy balances.
        G_DBConnection.UpdateDataTableWithCommand(tbOper, True)

        ' The result of UpdatePolice decides whether this download counts as applied.
        Return UpdatePolice(dtPolice, InfoCie, Nothing, Nothing, tbOper, trans, dtClient, AutomatDL, userDL)
    End Function

#End Region

End Module
End Namespace
