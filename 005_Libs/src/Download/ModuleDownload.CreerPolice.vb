' Creates or updates a policy row from one downloaded transaction, and picks the genre that sets
' its default tax rate. CreerPolice first checks that the company allows the billing mode (agency
' "A" or direct). It then resolves the class, commission rate and CSIO genre code from the line of
' business, asks getGenre for the matching Genres row, and settles the tax rate. Next it derives
' status, premiums and dates, fills the first row of dtPolice (inserting it when the table is
' empty), and finishes by calling AddOperDeCreationPol. Any failed step returns False, leaving the
' policy operation uncreated.
Imports Libs.EDI
Imports Evroren
Imports BelmeRen
Imports MySql.Data.MySqlClient

Namespace Download
Partial Public Module ModuleDownload

#Region "Creation Police"

    ''' <summary>
    ''' dtPolice may be replaced by a freshly loaded table when empty; on success it holds the
    ''' filled row passed on to AddOperDeCreationPol. Returns False when billing is refused, no
    ''' genre exists, the tax prompt is cancelled, the billing mode mismatches, or the operation
    ''' fails.
    ''' </summary>
    Public Function CreerPolice(ByRef dtPolice As cEvrorenDataTable, ByRef InfoCie As DataRow, ByRef trans As cDownload, ByRef dtClient As cEvrorenDataTable, AutomatDL As Boolean, ByRef userDL As cEmployee, ByRef userOuvert As cEmployee, GoCreation As Boolean) As Boolean

        Dim DefinirPrime As Boolean
        Dim currPolice As DataRow
        Dim classe As String = "", genreCSIO As String = ""
        ' Both segments are fetched once and reused; the later code still calls trans.Get_5BPI()
        ' directly in a few places.
        Dim trs_5BPI As cDownload.ld_5BPI = trans.Get_5BPI()
        Dim trs_2TRG As cDownload.ld_2TRG = trans.Get_2TRG()
        Dim drGenre As DataRow = Nothing
        Dim strRes As String
        Dim ResClient As DataRow

        DebugMsgBox("changer les variables : OptionFactureDirect , OptionFactureAgence,chkPolTaxe_checked", MsgBoxStyle.OkOnly, Nothing)

        Dim OptionFactureAgence As Boolean
        Dim OptionFactureDirect As Boolean
        Dim ChkPolTaxe_Checked As Boolean = True

        ' The company flags are read as numbers: 0 means not allowed, anything else means allowed.
        OptionFactureAgence = InfoCie("FactureAgence")
        OptionFactureDirect = InfoCie("FactureDirect")

        'To valide the security of the checkbox.
        If InfoCie("FactureAgence") = 0 Then OptionFactureAgence = False Else OptionFactureAgence = True
        If InfoCie("FactureDirect") = 0 Then OptionFactureDirect = False Else OptionFactureDirect = True


        ' When GoCreation is set, both billing modes are forced on, so the security checks below
        ' never refuse.
        If GoCreation Then
            ' Only do the download process
            OptionFactureDirect = True
            OptionFactureAgence = True
        End If

        ' Security process
        If OptionFactureDirect = False And trs_5BPI.BLMCD.Value.Trim.ToUpper <> "A" Then
            trans.AjoutWarning = "Facturation Direct non autorisée"
            Return False
        End If
        If OptionFactureAgence = False And trs_5BPI.BLMCD.Value.Trim.ToUpper = "A" Then
            trans.AjoutWarning = "Facturation Agence non autorisée"
            Return False
        End If


        Dim StatusPolice As String
        Dim ModeCreationPolice As String
        Dim TauxTaxe As Double
        Dim TauxComm, Prime, PrimeReturn As Double
        Dim PrimeAnnuel As Double
        Dim FinTerme As Long
        Dim BODCT_Trouve, BODCT_Lst, BODCT_Auto As String
        Dim tr_6SAV As cDownload.ld_6SAV
        Dim TauxInscrit As Double
        Dim Rows As Long
        Dim premièreSection As BelmeRen.e_PolicePlusDunAn
        Dim secondeSection As BelmeRen.e_PolicePlusDunAn
        Dim genreDaprèsLOBRC As String = trs_2TRG.LOBRC.ValueAPC

        ' LOBRC picks the branch: "A" uses the auto rate and vehicle codes, "P" the habitation
        ' rate and HRU01, "C" the commercial rate. Any other value leaves classe and genreCSIO
        ' empty and TauxComm at 0.
        If genreDaprèsLOBRC = "A" Then
            MsgBoxDownload(AutomatDL, "on ne peut pas prendre l'info de infoCie, il faut aller chercher dans CieDetailTauxcommission", MsgBoxStyle.OkOnly, Nothing)
            TauxComm = InfoCie("TauxAuto")
            genreCSIO = "-1"
            With trans.Get_6SAVs()
                If .Count > 0 Then
                    ' When the first vehicle has no BODCT, it is recovered from earlier stored
                    ' downloads of the same policy number: the two characters just before the VIN
                    ' inside Contenue, ignoring results that are blank once '?' is removed. If
                    ' "AB" precedes the VIN, "AB" is written back into the vehicle record.
                    If Not .Item(0).BODCT.AvecData Then
                        BODCT_Auto = MySqlHelper.EscapeString(.Item(0).VIN.ValueSans.Trim.ToUpper)
                        BODCT_Lst = MySqlHelper.EscapeString(trans.Get_5BPI().POLNO.ValueSans.Trim.ToUpper)
                        BODCT_Trouve = G_DBConnection.GetDataScalar("SELECT SUBSTRING(Contenue,INSTR(Contenue,'" + BODCT_Auto + "')-2,2) FROM Downloads WHERE NoPolice = '" + BODCT_Lst + "' AND INSTR(Contenue,'" + BODCT_Auto + "')>0 AND TRIM(REPLACE(SUBSTRING(Contenue,INSTR(Contenue,'" + BODCT_Auto + "')-2,2),'?','')) <> '';", "")
                        If BODCT_Trouve <> "" Then
                            .Item(0).BODCT.Value = BODCT_Trouve
                        End If
                    End If
                    If .Item(0).BODCT.AvecData Then
                        genreCSIO = .Item(0).BODCT.Value
                    End If
                End If
            End With
            ' The single code found above is replaced by "-1" plus every vehicle's BODCT, e.g.
            ' "-1;AB;CD", which getGenre matches against CodeCSIO lists.
            genreCSIO = "-1"
            For Each tr_6SAV In trans.Get_6SAVs()
                genreCSIO += (";" + tr_6SAV.BODCT.ValueSans.ToUpper)
            Next
            classe = g_Config.Classe.Auto
        ElseIf genreDaprèsLOBRC = "P" Then
            TauxComm = InfoCie("TauxHabit")
            genreCSIO = "-1"
            With trans.Get_6HRUs()
                If .Count > 0 Then
                    If .Item(0).HRU01.AvecData Then
                        genreCSIO = .Item(0).HRU01.Value
                    End If
                End If
            End With
            classe = g_Config.Classe.Habitation

        ElseIf genreDaprèsLOBRC = "C" Then
            genreCSIO = "-1"
            TauxComm = InfoCie("TauxCom")
            classe = g_Config.Classe.Commercial
        End If

        ' The genre row supplies the default tax rate and PKGenre; the same row briefly serves as
        ' currPolice only to read TauxTaxe.
        drGenre = getGenre(trs_2TRG.LOBRC.ValueAPC, genreCSIO, dtClient, AutomatDL)
        If drGenre Is Nothing Then
            Return False
        End If
        currPolice = drGenre
        TauxTaxe = currPolice("TauxTaxe")
        ' Tax is zeroed, in order, for a non-taxable company, a client with TPA "N", or BLMCD "D".
        ' Otherwise an automatic download keeps the genre's rate, and a manual one asks the user.
        If InfoCie("EstTaxable") = False Then
            TauxTaxe = 0
        ElseIf dtClient.Rows(0)("TPA") = "N" Then
            TauxTaxe = 0
        ElseIf trans.Get_5BPI().BLMCD.ValueAD.Trim.ToUpper = "D" Then
            TauxTaxe = 0
        ElseIf AutomatDL Then
            TauxTaxe = currPolice("TauxTaxe")
        ElseIf ChkPolTaxe_Checked Then
            TauxInscrit = -1
            ' The prompt repeats until a non-negative number is accepted. An empty answer aborts
            ' the whole creation, non-numeric input asks again, and a value differing from the
            ' genre rate needs a Yes confirmation; answering No asks again.
            While TauxInscrit < 0
                strRes = InputBox("Veuillez incrire le taux de la taxe pour cette police." + vbTab + vbCr + "Client: " + trans.Get_5BIS().INAME.NomComplet.Trim() + vbTab + vbCr + "Police: " + trs_5BPI.POLNO.Value.Trim() + " (" & trs_5BPI.POLNO.Value.Trim() & ")", "Evroren", TauxTaxe)
                If strRes = "" Then
                    Return False
                End If
                If Not Double.TryParse(strRes, TauxInscrit) Then
                    TauxInscrit = -1
                ElseIf TauxInscrit <> TauxTaxe Then
                    If MsgBoxDownload(AutomatDL, "Continuer avec le taux de taxe de " & TauxInscrit & "?", vbYesNo, "Evroren") = vbNo Then
                        TauxInscrit = -1
                    End If
                End If
            End While
            TauxTaxe = TauxInscrit
        Else
            TauxTaxe = currPolice("TauxTaxe")
        End If

        ' Only the last 5CHG entry counts, and only a positive COMRT_1 replaces the company rate.
        With trans.Get_5CHGs(False)
            'Si la commission se trouve dans 5COMP/5CHG la prendre
            If .Count > 0 Then
                If .Item(.Count - 1).COMRT_1.AvecData Then
                    If .Item(.Count - 1).COMRT_1.Value > 0 Then TauxComm = .Item(.Count - 1).COMRT_1.Value
                End If
            End If
        End With

        Dim ModePOL As String = trs_5BPI.BLMCD.Value.Trim.ToUpper

        ' CBPUR maps to status: NBS, PCH and SYN give a new policy, XLN a cancellation, any other
        ' code a renewal.
        If trs_2TRG.CBPUR.Value.ToUpper = "NBS" Then
            StatusPolice = g_Config.PoliceStatus.NewPolice
        ElseIf trs_2TRG.CBPUR.Value.ToUpper = "XLN" Then
            StatusPolice = g_Config.PoliceStatus.Annul
        ElseIf trs_2TRG.CBPUR.Value.ToUpper = "PCH" Then
            StatusPolice = g_Config.PoliceStatus.NewPolice
        ElseIf trs_2TRG.CBPUR.Value.ToUpper = "SYN" Then
            StatusPolice = g_Config.PoliceStatus.NewPolice
        Else
            StatusPolice = g_Config.PoliceStatus.Renew
        End If

        ModeCreationPolice = IIf(ModePOL = "A", g_Config.Mode.Agence, g_Config.Mode.Direct)

        If trs_5BPI.FPREM.AvecData Then
            Prime = trs_5BPI.FPREM.Value
        Else
            Prime = 0
        End If
        If trs_5BPI.NTAMT.AvecData Then
            PrimeReturn = trs_5BPI.NTAMT.Value
        Else
            PrimeReturn = 0
        End If
        ' With no FPREM, a PCH or any code starting with X or R falls back to CPREM, so changes
        ' and cancellations still carry an amount.
        If Prime = 0 Then
            If trs_2TRG.CBPUR.Value.ToUpper = "PCH" Or trs_2TRG.CBPUR.Value.Substring(0, 1).ToString().ToUpper() = "X" Or trs_2TRG.CBPUR.Value.Substring(0, 1).ToUpper() = "R" Then
                If trs_5BPI.CPREM.AvecData Then
                    Prime = trs_5BPI.CPREM.Value
                Else
                    Prime = 0
                End If
            End If
        End If

        ' DateDiff counts month boundaries crossed. A 24‑month term with Prime 1200 gives
        ' PrimeAnnuel 1200*12/24 = 600; terms of 12 months or less keep the full premium.
        FinTerme = DateDiff(DateInterval.Month, trs_5BPI.EFFDT.Value, trs_5BPI.EXPDT.Value)
        If FinTerme > 12 Then
            PrimeAnnuel = Math.Round(Prime * 12 / FinTerme, 2)
        Else
            PrimeAnnuel = Prime
        End If

        ' With no existing policy, a row is inserted with -1 placeholders for cabinet and branch,
        ' then reloaded by its new key. Those placeholders are overwritten from the client row
        ' just after.
        If dtPolice.Rows.Count = 0 Then
            Rows = BelmeRen.mEvroren.G_DBConnection.GetDataScalar("INSERT INTO Polices (FKCabinet,FKSuccursales,FKFicheClient) VALUES (-1,-1," & dtClient.Rows(0)("PKFicheClient") & "); SELECT LAST_INSERT_ID();")
            dtPolice = mEvroren.G_DBConnection.GetDataTableWithCommands("SELECT * FROM Polices WHERE FKFicheClient=" & dtClient.Rows(0)("PKFicheClient") & " AND PKPolice=" & Rows & ";", "PKPolice", "Polices")
            currPolice = dtPolice.Rows(0)
            currPolice("FKCabinet") = dtClient.Rows(0)("FKCabinet")
            currPolice("FKSuccursales") = dtClient.Rows(0)("FKSucc")
            currPolice("FKStatusPolice") = StatusPolice
            currPolice("FKFicheClient") = dtClient.Rows(0)("PKFicheClient")
            currPolice("FKClasse") = classe
            currPolice("FKGenre") = drGenre("PKGenre")
            currPolice("FKModule") = dtClient.Rows(0)("FKModule")
            currPolice("FKClient") = dtClient.Rows(0)("FKClient")
            currPolice("FKAssure") = dtClient.Rows(0)("FKAssure")
            currPolice("FKAssure") = TrouverCreerClient(CLng(dtClient.Rows(0)("PKFicheClient")), trans, userOuvert)
            currPolice("FKEmployer") = dtClient.Rows(0)("FKEmploye")
            currPolice("FKCie") = InfoCie("PKCieDetail")
            currPolice("DateEffective") = trs_5BPI.EFFDT.Value
            currPolice("DateEcheance") = trs_5BPI.EXPDT.Value
            currPolice("DateCreation") = EvrorenCDate(G_DBConnection.GetDataScalar("Select Now()"))
            currPolice("FKMode") = ModeCreationPolice

            ' The cabinet setting decides whether the new-rate end date is one year after the
            ' effective date or the expiry date.
            premièreSection = G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
            If premièreSection = BelmeRen.e_PolicePlusDunAn.NouvelPolDateLaMemePLusUnAn Then
                currPolice("DateFinTauxNouvelle") = trs_5BPI.EFFDT.Value.AddYears(1)
            Else
                currPolice("DateFinTauxNouvelle") = trs_5BPI.EXPDT.Value
            End If
            ' For this specific MSADD value, a new business (NBS) with contract number 20000 or
            ' more ends the new rate on the effective date.
            If trans.Get_1MHG().MSADD.Value.Trim.ToUpper = "418UNIQUEUNIQUE" Or trans.Get_1MHG().MSADD.Value.Trim.ToUpper = "418UNIQUEUNIQUE" Then
                If trs_2TRG.CBPUR.Value.Trim.ToUpper = "NBS" Then
                    If EvrorenCInt(trans.Get_1MHG().CNTNO.Value.Trim, 0) >= 20000 Then
                        currPolice("DateFinTauxNouvelle") = trs_5BPI.EFFDT.Value
                    End If
                End If
            End If
        Else
            '== La police existe déjà ==
            currPolice = dtPolice.Rows(0)
        End If

        '1.2 Determiner le mode de facturation 
        If IIf(trs_5BPI.BLMCD.Value.Trim.ToUpper = "A", g_Config.Mode.Agence, g_Config.Mode.Direct) <> currPolice("FKMode").ToString.ToUpper Then
            MsgBoxDownload(AutomatDL, "Erreur, impossible de faire le download sur la ligne sélectionné, erreur de type de police (agence, direct)", MsgBoxStyle.Exclamation, "Evroren")
            Return False
        End If

        currPolice("Montant") = Prime
        ' Tax applies only to the taxable part. With Prime 1000, PrimeReturn 200 and TauxTaxe 9,
        ' Taxe is 800*9/100 = 72.
        currPolice("Taxe") = ((Prime - PrimeReturn) * TauxTaxe) / 100
        currPolice("NonTaxable") = PrimeReturn
        currPolice("PrimeAnnuel") = PrimeAnnuel
        currPolice("Solde") = 0
        currPolice("TaxeTaux") = TauxTaxe
        currPolice("Honoraire") = 0

        DebugMsgBox("charger les bons honoraires", MsgBoxStyle.OkOnly, Nothing)
        If dtClient.Rows(0)("HonProf") = "N" Then
            currPolice("Honoraire") = 0
        Else
            DebugMsgBox("calculer la somme des honoraires.", MsgBoxStyle.OkOnly, Nothing)
        End If

        ' Honoraire is 0 on every path here, so PrimeTotal is premium plus tax.
        currPolice("PrimeTotal") = currPolice("Montant") + currPolice("Taxe") + currPolice("Honoraire")
        currPolice("CommissionPourcent") = TauxComm
        ' Commission is taken on the full premium: 1000 at 15% gives 150.
        currPolice("CommissionMontant") = Prime * TauxComm / 100
        currPolice("Notes") = ""
        currPolice("Groupe") = 0
        currPolice("NoPolice") = trs_5BPI.POLNO.Value.Trim
        currPolice("SoldeTax") = 0
        currPolice("SoldeHon") = 0
        currPolice("SoldeHon1") = 0
        currPolice("SoldeHon2") = 0
        currPolice("SoldePrime") = 0
        currPolice("SoldeNonTax") = 0

        currPolice("FKFinancier") = 0

        ' For NBS, XLN and REW, dates and policy number are rewritten from the transaction, which
        ' matters when an existing row was reused.
        If trs_2TRG.CBPUR.Value.ToUpper = "NBS" Or trs_2TRG.CBPUR.Value.ToUpper = "XLN" Or trs_2TRG.CBPUR.Value.ToUpper = "REW" Then
            currPolice("DateEffective") = trs_5BPI.EFFDT.Value
            currPolice("DateEcheance") = trs_5BPI.EXPDT.Value
            currPolice("NoPolice") = trs_5BPI.POLNO.Value.Trim
        End If

        ' The new-rate end date is recomputed for new business, or for any policy where it is
        ' still empty, using the same cabinet rule as at creation.
        If trs_2TRG.CBPUR.Value.ToUpper = "NBS" Or IsNullOrEmpty(currPolice("DateFinTauxNouvelle")) Then
            secondeSection = G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")
            If secondeSection = BelmeRen.e_PolicePlusDunAn.NouvelPolDateLaMemePLusUnAn Then
                currPolice("DateFinTauxNouvelle") = trs_5BPI.EFFDT.Value.AddYears(1)
            Else
                currPolice("DateFinTauxNouvelle") = trs_5BPI.EXPDT.Value
            End If
        End If

        ' A new business whose client already has a DEP operation on this policy ends the new rate
        ' on the effective date; a non-zero count is read as True.
        If (trs_2TRG.CBPUR.Value.ToUpper = "NBS") = True AndAlso
           G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Operation WHERE FKClient=" & dtPolice.Rows(0)("FKFicheClient") & " AND FKPolice=" & dtPolice.Rows(0)("PoliceNum") & " AND `Code`='DEP';", 0) Then

            'Condition de la sélection de police
            currPolice("DateFinTauxNouvelle") = trs_5BPI.EFFDT.Value
        End If
        'Cas qui va overrider les données de la premiere condition
        If trans.Get_1MHG().MSADD.Value.Trim.ToUpper = "418UNIQUEUNIQUE" Or trans.Get_1MHG().MSADD.Value.Trim.ToUpper = "418UNIQUEUNIQUE" Then
            ' Placed last so that this MSADD/contract-number case wins over both rules above.
            If trs_2TRG.CBPUR.Value.Trim.ToUpper = "NBS" Then
                If EvrorenCInt(trans.Get_1MHG().CNTNO.Value.Trim, 0) >= 20000 Then
                    currPolice("DateFinTauxNouvelle") = trs_5BPI.EFFDT.Value
                End If
            End If
        End If


        ' Receives the filled dtPolice rather than currPolice; its failure is the last way this
        ' function can return False.
        If AddOperDeCreationPol(dtPolice, trans, userDL, AutomatDL, userOuvert, False) = False Then
            Return False
        End If


        Return True


    End Function

