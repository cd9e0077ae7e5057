Imports BelmeRen
Imports System.Globalization

Namespace Download
Partial Public Module ModuleDownload

#Region "Private "


#Region "VerifierSiTransExiste"


    Private Function VerifierSiTransExiste(ByRef dtPolice As cEvrorenDataTable, ByRef trans As cDownload) As Int64
        ' Matches one exact combination of two sender addresses and purpose RII, and returns
        ' before any lookup. Returning True from an Int64 function yields -1, the same value used
        ' below for "no existing operation found".
        If trans.Get_1MHG.MSADD.Value.Trim.ToUpper = "IBM418UCCA" And trans.Get_1MHG.MSADD_1.Value.Trim.ToUpper = "IBM418ADA001" AndAlso trans.Get_2TRG.CBPUR.Value.Trim.ToUpper = "RII" Then
            'No, cette erreur d'ajout de trans vier d'Outlook
            Return True

        End If

        DebugMsgBox("Ajuster pour ne pas tenir compte des transactions renversé", MsgBoxStyle.OkOnly, Nothing)

        Dim PlusHon0 As Boolean = False

        Dim WhereCode As String
        Dim WhereEffDt As String
        Dim GetCodeSousCode As Date
        ' Picks which operation codes count as a duplicate, based on the transaction purpose.
        ' Select Case takes the first matching case, so a purpose is tested against PCH and the X
        ' ranges before the R range. A purpose outside every listed case leaves the code filter
        ' empty, so all codes allowed by the query's own list remain candidates.
        Select Case trans.Get_2TRG.CBPUR.ValueSans.ToUpper
            Case "NBS"
                WhereCode = " AND O.Code IN ('R','N','DEP') "
                PlusHon0 = True
            Case "PCH"
                WhereCode = " AND O.Code = 'A' "
            ' String ranges take three-letter purposes from XAA to XZZ, and IX-prefixed ones from
            ' IXAA to IXZZ. All of them are compared against cancellation operations (Code X).
            Case "XAA" To "XZZ",
                 "IXAA" To "IXZZ"
                WhereCode = " AND O.Code ='X' "
            ' Renewals go through the same code set as a new business (NBS). Both also set
            ' PlusHon0, which later drops candidates that a cancellation has offset.
            Case "RAA" To "RZZ" 'Renewer comme new
                WhereCode = " AND O.Code IN ('R','N','DEP') "
                PlusHon0 = True
            Case Else
                WhereCode = " "
        End Select

        ' Reversed operations are never candidates. The same condition also appears directly in
        ' the query, so it is applied twice.
        WhereCode &= " AND O.Renverse = 0 "

        WhereEffDt = " "
        GetCodeSousCode = DateNull
        GetCodeSousCode = trans.Get_5BPI.EFFDT.Value
        ' The effective date comes from the 5BPI segment by default. For PCH and for purposes
        ' starting with X or R, it comes from the 2TRG segment instead. AddOperDeCreationPol picks
        ' its DateEff the same way, so the date filter here lines up with the dates it stores.
        If trans.Get_2TRG.CBPUR.Value.ToUpper = "PCH" Or Mid(trans.Get_2TRG.CBPUR.Value.ToUpper, 1, 1) = "X" Or Mid(trans.Get_2TRG.CBPUR.Value.ToUpper, 1, 1) = "R" Then
            GetCodeSousCode = trans.Get_2TRG.EFFDT.Value
        End If

        ' Without an effective date, no date condition is added and only the amount is matched.
        If GetCodeSousCode <> DateNull Then WhereEffDt = " AND DateEff = '" & GetCodeSousCode.ToString("yyyy-MM-dd") & "' "

        'Tous saufs les oper renvsr
        Dim dt As cEvrorenDataTable

        ' The inner query groups the policy's non-reversed operations by operation number and
        ' reversal number. It keeps groups whose total gross amount equals the transaction premium
        ' and, when known, whose effective date matches. The left join sums all Code X operations
        ' of the same policy, using MIN(DateEff) as their date. Annule is TRUE when that sum is
        ' the exact negative of a candidate's total on the same date. Example: a 500 total and
        ' cancellations summing -500 on the same date set Annule. For NBS and R purposes that row
        ' is then removed entirely.
        dt = G_DBConnection.GetDataTable("SELECT O.*, IF(OV.MontantBrut IS NULL, FALSE, TRUE) AS Annule
FROM (SELECT O.NumOperation, O.Code, O.SousCode, CAST( MIN(DATE(O.DateOp)) AS DATE), CAST(MIN(DATE(O.DateEff)) AS DATE) AS DateEff, CAST(MIN(DATE(O.DatePeriode))AS DATE), SUM(O.MontantBrut) AS TotalBrut, O.FKDownload 
	FROM Operation AS O 
	WHERE O.Code IN ('N','A','R','X','DEP') AND O.FKClient = " & dtPolice(0).Item("FKFicheClient").ToString & "
	AND O.FkPolice = " & dtPolice(0).Item("PoliceNum").ToString & "
	" & WhereCode & "
	AND O.Renverse = 0 
	GROUP BY O.NumOperation ,O.RenversementNumOper
	HAVING TotalBrut = " & Convert.ToDecimal(trans.Get_5BPI.CPREM(0), CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture) & " " & WhereEffDt & " 
	) AS O
LEFT JOIN (SELECT SUM(MontantBrut) AS MontantBrut, MIN(DateEff) AS DateEff FROM Operation AS OV
	  WHERE OV.FKClient = " & dtPolice(0).Item("FKFicheClient").ToString & "
	  AND OV.FkPolice = " & dtPolice(0).Item("PoliceNum").ToString & "
	  AND OV.Code = 'X') AS OV
  ON O.DateEff = OV.DateEff
  AND O.TotalBrut = (OV.MontantBrut * -1)
" & IIf(PlusHon0 = True, "WHERE OV.MontantBrut IS NULL", "") & ";", False)


        ' At least one grouped operation matches the amount and filters, so the transaction is
        ' treated as already recorded unless the COVID19 check below rejects it.
        If dt.Rows.Count >= 1 Then
            'Alerte pour les COVID19
            If trans.Get_2TRG.CBPUR.ValueSans.ToUpper = "PCH" AndAlso (trans.Get_1MHG.MSADD.Value.Trim.ToUpper = "418UNIQUEUNIQUE" Or trans.Get_1MHG.MSADD.Value.Trim.ToUpper = "IBM418UNIQUEUNIQUE") Then
                Dim tmpCSIO = trans.GetDataCSIO.ToString
                ' Needs at least 20 characters from the start of the uppercase COVID19 marker. The
                ' 10 characters read next start 10 positions after the marker. Example: a marker
                ' at index 100 gives characters 110 to 119, which must parse as a date.
                If tmpCSIO.Contains("COVID19") AndAlso tmpCSIO.Length >= tmpCSIO.IndexOf("COVID19") + 20 Then
                    Dim strDateCovid = tmpCSIO.Substring((tmpCSIO.IndexOf("COVID19") + 10), 10)
                    Dim blnCovidDetected = False
                    If IsDate(strDateCovid) Then
                        For Each dtr As DataRow In dt.Rows
                            ' For each candidate operation, reads the same 10-character slice from
                            ' the stored content of the download that created it, located after
                            ' 'Covid', and compares it to the incoming date.
                            If strDateCovid = G_DBConnection.GetDataScalar("SELECT  
	-- DATE(SUBSTR(Contenue,INSTR(Contenue,'Covid')+10,10)) AS CovidDate, 
	SUBSTR(Contenue,INSTR(Contenue,'Covid')+10,10) AS Covid 
FROM Downloads AS D 
WHERE AddrOrigin LIKE '%418UNIQUEUNIQUE%' AND  
	`DateReception` >='2020-04-01' AND  
	Contenue LIKE '%Covid%'	AND  
	D.PKDownload='" & dtr.Item("FKDownload").ToString & "'") Then
                                blnCovidDetected = True
                            End If
                        Next
                        'Alerte pour les COVID19
                        If Not blnCovidDetected Then
                            ' No earlier download carries the same COVID19 date, so the matches
                            ' are ignored and the transaction is handled as new.
                            Return -1
                        End If
                    End If
                End If
            End If
            ' Returns the operation number of the first row the query gives back.
            Return dt.Rows(0).Item("NumOperation")
        End If

        Return -1

    End Function

#End Region

#Region "GetHon"
    ''' <summary>
    ''' Returns the default fee rows for the policy's cabinet and branch. The code and sub-code used
    ''' to filter them depend on the transaction purpose and on the client's fee setting.
    ''' </summary>
    Private Function GetHon(ByRef dtPolice As cEvrorenDataTable, ByRef trans As cDownload, ByRef dtClient As cEvrorenDataTable) As DataTable

        Dim FKCode As String
        Dim FKSousCode As String

        Dim _FKCabinet = CInt(dtPolice.Rows(0).Item("FKCabinet"))
        Dim _FKSuccursale = CInt(dtPolice.Rows(0).Item("FKSuccursales"))

        Select Case trans.Get_2TRG.CBPUR.ValueSans.ToUpper
            Case "NBS"
                FKCode = g_Config.Codes.NewPolice(0)
                FKSousCode = g_Config.Codes.NewPolice(1)
            Case "XAA" To "XZZ"
                FKCode = g_Config.Codes.Raison_Annul(0)
                FKSousCode = g_Config.Codes.Raison_Annul(1)
            Case "PCH"
                FKCode = g_Config.Codes.Avenant(0)
                FKSousCode = g_Config.Codes.Avenant(1)

            ' These three purposes are tested before the RAA-RZZ range, which also contains them.
            ' Only they get the status override below, so a policy still at proposal, quote or new
            ' status is billed as a new policy.
            Case "REW", "REI", "RII"
                FKCode = g_Config.Codes.Renew(0)
                FKSousCode = g_Config.Codes.Renew(1)
                Select Case dtPolice.Rows(0).Item("FKStatusPolice")
                    Case g_Config.PoliceStatus.NewProp, g_Config.PoliceStatus.NewQuote, g_Config.PoliceStatus.NewPolice
                        FKCode = g_Config.Codes.NewPolice(0)
                        FKSousCode = g_Config.Codes.NewPolice(1)
                End Select

            Case "RAA" To "RZZ"
                'Renewer comme new
                FKCode = g_Config.Codes.Renew(0)
                FKSousCode = g_Config.Codes.Renew(1)
            ' IXAA-IXZZ purposes are not in the X range here, so they fall to this branch and use
            ' the new-policy codes.
            Case Else
                FKCode = g_Config.Codes.NewPolice(0)
                FKSousCode = g_Config.Codes.NewPolice(1)
        End Select

        ' For a client whose HonProf is not "Y", the codes become "-1". The query then keeps only
        ' rows whose Code and SousCode are NULL or literally "-1".
        If dtClient.Rows(0).Item("HonProf").ToString <> "Y" Then
            FKCode = "-1"
            FKSousCode = "-1"
        End If

        Return G_DBConnection.GetDataTable("SELECT * FROM HonoraireDefaultValues HDV INNER JOIN Honoraires H ON H.PKHon = HDV.FKHon WHERE FKCabinet = " & _FKCabinet & " AND FKSuccursale = " & _FKSuccursale & " AND (CODE = '" & FKCode & "' OR CODE IS NULL) AND (SousCode = '" & FKSousCode & "' OR SousCode IS NULL) AND ChargerDefault <> 0 Order by FKType", False)
    End Function

#End Region


#End Region

    ''' <summary>
    ''' Builds and saves one operation row for a downloaded transaction. It returns False before
    ''' saving if no operation number is produced or no download reason is found.
    ''' </summary>
    Public Function AddOperDeCreationPol(ByRef dtPolice As cEvrorenDataTable, ByRef trans As cDownload, ByRef userDL As cEmployee, ByVal AutomatDL As Boolean, ByRef userOuvert As cEmployee, ByVal OperDeplacer As Boolean) As Boolean
        ' A result of 0 is what Nothing means for a Long. That is the only value treated as a
        ' failure here.
        Dim NumOper = CLng(G_DBConnection.GetDataScalar("CALL CreerNewOper();"))
        If NumOper = Nothing Then
            MsgBoxDownload(AutomatDL, "Erreur: On a pas de NumOperation, ce que ne devrai pas arriver", MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If
        Dim TransInfo As cDownload.ld_5BPI = trans.Get_5BPI

        Dim dt As cEvrorenDataTable
        Dim dr As DataRow

        ' Relies on a row with the new number already existing, because Rows(0) is read without
        ' checking the count.
        dt = G_DBConnection.GetDataTableWithCommands("SELECT * FROM Operation WHERE NumOperation=" & NumOper & ";", "PkOperation", "Operation")
        dr = dt.Rows(0)

        dr("FKSuccursale") = dtPolice.Rows(0).Item("FKSuccursales")
        dr("FKCabinet") = dtPolice.Rows(0).Item("FKCabinet")
        dr("FKClient") = dtPolice.Rows(0).Item("FkFicheClient")
        dr("FKClasse") = dtPolice.Rows(0).Item("FKClasse")
        dr("FKGenre") = dtPolice.Rows(0).Item("FKGenre")
        dr("FKCie") = dtPolice.Rows(0).Item("FKCie")
        dr("FkPolice") = dtPolice.Rows(0).Item("PoliceNum")
        dr("FKModule") = dtPolice.Rows(0).Item("FKModule")
        dr("TypePol") = IIf(dtPolice.Rows(0).Item("FKMode") = g_Config.Mode.Agence, g_CodeAgence, g_CodeDirect)
        dr("NoIARD") = dtPolice.Rows(0).Item("NoPolice")

        dr("DateEff") = dr("DateOp")            'new - La date d'ajout est défini dans ajouter operation
        dr("DateEff") = trans.Get_5BPI.EFFDT.Value

        If trans.Get_2TRG.CBPUR.Value.ToUpper = "PCH" Or Mid(trans.Get_2TRG.CBPUR.Value.ToUpper, 1, 1) = "X" Or Mid(trans.Get_2TRG.CBPUR.Value.ToUpper, 1, 1) = "R" Then
            dr("DateEff") = trans.Get_2TRG.EFFDT.Value
        End If

        ' DatePeriode takes the later of the two dates. An operation entered after its effective
        ' date is filed under its entry date.
        If dr("DateOp") > dr("DateEff") Then
            dr("DatePeriode") = dr("DateOp")
        Else
            dr("DatePeriode") = dr("DateEff")
        End If

        dr("PkProducteur") = dtPolice.Rows(0).Item("FKEmployer")

        ' TauxTaxe is zeroed below and then set again from the policy. The policy's rate is the
        ' value that gets saved.
        dr("TauxTaxe") = dtPolice.Rows(0).Item("TaxeTaux")
        dr("DateComHistCreer") = "1900-01-01"
        dr("PKUser") = userDL.ID


        dr("NumOperation") = NumOper

        dr("MontantBrut") = 0
        dr("NonTaxable") = 0
        dr("MontantComiComp") = 0
        dr("TauxTaxe") = 0
        dr("MontantTaxe") = 0
        dr("TauxComiProd") = 0
        dr("MontantComiProd") = 0

        dr("SousCode") = "-"

        Dim NumHonoraire As Int16
        ' Clears the three fee slots (Hon1 to Hon3) and their type, tax rate and amount columns.
        For NumHonoraire = 0 To 2
            dr("Hon" & (NumHonoraire + 1) & "Type") = 0
            dr("Hon" & (NumHonoraire + 1) & "TauxTaxe") = 0
            dr("Hon" & (NumHonoraire + 1) & "Montant") = 0
        Next

        dr("Honoraire") = 0
        dr("TauxComiUser") = 0
        dr("MontantComiUser") = 0
        dr("NonTaxable") = 0
        dr("TauxComiComp") = 0
        dr("TauxTaxe") = dtPolice.Rows(0).Item("TaxeTaux")
        dr("TauxComiProd") = 0
        dr("MontantComiProd") = 0

        dr("FkDownload") = trans.PkDownload
        ' A normal download operation gets Code D. A moved operation gets DEP/P.
        If OperDeplacer = False Then
            dr("Code") = "D"
            dr("SousCode") = "-"
        Else
            'Selon le nouveau code de Créer l'oper de déplacement dans la classe cOper
            dr("Code") = "DEP"
            dr("SousCode") = "P"

            ' Keeps the earliest of the stored date and the transaction's effective date. The
            ' result is written only to the caller's dtPolice row, which this method does not
            ' save.
            If Not IsDate(dtPolice.Rows(0).Item("DateFinTauxNouvelle")) Then
                dtPolice.Rows(0).Item("DateFinTauxNouvelle") = trans.Get_5BPI.EFFDT.Value
            Else
                If dtPolice.Rows(0).Item("DateFinTauxNouvelle") > trans.Get_5BPI.EFFDT.Value Then
                    dtPolice.Rows(0).Item("DateFinTauxNouvelle") = trans.Get_5BPI.EFFDT.Value
                End If
            End If
        End If
        dr("FKCodeSousCode") = G_DBConnection.GetDataScalar("SELECT PKCodeSousCode FROM LstCodeSousCodes WHERE `Code`='" & dr("Code") & "' AND SousCode='" & dr("SousCode") & "';", -1)

        DebugMsgBox("Ajouter comme raison d'oper, Download", MsgBoxStyle.OkOnly, Nothing)
        Dim dtRaisonDef As cEvrorenDataTable
        ' Looks for a reason whose sub-code equals the transaction purpose. If none exists, it
        ' falls back to the generic '-' row. The description column is chosen by appending the
        ' user's current language code to "Desc".
        dtRaisonDef = G_DBConnection.GetDataTable("SELECT * FROM OperRaisons WHERE Code='D' AND SousCode='" & trans.Get_2TRG.CBPUR.Value.ToUpper.MySQLEscape & "';", False)
        If dtRaisonDef.Rows.Count > 0 Then
            dr("RaisonCode") = dtRaisonDef.Rows(0).Item("PKOperRaison")
            dr("RaisonDesc") = dtRaisonDef.Rows(0).Item("Desc" & userOuvert.CodeLangueCourrante)
        Else
            Dim dtRaisonDef2 As cEvrorenDataTable
            dtRaisonDef2 = G_DBConnection.GetDataTable("SELECT * FROM OperRaisons WHERE Code='D' AND SousCode='-';", False)
            If dtRaisonDef2.Rows.Count > 0 Then
                dr("RaisonCode") = dtRaisonDef2.Rows(0).Item("PKOperRaison")
                dr("RaisonDesc") = dtRaisonDef2.Rows(0).Item("Desc" & userOuvert.CodeLangueCourrante)
            Else
                MsgBoxDownload(AutomatDL, "Erreur, Raison oper download non trouvé", MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
            dtRaisonDef2.Dispose()
            dtRaisonDef2 = Nothing
        End If
        dtRaisonDef.Dispose()
        dtRaisonDef = Nothing


        ' Only the new operation row in dt is written back to the database.
        G_DBConnection.UpdateDataTableWithCommand(dt, True)

        Return True

    End Function

    ''' <summary>
    ''' Stores the message on the transaction. It also shows the message only when AfficherMsg is
    ''' set, letting MsgBoxDownload take the automatic mode into account.
    ''' </summary>
    Private Sub AjouterUnWarming(ByVal Msg As String, ByRef trans As cDownload, ByVal AfficherMsg As Boolean, ByVal AutomatDL As Boolean)
        trans.AjoutWarning = Msg

        If AfficherMsg = True Then MsgBoxDownload(AutomatDL, Msg, MsgBoxStyle.OkOnly, Nothing)
    End Sub

    ''' <summary>
    ''' Looks for an existing client in the given file, then creates one through CreerClient if none
    ''' is found, and returns the client key.
    ''' </summary>
    Public Function TrouverCreerClient(ByVal NumFiche As Long, ByRef trans As cDownload, ByRef userOuvert As cEmployee) As Long
        Dim dt As DataTable
        Dim InfoAssure As cDownload.ld_5BIS = trans.Get_5BIS
        Dim PKClient As Long
        Dim Nom As String = InfoAssure.INAME.Nom.Trim.ToUpper
        Dim Prenom As String = InfoAssure.INAME.Prenom.Trim.ToUpper

        ' First pass: the stored names are the LIKE subject and the incoming names are the
        ' pattern. First and last name are also tried swapped, so a reversed entry still matches.
        dt = G_DBConnection.GetDataTable("SELECT FKFicheClient,PKClient,Nom,Prenom FROM Clients WHERE ((TRIM(UPPER(Nom)) LIKE '" & Nom.MySQLEscape & "' AND TRIM(UPPER(Prenom)) LIKE '" & Prenom.MySQLEscape & "') OR (TRIM(UPPER(Nom)) LIKE '" & Prenom.MySQLEscape & "' AND TRIM(UPPER(Prenom)) LIKE '" & Nom.MySQLEscape & "')) AND FKFicheClient = " & NumFiche & ";", False)
        If dt.Rows.Count = 0 Then
            ' Second pass swaps the LIKE roles. The incoming names become the subject and the
            ' stored columns act as patterns.
            dt = G_DBConnection.GetDataTable("SELECT FKFicheClient,PKClient,Nom,Prenom FROM Clients WHERE ((TRIM(UPPER('" & Nom.MySQLEscape & "')) LIKE Nom AND TRIM(UPPER('" & Prenom.MySQLEscape & "')) LIKE Prenom) OR (TRIM(UPPER('" & Prenom.MySQLEscape & "')) LIKE Nom AND TRIM(UPPER('" & Nom.MySQLEscape & "')) LIKE Prenom)) AND FKFicheClient = " & NumFiche & ";", False)
        End If

        If dt.Rows.Count > 0 Then
            ' With several matches, the first row's PKClient is used.
            PKClient = CLng(dt.Rows(0).Item("PKClient"))
        Else
            PKClient = CreerClient(NumFiche, trans, userOuvert)
        End If

        Return PKClient
    End Function

End Module
End Namespace
