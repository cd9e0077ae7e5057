' Fills one policy-face DataRow (RowProp) from a parsed download transaction and from lookups in
' the Succursales, Clients, PhoneNumber, Cies, CodeCSIO and OperRaisons tables. The function first
' loads the branch row and the client row, which it needs before it writes anything. It then
' copies identifiers, company, agent, branch contact, phones, dates, name and address, prior
' insurance, remarks, payment and premium values in a fixed order. Several columns are written
' twice: later record data (9BIS, 5BIS, BLMCD, InfoCie) replaces earlier defaults, and TextRmk is
' built only by appending. It returns False only when no branch row is found; exceptions raised
' while finding the client are rethrown.
Imports BelmeRen.cEvrorenFct
Imports ExcelLibrary.SpreadSheet		'(Pour l'écriture de Excel)
Imports BelmeRen
Imports MySql.Data.MySqlClient


Namespace Download
Partial Public Module ModuleDownload

#Region "No-Sequence des polices selon no client"

    '***********************************************************************************************
    ' Function	    : AddProp
    ' Job	  	    : Remplir la rangée de la face de la police à partir des données du download
    Private Function AddProp(ByRef RowProp As DataRow, ByRef NoSeqNew As Integer, ByRef dtPolice As cEvrorenDataTable, _
                             ByRef InfoCie As DataRow, ByRef trans As Libs.cDownload, _
                             ByRef dtClient As cEvrorenDataTable, ByRef CSIOMode As eCSIOMode, ByVal AutomatDL As Boolean, _
                             ByRef userOuvert As cEmployee) As Boolean

        ' DateMaj is read once here, so DateMAJ holds the time the fill started, not the time the
        ' row is saved.
        Dim DateRecep As Date = trans.DateReception
        Dim DateMaj As Date = Now
        Dim InfoSuccursale As DataRow = Nothing
        Dim InfoClients As DataRow = Nothing
        Dim bil2TRG As cDownload.ld_2TRG
        Dim bil5BIS As cDownload.ld_5BIS
        Dim bil5BPI As cDownload.ld_5BPI
        Dim bil5EFT As cDownload.ld_5EFT
        Dim bil5PAY As cDownload.ld_5PAY

        '------ Récupere la succursale ----------------
        Dim dtSucc As DataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM Succursales WHERE ID=" & dtClient.Rows(0).Item("FKSucc") & " AND FKCabinet=" & dtClient.Rows(0).Item("FKCabinet") & ";", False)
        '
        If dtSucc.Rows.Count > 0 Then
            ' InfoSuccursale is the first row matching both FKSucc and FKCabinet of the client
            ' row; the agency columns further down read from it.
            InfoSuccursale = dtSucc.Rows(0)
        Else
            ' With no branch row, the function stops before writing any column of RowProp, so the
            ' caller gets False and an untouched row.
            MsgBoxDownload(AutomatDL, "Erreur, aucune succursale trouvé pour faire la face", MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If
        dtSucc.Dispose() : dtSucc = Nothing

        ' The insured is looked up first by the police's FKAssure; the fallback below is used only
        ' when that lookup returns no row.
        InfoClients = Nothing
        Dim dtClients As DataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM Clients WHERE PKClient = " & dtPolice.Rows(0)("FKAssure") & ";", False)
        '
        If dtClients.Rows.Count > 0 Then
            InfoClients = dtClients.Rows(0)
        End If
        dtClients = Nothing

        Try
            ' The empty Then branch is deliberate: a client was already found, so only the Else
            ' path runs a second query, this time keyed on dtClient's FKClient.
            If Not InfoClients Is Nothing Then
            Else

                '------ trouve le client assuré puisque la police ----
                'du courtier pointe sur nous-même on va pointer sur le client de l'assuré
                'qui a été chercher avec le 1AHG et le 1MHG

                '
                Dim dtClientAss As DataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM Clients WHERE PKClient = " & dtClient.Rows(0).Item("FKClient") & ";", False)
                '
                If dtClientAss.Rows.Count > 0 Then
                    InfoClients = dtClientAss.Rows(0)
                End If
                dtClientAss = Nothing
            End If

        Catch ex As Exception
            ' The error is reported through MsgBoxDownload and then rethrown unchanged, so the
            ' caller still receives the original exception.
            MsgBoxDownload(AutomatDL, "Erreur, aucun client trouvé pour faire la face: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Throw
        End Try

        ' Each record is fetched once into a local variable; bil2TRG.CBPUR is changed just below,
        ' and every later read of CBPUR in this function sees that change.
        bil2TRG = trans.Get_2TRG
        bil5BIS = trans.Get_5BIS
        bil5BPI = trans.Get_5BPI
        '
        ' 24-10-2012
        ' Quand on est à la face ou qu'on ajoute un PN, on doit mettre le CBPUR à la valeur du TRFNC (SYN ou SYR),
        ' autrement on a des problèmes avec les checks (courriel et FP), puisqu'on cherche dans le suivi appel
        ' les courriels PN avec comme CBPUR SYN ou SYR.
        If bil2TRG.TRFNC.Value.ToUpper = "SYN" Or bil2TRG.TRFNC.Value.ToUpper = "SYR" Then
            ' The SYN/SYR test upper-cases TRFNC, so "syn" matches too. Copying its CSIOValue into
            ' CBPUR makes DlRmk, MajLog, DlRmkCode and the premium choice at the end follow the
            ' SYN/SYR branch.
            bil2TRG.CBPUR.CSIOValue = bil2TRG.TRFNC.CSIOValue ' ajout du 20-03-2012
        End If

        '
        RowProp.Item("FKFicheClient") = dtPolice.Rows(0).Item("FKFicheClient")
        ' NoPolice comes from the PoliceNum column, while Polid and Remplace further down come
        ' from the separate NoPolice column.
        RowProp.Item("NoPolice") = dtPolice.Rows(0).Item("PoliceNum")
        ' NoSeqNew is supplied by the caller and is also appended to DlRmk, so the sequence number
        ' appears in the remark text.
        RowProp.Item("DlSequence") = NoSeqNew
        RowProp.Item("DlDate") = DateRecep
        RowProp.Item("FkDownload") = trans.PkDownload

        'Les InfoSuccursale seulement a la création
        RowProp.Item("FKCabinet") = dtPolice.Rows(0).Item("FKCabinet")

        RowProp.Item("FKSucc") = dtPolice.Rows(0).Item("FKSuccursales")
        RowProp.Item("FKModule") = dtClient.Rows(0).Item("FKModule")
        RowProp.Item("FKLangue") = dtClient.Rows(0).Item("FKLangue")

        ' NoClient uses the same FKClient key as the fallback client lookup above.
        RowProp.Item("NoClient") = dtClient.Rows(0).Item("FKClient")
        RowProp.Item("Prod") = dtPolice.Rows(0).Item("FKEmployer")
        ' TextRmk must start empty because the 5RMK, 5AMI, payment, EFT and SNG steps below only
        ' append to it with +=.
        RowProp.Item("TextRmk") = "" 'TextRmk sera l'accumulation de plusieurs fonction
        ' LF and LE both take the first character of the e_LangueCode member name for FKLangue;
        ' Enum.GetName returns Nothing for a value with no member, and Substring would then throw.
        RowProp.Item("LF") = System.Enum.GetName(GetType(e_LangueCode), dtClient.Rows(0).Item("FKLangue")).Substring(0, 1)
        RowProp.Item("LE") = System.Enum.GetName(GetType(e_LangueCode), dtClient.Rows(0).Item("FKLangue")).Substring(0, 1)

        '----------------------------------------------------------------------
        '++ La cie sera toujours choisit dans la liste "InfoCie", Custom ou Auto, on a toujours choisit la cie. ++
        '----------------------------------------------------------------------
        RowProp.Item("FKCieDetail") = InfoCie.Item("FKCieDetail") 'Nouveau
        ' Cie reads a language-specific column built from the user's language code, such as "FR",
        ' which gives NomLongFR.
        RowProp.Item("CieCode") = InfoCie.Item("Code")
        RowProp.Item("CieIBC") = ""
        RowProp.Item("Cie") = InfoCie.Item("NomLong" & userOuvert.CodeLangueCourrante)

        ' The CodeCSIO COCD lookup runs only when InfoCie gave no name and 5BPI carries a company
        ' code. When no row matches, Cie stays empty.
        If RowProp.Item("Cie").ToString = "" AndAlso bil5BPI.COCD.ValueSans.Trim <> "" Then

            Dim dtCies As DataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.CodeCSIO WHERE Groupe='COCD' AND Code='" & MySqlHelper.EscapeString(bil5BPI.COCD.ValueSans.Trim) & "';", False)

            If dtCies.Rows.Count > 0 Then
                RowProp.Item("Cie") = dtCies.Rows(0).Item("Desc" & userOuvert.CodeLangueCourrante)
            End If

            dtCies.Dispose() : dtCies = Nothing
        End If


        ' Polid and Remplace hold the same value at creation.
        RowProp.Item("Polid") = dtPolice.Rows(0).Item("NoPolice")
        RowProp.Item("Remplace") = dtPolice.Rows(0).Item("NoPolice")

        ' Nv and Rn start at 0.
        RowProp.Item("Nv") = 0
        RowProp.Item("Rn") = 0
        ' EvrorenRef joins both keys with letter prefixes; for example, FKFicheClient 12 and
        ' PoliceNum 3 give "C12P3".
        RowProp.Item("EvrorenRef") = "C" & dtPolice.Rows(0).Item("FKFicheClient") & "P" & dtPolice.Rows(0).Item("PoliceNum")


        '----------------------------------------------------------------------------------
        '+++ Code de l'agent: BACNO du 5BPI, sinon CNTNO du 1MHG ++++
        '----------------------------------------------------------------------------------

        If bil5BPI.BACNO.ValueSans.Trim <> "" Then
            ' The agent code precedence is BACNO from 5BPI, then CNTNO from 1MHG, then a single
            ' space when both are blank.
            RowProp.Item("AgtCode") = bil5BPI.BACNO.ValueSans.Trim
        ElseIf trans.Get_1MHG.CNTNO.ValueSans.Trim <> "" Then
            RowProp.Item("AgtCode") = trans.Get_1MHG.CNTNO.ValueSans.Trim
        Else
            RowProp.Item("AgtCode") = " "
        End If


        ' The agency name is always taken from the French column, whereas Cie follows the user's
        ' language.
        RowProp.Item("AgenceNom") = InfoSuccursale("NomLongFR").ToString
        RowProp.Item("SuccRue") = InfoSuccursale.Item("Adresse1") '
        RowProp.Item("SuccVille") = InfoSuccursale.Item("Adresse2")
        ' The three numbers are always joined with " / ", so empty numbers leave bare separators
        ' in SuccTelFax.
        RowProp.Item("SuccTelFax") = InfoSuccursale.Item("TelBurreau") & " / " & InfoSuccursale.Item("TelFax") & " / " & InfoSuccursale.Item("TelSansFrais")
        RowProp.Item("SuccWeb") = InfoSuccursale.Item("WebSite") '

        DebugMsgBox("Verifier pour prendre les no tels dans la table client", MsgBoxStyle.OkOnly, Nothing)

        '---------------------------#####-------------------------------------------------------
        ' 07-05-2018 pour conserver le téléphone alternatif et travail le code était modifié
        '---------------------------#####-------------------------------------------------------

        If mDeltek.G_DBConnection.TableExist("PhoneNumber", "DATABASE()") = True Then
            Dim DTTelephones As cEvrorenDataTable = Nothing

            Try

                ' The query aggregates without GROUP BY, so MySQL returns one row even when the
                ' client has no phones. Main numbers, non-main type 3 (work) and non-main type 4
                ' (mobile) are gathered apart, each preferring NumberFormated over Number. Several
                ' matches are comma-joined, and NULL results read as "" through ToString.
                DTTelephones = mDeltek.G_DBConnection.GetDataTable("SELECT  " & vbCrLf _
                                                   & "GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber, " & vbCrLf _
                                                   & "GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, " _
                                                   & "IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber, " & vbCrLf _
                                                   & "GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, " _
                                                   & "IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber " & vbCrLf _
                                                   & "FROM PhoneNumber AS PN WHERE FKClient =" & InfoClients("PKClient").ToString & ";", False)

                If Not DTTelephones Is Nothing AndAlso DTTelephones.Rows.Count > 0 Then

                    'Rsd
                    If DTTelephones.Rows(0).Item("MainNumber").ToString.Trim <> "" Then
                        ' Left keeps at most 24 characters, so a comma-joined pair of numbers is
                        ' cut to its first 24. Columns whose number is blank are not assigned and
                        ' keep their prior value.
                        RowProp.Item("TelR") = Left(DTTelephones.Rows(0).Item("MainNumber").ToString.Trim, 24)
                    End If

                    'Work
                    If DTTelephones.Rows(0).Item("WorkNumber").ToString.Trim <> "" Then
                        RowProp.Item("TelT") = Left(DTTelephones.Rows(0).Item("WorkNumber").ToString.Trim, 24)

                    End If

                    'Mobile
                    If DTTelephones.Rows(0).Item("MobileNumber").ToString.Trim <> "" Then
                        RowProp.Item("Cellulaire") = Left(DTTelephones.Rows(0).Item("MobileNumber").ToString.Trim, 24)
                    End If

                End If ' If Not DTTelephones Is Nothing AndAlso DTTelephones.Rows.Count > 0 Then

            Finally
                ' Finally disposes the table even when the query or an assignment throws; the
                ' exception still propagates.
                If Not DTTelephones Is Nothing Then DTTelephones.Dispose()
            End Try


        Else

            ' On this path numbers are trimmed but not cut to 24 characters, and blank ones are
            ' not assigned.
            If InfoClients("Telephone").ToString.Trim <> "" Then
                RowProp.Item("TelR") = InfoClients("Telephone").ToString.Trim '"Rsd"
            End If

            If InfoClients("TelTrav").ToString.Trim <> "" Then
                RowProp.Item("TelT") = InfoClients("TelTrav").ToString.Trim
            End If

            If InfoClients("TelCell").ToString.Trim <> "" Then
                RowProp.Item("Cellulaire") = InfoClients("TelCell").ToString.Trim
            End If

        End If


        '---------------------------#####-------------------------------------------------------

        RowProp.Item("Internet") = ""

        ' This mode-based FA/FD pair is recomputed from 5BPI BLMCD outside CQuote mode, so it is
        ' final only for CQuote.
        If dtPolice.Rows(0).Item("FKMode") = mDeltek.g_Config.Mode.Agence Then
            RowProp.Item("FA") = 1
            RowProp.Item("FD") = 0
        Else
            RowProp.Item("FA") = 0 'DAB: 25-05-09 FICCLI-709 et FICCLI-717
            RowProp.Item("FD") = 1
            '
        End If

        DebugMsgBox("Initialisation aléatoire des colonnes PP AP CC", MsgBoxStyle.OkOnly, Nothing)

        ' BILLPOL_PP: Please pay premium:  
        ' BILLPOL_AP: Avis préparé  (Avise une fois qu'il y a 30 jours d'avis)
        ' BILLPOL_FD: Direct Bill     (Direct Bill)
        ' BILLPOL_CC: Checking Account

        RowProp.Item("PP") = 0
        ' PP, CC and AP always start at 0 here; no later step changes them.
        RowProp.Item("CC") = 0
        RowProp.Item("AP") = 0
        ' DatePrel starts null and is replaced by 5PAY DEPDT when that field has data.
        RowProp.Item("DatePrel") = DateNull         'DateEft  
        RowProp.Item("DateMAJ") = DateMaj


        ' 02-03-2010

        If CSIOMode = eCSIOMode.CQuote Then
            ' In CQuote mode the term comes from the police row; in every other mode it comes from
            ' 5BPI EFFDT and EXPDT.
            RowProp.Item("DateEff") = dtPolice.Rows(0).Item("DateEffective")
            RowProp.Item("DateEch") = dtPolice.Rows(0).Item("DateEcheance")
        Else
            RowProp.Item("DateEff") = bil5BPI.EFFDT.Value
            RowProp.Item("DateEch") = bil5BPI.EXPDT.Value
        End If


        '----------------------------------------------------------------------------------------------
        ' Par defaut la date effective de la police sera la même que la date effective
        ' de la transaction, quand une XA est faite cette date effective sera mise a jour
        ' seulement dans BILLPOL, mais toujours pas dans billcov
        ' 1er octobre 2012

        RowProp.Item("DateEffPolice") = RowProp.Item("DateEff")
        ' The EFFDT result, called with DateEff converted by CDate, replaces the plain copy made
        ' just above. The next line then computes Terme with DateDiff("m"), which counts month
        ' boundaries crossed, so any day of one month to any day twelve months later gives 12.
        RowProp.Item("DateEffPolice") = bil2TRG.EFFDT(CDate(RowProp.Item("DateEff")))

        '----------------------------------------------------------------------------------------------
        RowProp.Item("Terme") = DateDiff("m", RowProp.Item("DateEff"), RowProp.Item("DateEch"))

        '----------------------------------------------------------
        'FICCLI-620 et 636 L'adresse dans la face custom n'est plus mise à jour lorsque
        'le download est actif en TE ou CC sauf que par defaut c'est ce qu'il y a dans 
        'la nouvelle face ADD POLICY. Donc les colonnes "AssNom" vers "CPostal" doivent
        'encore etre renseignées a l'insert comme avant.
        DebugMsgBox("Verifier pour prendre nom rue ville province cpostal dans la table client", MsgBoxStyle.OkOnly, Nothing)

        ' The name is formatted as "Nom, Prenom". When only one part is present the comma still
        ' appears, and when both are blank the column gets a single space.
        If InfoClients.Item("Nom").ToString.Trim <> "" Or InfoClients.Item("Prenom").ToString.Trim <> "" Then
            RowProp.Item("AssNom") = InfoClients.Item("Nom").ToString.Trim & ", " & InfoClients.Item("Prenom").ToString.Trim
        Else
            RowProp.Item("AssNom") = " "
        End If


        If InfoClients.Item("Rue").ToString.Trim <> "" Then
            ' A non-blank app value is appended as ", app " plus that value. Outside CQuote, a
            ' 9BIS record later replaces Rue, Ville, Province and CPostal.
            RowProp.Item("Rue") = InfoClients.Item("Rue").ToString.Trim & _
                                    If(InfoClients.Item("app").ToString.Trim <> "", ", app " & InfoClients.Item("app").ToString.Trim, "")
        Else
            RowProp.Item("Rue") = " "
        End If


        If InfoClients.Item("Ville").ToString.Trim <> "" Then
            RowProp.Item("Ville") = InfoClients.Item("Ville").ToString.Trim
        Else
            RowProp.Item("Ville") = " "
        End If

        If InfoClients.Item("Province").ToString.Trim <> "" Then
            RowProp.Item("Province") = InfoClients.Item("Province").ToString.Trim
        Else
            RowProp.Item("Province") = " "
        End If

        If InfoClients.Item("CodePostal").ToString.Trim <> "" Then
            RowProp.Item("CPostal") = InfoClients.Item("CodePostal").ToString.Trim
        Else
            RowProp.Item("CPostal") = " "
        End If
        'End FICCLI-620
        'End --------------------------------------------------

        'Facultatif
        RowProp.Item("OldAssCie") = " "
        ' These prior-insurance columns get placeholders: a space for text and DateNull for dates.
        ' They are filled only outside CQuote, when 5PPH or 5OIC exist.
        RowProp.Item("OldPolid") = " "
        RowProp.Item("OldDteEch") = DateNull                 '13 oct 2009
        RowProp.Item("DteProp") = DateNull                   '13 oct 2009
        RowProp.Item("DateAssDepuis") = DateNull             '13 oct 2009
        RowProp.Item("AutrePolid") = " "                     '13 oct 2009

        Dim bil5PPH As cDownload.ld_5PPH                   '13 oct 2009
        Dim bil5OIC As cDownload.ld_5OIC                   '13 oct 2009

        If Not (CSIOMode = eCSIOMode.CQuote) Then

            ' Both accessors may return Nothing, and each record is handled independently.
            bil5PPH = trans.Get_5PPH
            bil5OIC = trans.Get_5OIC
            '

            If (Not bil5PPH Is Nothing) Then

                Dim CieNom As String

                ' OldAssCie starts as the CONME name and is replaced by NomLongFR from Cies when
                ' COCD matches a row whose name is not blank.
                RowProp.Item("OldAssCie") = bil5PPH.CONME.ValueSans.Trim
                If bil5PPH.COCD.ValueSans.Trim <> String.Empty Then
                    ' Le nom de la cie précédente est trouvé dans la table Cies
                    ' selon le code de la cie du 5PPH
                    CieNom = mDeltek.G_DBConnection.GetDataScalar("SELECT NomLongFR FROM Cies WHERE `Code` = '" & MySqlHelper.EscapeString(bil5PPH.COCD.ValueSans.Trim) & "';", String.Empty)
                    If CieNom.Trim() <> String.Empty Then
                        RowProp.Item("OldAssCie") = CieNom.Trim
                    End If ' If CieNom.Trim() <> String.Empty Then
                End If
                RowProp.Item("OldPolid") = bil5PPH.POLNO.ValueSans.Trim
                ' The old expiry and insured-since dates are set only when their fields carry
                ' data; otherwise they stay DateNull.
                If bil5PPH.EXPDT.AvecData Then RowProp.Item("OldDteEch") = bil5PPH.EXPDT.Value
                If bil5PPH.INSD2.AvecData Then RowProp.Item("DateAssDepuis") = bil5PPH.INSD2.Value

                ' ZZDEL is read as year (characters 1–4), month (5–6) and day (7–8). The "0"
                ' prefix lets CDbl accept a short value, and a year of 1900 or less leaves DteProp
                ' null.
                If bil5PPH.ZZDEL.AvecData AndAlso IsNumeric(bil5PPH.ZZDEL.Value) Then
                    If CDbl("0" & Mid(bil5PPH.ZZDEL.Value, 1, 4)) > 1900 Then
                        RowProp.Item("DteProp") = DateSerial(Mid(bil5PPH.ZZDEL.Value, 1, 4), Mid(bil5PPH.ZZDEL.Value, 5, 2), Mid(bil5PPH.ZZDEL.Value, 7, 2))
                    End If
                End If
            End If

            If (Not bil5OIC Is Nothing) Then
                ' The result has the form "POLNO / LOBCD / COCD"; when all three are blank the
                ' result is only slashes and spaces, which becomes "...".
                RowProp.Item("AutrePolid") = bil5OIC.POLNO.ValueSans.Trim & " / " & bil5OIC.LOBCD.ValueSans.Trim & " / " & bil5OIC.COCD.ValueSans.Trim
                If RowProp.Item("AutrePolid").ToString.Replace("/", "").Trim = "" Then
                    RowProp.Item("AutrePolid") = "..."
                End If
                '
            End If
        End If

        ' RC2TRG 5RMK
        For Each bil5RMK As Libs.cDownload.ld_5RMK In trans.Get_5RMKs

            ' Each 5RMK text is added as its own line, in record order.
            RowProp.Item("TextRmk") += bil5RMK.RMKTX.ValueSans.Trim & vbCrLf
        Next
        '
        ' RC2TRG 5AMI
        For Each bil5AMI As Libs.cDownload.ld_5AMI In trans.Get_5AMIs

            ' Each 5AMI line reads "ITER - MEMCD : description (ASSNO)", with a space in place of
            ' ITER when it has no data; the description comes from CodeCSIO group MEMCD in the
            ' user's language.
            RowProp.Item("TextRmk") += (If(bil5AMI.ITER.AvecData, bil5AMI.ITER.Value, " ") & " - " & bil5AMI.MEMCD.ValueSans.Trim & " : ") _
                                        & mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='MEMCD' AND CODE='" & MySqlHelper.EscapeString(bil5AMI.MEMCD.Value.Trim) & "';").ToString.Trim _
                                        & " (" & bil5AMI.ASSNO.ValueSans.Trim & ")" & vbCrLf

        Next

        ' bil5PAY is kept for the DatePrel, CN and APDesc steps further down.
        bil5PAY = trans.Get_5PAY

        ' Payment details are written only when a 5PAY record exists and has a plan (PAYCD) or a
        ' mode (MPAY).
        If Not bil5PAY Is Nothing AndAlso (bil5PAY.MPAY.AvecData Or bil5PAY.PAYCD.AvecData) Then

            Try

                With RowProp

                    ' The MP columns are filled only when the row's table has MPNbPaiement. Codes
                    ' 01, 02, 03 and MO leave MPAutre unchanged; any other code copies the plan
                    ' description into MPAutre. Errors here are swallowed so that the remark line
                    ' below is still added.
                    If .Table.Columns.Contains("MPNbPaiement") Then

                        RowProp.Item("MPNbPaiement") = bil5PAY.PAYCD.ValueSans.Trim
                        RowProp.Item("MPNbPaiemDescr") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='PAYCD' AND CODE='" & MySqlHelper.EscapeString(bil5PAY.PAYCD.ValueSans.Trim) & "';").ToString.Trim

                        Select Case bil5PAY.PAYCD.ValueSans.Trim

                            'Entre autre les groupes laissés vides puisqu'ils ont déjà le texte "ANNUAL"
                            Case "01", "02", "03", "MO"

                            Case Else
                                .Item("MPAutre") = .Item("MPNbPaiemDescr")

                        End Select
                    End If
                End With

            Catch ex As Exception

            End Try

            ' Only the parts with data are included, and each keeps its trailing ", ". For
            ' example, a plan plus a deposit gives "Plan de paiement: <desc> (Plan), <DEPOS> $, "
            ' followed by a line break.
            RowProp.Item("TextRmk") += "Plan de paiement: " _
                                    & If(bil5PAY.PAYCD.ValueSans.Trim = "", "", mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='PAYCD' AND CODE='" & MySqlHelper.EscapeString(bil5PAY.PAYCD.ValueSans.Trim) & "';").ToString.Trim & " (Plan), ") _
                                    & If(bil5PAY.MPAY.ValueSans.Trim = "", "", mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='MPAY' AND CODE='" & MySqlHelper.EscapeString(bil5PAY.MPAY.ValueSans.Trim) & "';").ToString.Trim & " (Mode), ") _
                                    & If(bil5PAY.DEPOS.AvecData, bil5PAY.DEPOS.Value & " $, ", "") _
                                    & If(bil5PAY.DAYDU.AvecData, bil5PAY.DAYDU.Value & " (Jour du mois), ", "") _
                                    & If(bil5PAY.NOPMT.AvecData, bil5PAY.NOPMT.Value & " (Nombre de paiement), ", "") _
                                    & vbCrLf

        End If

        bil5EFT = trans.Get_5EFT
        ' The EFT remark needs a 5EFT record with a routing number, an institution number or a
        ' non-blank account name.
        If (Not bil5EFT Is Nothing) AndAlso (bil5EFT.RTNNO.AvecData Or bil5EFT.INSNO.AvecData Or bil5EFT.ACTNM.ValueSans.Trim <> "") Then

            ' The line is built the same way as the payment line: each present part carries its
            ' French label and a trailing ", ".
            RowProp.Item("TextRmk") += "Transfert électronique de fonds: " _
                                    & If(bil5EFT.RTNNO.AvecData, bil5EFT.RTNNO.Value & " (numéro d'acheminement), ", "") _
                                    & If(bil5EFT.INSNO.AvecData, bil5EFT.INSNO.Value & " (numéro d'institution), ", "") _
                                    & If(bil5EFT.ACTNM.ValueSans.Trim <> "", bil5EFT.ACTNM.ValueSans.Trim & " (Nom sur le compte), ", "") _
                                    & vbCrLf

        End If

        ' This CQuote-dependent value does not last: a later unconditional assignment sets actif
        ' to "N" for every mode.
        If CSIOMode = eCSIOMode.CQuote Then

            RowProp.Item("actif") = "O"

        Else

            RowProp.Item("actif") = "N"

        End If

        'Zone Remarque
        If CSIOMode = eCSIOMode.CQuote Then
            ' CQuote remarks carry the company code and the sequence; other modes carry CBPUR and
            ' the sequence.
            RowProp.Item("DlRmk") = "TarifExpert - Cie: " & bil5BPI.COCD.ValueSans.Trim & "-" & NoSeqNew
        Else
            RowProp.Item("DlRmk") = "DN-" & bil2TRG.CBPUR.ValueSans.Trim & "-" & NoSeqNew 'Exemple "DN-NEW-1"
        End If
        ' MajLog is the CBPUR description in the user's language from CodeCSIO, with "---" passed
        ' as the second argument, as in the reason lookups below.
        RowProp.Item("MajLog") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='CBPUR' AND Code='" & MySqlHelper.EscapeString(bil2TRG.CBPUR.ValueSans.Trim) & "';", "---")
        If bil2TRG.ORGRF.ValueSans.Trim <> "" And bil2TRG.ORGRF.ValueSans.Trim <> "DELTEK" Then
            ' The origin reference is appended unless it is blank or equals the excluded origin
            ' code.
            RowProp.Item("DlRmk") += " - " & bil2TRG.ORGRF.ValueSans.Trim

        End If


        '-------------------------------------------------------------------------------------------------
        ' Code de raison selon le CBPUR du bil2TRG
        '-------------------------------------------------------------------------------------------------
        RowProp.Item("DlRmkCode") = bil2TRG.CBPUR.ValueSans.Trim.ToUpper

        ' The French and English reasons are both looked up in OperRaisons under Code 'D', keyed
        ' by the possibly rewritten CBPUR.
        RowProp.Item("DlRmkFR") = mDeltek.G_DBConnection.GetDataScalar("SELECT DescFR FROM OperRaisons WHERE Code='D' AND SousCode='" & MySqlHelper.EscapeString(bil2TRG.CBPUR.ValueSans.Trim) & "';", "---")
        RowProp.Item("DlRmkEN") = mDeltek.G_DBConnection.GetDataScalar("SELECT DescEN FROM OperRaisons WHERE Code='D' AND SousCode='" & MySqlHelper.EscapeString(bil2TRG.CBPUR.ValueSans.Trim) & "';", "---")

        If CSIOMode = eCSIOMode.CQuote Then
            MsgBoxDownload(AutomatDL, "Vérifier à la fin de AddAutoProp/AddHabiProp de la vieille version pour CQ il y avait autre chose a faire ici", MsgBoxStyle.OkOnly, Nothing)
        End If

        ' This is the final value of actif for every mode.
        RowProp.Item("actif") = "N" 'FICCLI-609

        If Not bil5PAY Is Nothing AndAlso bil5PAY.DEPDT.AvecData() Then
            ' A 5PAY deposit date, when present, replaces the DatePrel set to DateNull earlier.
            RowProp.Item("DatePrel") = bil5PAY.DEPDT.Value
        End If

        'FICCLI-568 31/03/09
        If (CSIOMode <> eCSIOMode.CQuote) Then

            'FICCLI-596 31/03/09
            Dim bil9BIS As Libs.cDownload.ld_9BIS = trans.Get_9BIS
            '
            If Not bil9BIS Is Nothing Then
                ' When a 9BIS record is present, its address replaces the Clients address. Unlike
                ' the Clients path, blank parts stay empty instead of becoming a single space.
                Dim Adres As String = "" : Dim Ville As String = "" : Dim Province As String = "" : Dim CodPostal As String = ""

                ' The outer Trim removes the separating space when ADLN2 is blank.
                Adres = (bil9BIS.ADLN1.ValueSans.Trim & " " & bil9BIS.ADLN2.ValueSans.Trim).Trim
                Ville = bil9BIS.CITY.ValueSans.Trim
                ' "PQ" and "QC" are matched case-insensitively and both become "QC"; any other
                ' province is copied as trimmed.
                If bil9BIS.PROV.ValueSans.Trim.ToUpper = "QC" Or bil9BIS.PROV.ValueSans.Trim.ToUpper = "PQ" Then
                    Province = "QC"
                Else
                    Province = bil9BIS.PROV.ValueSans.Trim
                End If
                ' The postal code uses ValueFormatterSans instead of ValueSans like the other
                ' parts.
                CodPostal = Trim(bil9BIS.POSCD.ValueFormatterSans.Trim)

                RowProp.Item("Rue") = Adres
                RowProp.Item("Ville") = Ville
                RowProp.Item("Province") = Province
                RowProp.Item("CPostal") = CodPostal

            End If

            '---Assuré (Assuré.Nom)
            If Not bil5BIS Is Nothing AndAlso bil5BIS.INAME.AvecData Then

                ' AssNom is replaced by the full 5BIS name. In the loop below, only ADI names join
                ' it: when AssNom ends in the word ET the ADI name is appended, for example "A ET"
                ' plus "B" gives "A ET B". When it starts with ET the name is put in front. The
                ' leading space padding lets a name that is exactly "ET" match.
                RowProp.Item("AssNom") = bil5BIS.INAME.NomComplet.Trim
                'SNG Download CSIO, mis apres le BIS
                Dim bil5SNGAss As Libs.cDownload.ld_5SNG
                For Each bil5SNGAss In trans.Get_5SNGs

                    If (" " & RowProp.Item("AssNom").ToString.Trim.ToUpper).EndsWith(" ET") AndAlso _
                       bil5SNGAss.NAMTP.ValueSans.Trim.ToUpper = "ADI" Then
                        RowProp.Item("AssNom") += " " & bil5SNGAss.INAME.NomComplet.Trim
                    End If
                    '----------------------------------------------------
                    ' 05-03-2013 ajout de la condition nametp=adi
                    '-----------------------------------------------------

                    If ((RowProp.Item("AssNom").ToString.Trim.ToUpper & " ").StartsWith("ET ")) AndAlso _
                       bil5SNGAss.NAMTP.ValueSans.Trim.ToUpper = "ADI" Then
                        RowProp.Item("AssNom") = bil5SNGAss.INAME.NomComplet.Trim & " " & RowProp.Item("AssNom")
                    End If
                Next

            End If

        End If


        'ADI = additional insured (assuré additionnel): on l'ajoute dans le champ AssAdditionnel
        'et non comme une ligne de commentaire

        If IsDBNull(RowProp.Item("AssAdditionnel")) Then
            ' Setting "" replaces DBNull, so the += below concatenates strings.
            RowProp.Item("AssAdditionnel") = ""  'Forcer le type de la data à "string"
        End If

        Dim bil5SNG As Libs.cDownload.ld_5SNG
        For Each bil5SNG In trans.Get_5SNGs

            Dim txNomType As String = ""
            ' Each entry reads "Name (type desc - entity desc)". The entity part is added only
            ' when LECD is not blank, and each raw code is passed as the lookup's second argument.
            txNomType = bil5SNG.INAME.NomComplet.Trim & " (" &
                        mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='NAMTP' AND CODE='" & MySqlHelper.EscapeString(bil5SNG.NAMTP.ValueSans.Trim.ToUpper) & "';", bil5SNG.NAMTP.ValueSans.Trim.ToUpper) &
                        If(bil5SNG.LECD.ValueSans.Trim = "", "", " - " &
                        mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='LECD' AND CODE='" & MySqlHelper.EscapeString(bil5SNG.LECD.ValueSans.Trim.ToUpper) & "';", bil5SNG.LECD.ValueSans.Trim.ToUpper)) & ")"

            ' ADI names go to AssAdditionnel and every other name type goes to TextRmk, so an ADI
            ' name can appear both here and in AssNom.
            If (bil5SNG.NAMTP.ValueSans.Trim.ToUpper = "ADI") Then

                RowProp.Item("AssAdditionnel") += txNomType & vbCrLf

            Else

                RowProp.Item("TextRmk") += txNomType & vbCrLf

            End If


        Next

        If (CSIOMode <> eCSIOMode.CQuote) Then


            ' Outside CQuote, the billing flags follow 5BPI BLMCD: "A" sets FA, and any other
            ' value sets FD, replacing the mode-based pair.
            If (bil5BPI.BLMCD.ValueAD = "A") Then
                RowProp.Item("FA") = 1
                RowProp.Item("FD") = 0
            Else
                RowProp.Item("FA") = 0
                RowProp.Item("FD") = 1
                '
            End If
            ' The InfoCie name is reapplied only when it is not blank, so a name found through the
            ' CodeCSIO fallback is kept otherwise.
            If InfoCie("NomLong" & userOuvert.CodeLangueCourrante).ToString <> "" Then RowProp.Item("Cie") = InfoCie("NomLong" & userOuvert.CodeLangueCourrante)

        End If


        'Carte de crédit
        If Not bil5PAY Is Nothing Then

            ' CN joins CRCD and CRDT with a space, so it is " " when neither has data, which
            ' matches the no-5PAY branch.
            RowProp.Item("CN") = (If(bil5PAY.CRCD.AvecData, bil5PAY.CRCD.Value, "") & " " & If(bil5PAY.CRDT.AvecData, bil5PAY.CRDT.Value, ""))
            ' APDesc has no separator before the deposit; for example, plan MO with a due day of
            ' 15 gives "MO <MPAY> JDM=15".
            RowProp.Item("APDesc") = bil5PAY.PAYCD.ValueSans.Trim & " " & bil5PAY.MPAY.ValueSans.Trim _
                       & If(bil5PAY.DAYDU.AvecData, " JDM=" & bil5PAY.DAYDU.Value, "") _
                       & If(bil5PAY.DEPOS.AvecData, bil5PAY.DEPOS.Value & " $", "") _
                       & If(bil5PAY.NOPMT.AvecData, " x " & bil5PAY.NOPMT.Value, "")

        Else
            'Carte de crédit
            RowProp.Item("CN") = " "

        End If

        '---------------------------------------------------------------------
        '19-05-2018
        'L'enregistrement en mode expert n'ajoute pas le FPREM au champ TotPrm.
        'Le FPREM n'existe pas en modification.
        '----------------------------------------------------------------------
        If bil2TRG.CBPUR.ValueSans.Trim = "SYN" Or bil2TRG.CBPUR.ValueSans.Trim = "SYR" Then
            ' Only when CBPUR is SYN or SYR, matched case-sensitively here, does TotPrm use FPREM,
            ' and 0 when FPREM has no data. All other purposes use CPREM.
            If (bil5BPI.FPREM.AvecData = True) Then

                RowProp.Item("TotPrm") = bil5BPI.FPREM(0.0)

            Else
                RowProp.Item("TotPrm") = 0

            End If

        Else
            RowProp.Item("TotPrm") = bil5BPI.CPREM(0.0)
        End If

        ' DateSign always starts null.
        RowProp.Item("DateSign") = DateNull

        ' Colonne pour les FP folder Payment -------------------------------------------
        ' 25-02-2013 en Expert on doit remplir la TotPrmFacture
        If bil2TRG.CBPUR.ValueSans.Trim = "SYN" Or bil2TRG.CBPUR.ValueSans.Trim = "SYR" Then
            ' TotPrmFacture follows the same SYN/SYR choice but calls FPREM without first checking
            ' AvecData.
            RowProp.Item("TotPrmFacture") = bil5BPI.FPREM(0.0)
        Else
            RowProp.Item("TotPrmFacture") = bil5BPI.CPREM(0.0)
        End If

        '------------------------------------------------------------------------------

        Return True

    End Function


#End Region

End Module

End Namespace