#End Region

#Region "fonction genre download"

    ''' <summary>
    ''' Returns the Genres row for the given line code and CSIO code, restricted to the client's
    ''' cabinet. The first row by CustomOrder is the fallback, and Nothing when the cabinet has no
    ''' genre for that line.
    ''' </summary>
    Public Function getGenre(ByVal ligne As String, ByVal genreCSIO As String, ByRef dtClient As DataTable, ByVal AutomatDL As Boolean) As DataRow
        Dim DRGenre As DataRow = Nothing
        Dim i As Integer
        Dim sql As String
        Dim stringCodes() As String
        Dim dtGenre As DataTable
        ' Both inputs are escaped, with Nothing treated as an empty string, before being placed in
        ' SQL text.
        Dim ligneSql As String = MySqlHelper.EscapeString(If(ligne, ""))
        Dim genreCSIOSql As String = MySqlHelper.EscapeString(If(genreCSIO, ""))
        sql = "SELECT PKGenre, TauxTaxe, CodeCSIO " & "FROM Genres " & "WHERE FKCabinet=" & dtClient.Rows(0)("FKCabinet") & " AND Classe='" & ligneSql & "' Order BY CustomOrder;"

        dtGenre = mEvroren.G_DBConnection.GetDataTable(sql, False)

        Dim trouve As Boolean = False
        i = 0
        trouve = False
        ' Takes the first genre, in CustomOrder, whose semicolon-separated CodeCSIO contains an
        ' entry exactly equal to genreCSIO: "12;15" matches "15" but not "-1;15".
        While (i < dtGenre.Rows.Count) And trouve = False
            stringCodes = Strings.Split(dtGenre.Rows(i).Item("CodeCSIO").ToString(), ";")

            For Each codeGenre In stringCodes
                If codeGenre = genreCSIO Then
                    DRGenre = dtGenre.Rows(i)
                    trouve = True
                    Exit For
                End If

            Next

            i += 1
        End While
        ' Without an exact match, the first genre by CustomOrder is used.
        If trouve = False Then
            If dtGenre.Rows.Count > 0 Then
                DRGenre = dtGenre.Rows(0)

            End If

        End If

        dtGenre.Dispose()

        '## recherche dans la table CodeCSIO import pour avoir encore plus de prise de décision
        If ligne = "A" Then
            dtGenre = mEvroren.G_DBConnection.GetDataTable("SELECT 1 AS Priorite, G.PKGenre, G.TauxTaxe, G.CodeCSIO,G.CustomOrder " & vbCrLf &
                            "FROM Genres AS G " & vbCrLf &
                            vbTab & "JOIN EvrorenPublic.CodeCSIO AS C ON C.Groupe='BODCT' AND INSTR(G.CodeCSIO, C.Code) AND TRIM(IFNULL(CodeCSIO,''))<>'' AND TRIM(C.Code)<>'' " & vbCrLf &
                            vbTab & "JOIN EvrorenPublic.CodeCSIO AS CC ON CC.PKCodeCSIO=C.PKCodeCSIO AND INSTR('" & genreCSIOSql & "',CC.Code) AND TRIM(CC.Code)<>'' " & vbCrLf &
                                "WHERE G.FKCabinet=" & dtClient.Rows(0)("FKCabinet") & " AND G.Classe='" & ligneSql & "'  " & vbCrLf &
                            "UNION ALL " & vbCrLf &
                            "SELECT * FROM (SELECT 2 AS Priorite, PKGenre, TauxTaxe, CodeCSIO,CustomOrder FROM Genres WHERE FKCabinet=" & dtClient.Rows(0)("FKCabinet") & " AND Classe='" & ligneSql & "' ORDER BY CustomOrder LIMIT 1) AS deux " & vbCrLf &
                            "ORDER BY Priorite,CustomOrder", False)

            If dtGenre.Rows.Count > 0 Then
                DRGenre = dtGenre.Rows(0)

            End If
        End If

        ' A missing genre is reported here, and the caller then returns False.
        If DRGenre Is Nothing Then
            MsgBoxDownload(AutomatDL, "Erreur, aucune info Genre", MsgBoxStyle.OkOnly, Nothing)
        End If


        Return DRGenre
    End Function
#End Region

End Module
End Namespace
