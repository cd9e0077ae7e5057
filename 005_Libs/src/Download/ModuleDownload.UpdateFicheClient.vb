' Builds operation rows for a policy and brings client addresses in line with a downloaded 9BIS
' record. Get_Row_Oper reuses an operation row that matches an effective date and a company
' commission rate. Otherwise it creates a new row, fills it from the first policy row and the
' company info, and sets its amounts to zero. It only adds the row to the in-memory table, so the
' caller must save it. UpdateClientAdresse compares each client of a file with the address, writes
' a LogUsers entry per changed client and then saves all client rows in one update.
Imports Libs.Formulaire
Imports BelmeRen

Namespace Download
Partial Public Module ModuleDownload
    ''' <summary>
    ''' Returns the matching operation row, a new filled row, or Nothing when no operation number is
    ''' known. tbOper is ByRef because it is loaded here when the caller passes Nothing.
    ''' </summary>
    Private Function Get_Row_Oper(DateEffOper As Date, ByRef tbOper As DataTable, ByRef dtPolice As DataTable, ByRef userDL As cEmployee, AutomatDL As Boolean,
                                  TauxCom As Decimal, ByRef infoCie As DataRow) As DataRow
        Dim Row_Oper As DataRow = Nothing
        Dim NumOper As Integer = 0
        If tbOper IsNot Nothing Then
            ' Each row overwrites NumOper, so after the loop it holds the last row's number, and a
            ' new row reuses that number. When several rows match, the last one wins.
            For Each Oper As DataRow In tbOper.Rows
                NumOper = Oper("NumOperation")
                If DateEffOper = mDeltek.EvrorenCDate(Oper("DateEff")) And TauxCom = mDeltek.EvrorenCDec(Oper("TauxComiComp")) Then
                    Row_Oper = Oper
                End If
            Next
        End If

        If Row_Oper Is Nothing Then
            If tbOper Is Nothing Then
                ' With no table yet, the stored procedure supplies an operation number and the row
                ' with that number is read back. That row is then the table's first row, so DateOp
                ' below comes from it.
                NumOper = mDeltek.G_DBConnection.GetDataScalar("CALL CreerNewOper();")
                tbOper = mDeltek.G_DBConnection.GetDataTableWithCommands("SELECT * FROM Operation WHERE NumOperation=" & NumOper & ";", "PkOperation", "Operation")
                Row_Oper = tbOper.Rows(0)
            Else
                ' The new row stays detached until it is added at the end, and it shares the
                ' existing rows' operation number.
                Row_Oper = tbOper.NewRow
            End If
            Row_Oper("FKSuccursale") = dtPolice.Rows(0)("FKSuccursales")
            Row_Oper("FKCabinet") = dtPolice.Rows(0)("FKCabinet")
            Row_Oper("FKClient") = dtPolice.Rows(0)("FkFicheClient")
            Row_Oper("FKClasse") = dtPolice.Rows(0)("FKClasse")
            Row_Oper("FKGenre") = dtPolice.Rows(0)("FKGenre")
            Row_Oper("FKCie") = dtPolice.Rows(0)("FKCie")
            Row_Oper("FkPolice") = dtPolice.Rows(0)("PoliceNum")
            Row_Oper("FKModule") = dtPolice.Rows(0)("FKModule")
            ' Agence mode gives the agency code; any other mode gives the direct code.
            Row_Oper("TypePol") = IIf(dtPolice.Rows(0)("FKMode") = mDeltek.g_Config.Mode.Agence, mDeltek.g_CodeAgence, mDeltek.g_CodeDirect)
            Row_Oper("NoIARD") = dtPolice.Rows(0)("NoPolice")
            Row_Oper("FKStatusPolicePrevious") = dtPolice.Rows(0)("FKStatusPolice")
            Row_Oper("Tax") = infoCie("Tax").ToString()
            Row_Oper("NoFacture") = ""
            Row_Oper("RenversementNumOper") = 0
            Row_Oper("Renverse") = 0
            Row_Oper("FKLstCommissionPaye") = 1 'Non-Payé
            Row_Oper("HonPayedByCie") = 0
            Row_Oper("GLTransfered") = 0
            Row_Oper("HonPayedByCie") = 0
            Row_Oper("PrimeEstime") = 0
            ' The operation date is copied from the table's first row, so rows under one operation
            ' number share it.
            Row_Oper("DateOp") = tbOper.Rows(0)("DateOp")
            Row_Oper("DateEff") = DateEffOper
            ' DatePeriode takes the later date: a DateOp after DateEff gives DateOp, while an
            ' equal or earlier DateOp gives DateEff.
            If Row_Oper("DateOp") > Row_Oper("DateEff") Then
                Row_Oper("DatePeriode") = Row_Oper("DateOp")
            Else
                Row_Oper("DatePeriode") = Row_Oper("DateEff")
            End If
            Row_Oper("PkProducteur") = dtPolice.Rows(0)("FKEmployer")
            Row_Oper("TauxTaxe") = dtPolice.Rows(0)("TaxeTaux")
            Row_Oper("PKUser") = userDL.ID
            ' Zero means neither the procedure nor the last existing row gave a number. Nothing is
            ' then returned, and a row made by NewRow is never added to the table.
            If NumOper = 0 Then
                MsgBoxDownload(AutomatDL, "Erreur: On a pas de NumOperation, ce que ne devrai pas arriver", MsgBoxStyle.OkOnly, Nothing)
                Return Nothing
            Else
                Row_Oper("NumOperation") = NumOper
            End If
            Row_Oper("MontantBrut") = 0
            Row_Oper("NonTaxable") = 0
            Row_Oper("MontantComiComp") = 0
            Row_Oper("TauxTaxe") = 0
            Row_Oper("MontantTaxe") = 0
            Row_Oper("TauxComiProd") = 0
            Row_Oper("MontantComiProd") = 0
            Row_Oper("SousCode") = "-" 'default jusqu'à saisit manuel ou vision télématique
            DebugMsgBox("Trouver sur quoi il faut mettre des honoraires par default", MsgBoxStyle.OkOnly, Nothing)
            ' i from 0 to 2 clears the columns Hon1 through Hon3.
            For i As Short = 0 To 2
                Row_Oper("Hon" & i + 1 & "Type") = 0
                Row_Oper("Hon" & i + 1 & "TauxTaxe") = 0
                Row_Oper("Hon" & i + 1 & "Montant") = 0
                Row_Oper("Hon" & i + 1 & "MontantTaxe") = 0
            Next
            Row_Oper("Honoraire") = 0
            Row_Oper("TauxComiUser") = 0
            Row_Oper("MontantComiUser") = 0
            Row_Oper("FDMontant") = 0
            Row_Oper("FDMontantTaxe") = 0
            Row_Oper("NSF") = 0
            Row_Oper("ConcilErreur") = 0
            Row_Oper("Concilier") = 0
            Row_Oper("FKFinancier") = dtPolice.Rows(0)("FKFinancier")
            ' Non-numeric values, DBNull included, are stored as -1 in both promoter columns.
            If IsNumeric(dtPolice.Rows(0)("FKPromoteurPolice1")) Then
                Row_Oper("FKPromoteurPolice1") = dtPolice.Rows(0)("FKPromoteurPolice1")
            Else
                Row_Oper("FKPromoteurPolice1") = -1
            End If
            If IsNumeric(dtPolice.Rows(0)("FKPromoteurPolice2")) Then
                Row_Oper("FKPromoteurPolice2") = dtPolice.Rows(0)("FKPromoteurPolice2")
            Else
                Row_Oper("FKPromoteurPolice2") = -1
            End If
            ' A row read back from the database is neither Added nor Detached, so only a row made
            ' by NewRow is appended here.
            If Row_Oper.RowState = DataRowState.Added Or Row_Oper.RowState = DataRowState.Detached Then
                tbOper.Rows.Add(Row_Oper)
            End If
        End If
        Return Row_Oper
    End Function

    ''' <summary>
    ''' When the file's firm has no profile with Code 'C', the subquery yields NULL and FKProfil
    ''' becomes NULL.
    ''' </summary>
    Private Sub UpdateFicheClient(FKFicheClient As Integer)
        ' Sets the client file to its own firm's profile whose Code is 'C'.
        mDeltek.G_DBConnection.ExecuteNonQueryDistant(
            "UPDATE FicheClient SET FKProfil = (SELECT PKProfil FROM Profils WHERE `Code`='C' AND Profils.FKCabinet=FicheClient.FKCabinet) WHERE PKFicheClient=" & FKFicheClient & ";")
    End Sub

    ''' <summary>
    ''' Update the stuff needed to be updated
    ''' </summary>
    ''' <param name="FKFicheClient"></param>
    ''' <param name="FKClient"></param>
    ''' <param name="trans"></param>
    ''' <param name="userDL"></param>
    ''' <param name="userOuvert"></param>
    Public Sub UpdateClientAdresse(FKFicheClient As Integer, FKClient As Integer, ByRef trans As cDownload,
                                   ByRef userDL As cEmployee, ByRef userOuvert As cEmployee)
        ' Updade the address of the client (assume that the value is all valid)
        Dim det_9BIS As cDownload.ld_9BIS = trans.Get_9BIS()
        'Updating Rue
        Dim Rue As String = (det_9BIS.ADLN1.ValueSans & det_9BIS.ADLN2.ValueSans).Trim()
        'Updating App
        Dim App As String = ""
        'Updating Ville
        Dim Ville As String = det_9BIS.CITY.ValueSans.Trim()
        'Updating CodePostal
        Dim CodePostal As String = det_9BIS.POSCD.ValueFormatterSans.Trim()
        'Updating Province
        Dim Province As String = det_9BIS.PROV.ValueSans
        ' Both PQ and QC become QUÉBEC, so either code compares equal to the stored name. Any
        ' other province is kept exactly as received, without trimming.
        If Province = "PQ" Or Province = "QC" Then
            Province = "QUÉBEC"
        End If

        ' Every client whose FKFicheClient matches is compared. Rue is ADLN1 and ADLN2 joined with
        ' no separator, and NomComplet serves only the log text.
        Dim dtClient As BelmeRen.cEvrorenDataTable = mDeltek.G_DBConnection.GetDataTableWithCommands(
            "SELECT PKClient,TRIM(CONCAT(IFNULL(Prenom,''), ' ',IFNULL(Nom,''))) AS NomComplet,Rue,App,Ville,CodePostal,Province FROM Clients WHERE FKFicheClient=" & FKFicheClient & ";",
            "PKClient", "Clients")

        Dim Modified As Boolean = False
        For Each r As DataRow In dtClient.Rows
            Dim log As String = String.Empty
            ' Fields are compared as strings, so a DBNull column equals an empty incoming value
            ' and is left unchanged. Because App is always empty, any stored App is cleared.
            ' Example: stored Rue '12 A' with incoming '15 B' appends 'Rue: 12 A -> 15 B'.
            If r("Rue").ToString() <> Rue Then
                Modified = True
                log &= "Rue: " & r("Rue").ToString() & " -> " & Rue & vbNewLine
                r("Rue") = Rue
            End If
            If r("App").ToString <> App Then
                Modified = True
                log &= "App: " & r("App").ToString() & " -> " & App & vbNewLine
                r("App") = App
            End If
            If r("Ville").ToString <> Ville Then
                Modified = True
                log &= "Ville: " & r("Ville").ToString() & " -> " & Ville & vbNewLine
                r("Ville") = Ville
            End If
            If r("CodePostal").ToString() <> CodePostal Then
                Modified = True
                log &= "CodePostal: " & r("CodePostal").ToString() & " -> " & CodePostal & vbNewLine
                r("CodePostal") = CodePostal
            End If
            If r("Province").ToString() <> Province Then
                Modified = True
                log &= "Province: " & r("Province").ToString() & " -> " & Province & vbNewLine
                r("Province") = Province
            End If

            ' A non-empty log means this client changed; clients with no differences get no log
            ' entry.
            If log <> String.Empty Then
                'add a log so we know we made the change
                log = "Client=" & r("NomComplet").ToString() & vbNewLine & " " & log
                ' The log entry is inserted at once for each client, while the client rows
                ' themselves are saved only after the loop.
                Dim values As New Dictionary(Of String, String)
                values.Add("FKUser", userDL.ID)
                values.Add("FKType", "69")
                values.Add("FKFiche", FKFicheClient)
                values.Add("FKPolice", "0")
                values.Add("Description", log)
                values.Add("TimeLog", Now.ToMysqlDateTimeString())
                mDeltek.G_DBConnection.Insert("LogUsers", values)
            End If
        Next

        ' One save covers all changed rows, and nothing is written when no field differed.
        If Modified Then
            mDeltek.G_DBConnection.UpdateDataTableWithCommand(dtClient, True)
        End If
    End Sub

End Module
End Namespace
