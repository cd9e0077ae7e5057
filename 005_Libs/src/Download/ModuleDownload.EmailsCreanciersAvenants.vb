' Turns parsed download segments, read through a cDownload transaction, into rows: eMail records
' linked to an owner row, creancier rows for a vehicle or an emplacement, avenant rows and RabMaj
' rows flagged RAB or MAJ. Each row builder copies FKFicheClient, NoPolice, DlDate, DlSequence and
' DlRmk from its parent row and sets actif to "O". When a segment gives no description, the text
' is read from EvrorenPublic.CodeCSIO in the column for the user's current language. Codes from
' segments are passed through EchapperValeurSql before they go into SQL text. MsgBoxDownload lets
' the same callers run unattended by returning a fixed answer instead of showing a dialog.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Reflection
Imports BelmeRen

Namespace Download
Partial Public Module ModuleDownload

    ''' <summary>
    ''' Doubles each backslash and each single quote so the text can sit inside a single-quoted SQL
    ''' literal, e.g. O'Neil\A becomes O''Neil\\A. Nothing is returned as Nothing.
    ''' </summary>
    Private Function EchapperValeurSql(ByVal valeur As String) As String
        If valeur Is Nothing Then Return valeur
        Return valeur.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds a comma list in which every item must parse as an Integer after trimming, e.g. "
    ''' 12, 7" gives "12,7". A single bad item, such as "12,x", rejects the whole list with an empty
    ''' string. An empty input also gives an empty string, because its one empty piece fails
    ''' TryParse.
    ''' </summary>
    Private Function ListeEntiersSql(ByVal valeur As String) As String
        Dim ids As New List(Of String)
        For Each morceau As String In valeur.Split(","c)
            Dim id As Integer
            If Not Integer.TryParse(morceau.Trim, id) Then Return String.Empty
            ids.Add(id.ToString)
        Next
        Return String.Join(",", ids.ToArray)
    End Function

    ''' <summary>
    ''' Returns True when at least one email or contact remark was recorded. Every 6COM segment with
    ''' a non-blank COMNR is handled. Channel "01" becomes an eMail record (Main 0, type 2). Any
    ''' other channel is appended to TextRmk as "description: number", with "Autre" when the code
    ''' has no CodeCSIO entry.
    ''' </summary>
    Private Function FaceEmail(ByRef RowProp As DataRow, ByRef trans As cDownload, ByVal FaceType As e_TypeFace) As Boolean
        Dim retour As Boolean = False
        For Each Un6COM As cDownload.ld_6COM In trans.Get_6COMs
            With Un6COM
                If .COMNR.ValueSans.Trim <> String.Empty Then
                    If .CHNCD.ValueSans.Trim = "01" Then
                        AddUnEmail(RowProp, FaceType, .COMNR.ValueSans.Trim, 0, 2)
                        retour = True
                    Else
                        RowProp("TextRmk") += mdeltek.G_DBConnection.GetDataScalar("SELECT DescFR FROM EvrorenPublic.CodeCSIO WHERE Groupe='CHNCD' AND CODE='" & EchapperValeurSql(.CHNCD.ValueSans.Trim) & "';", "Autre") & ": " & .COMNR.ValueSans.Trim & vbCrLf
                        retour = True
                    End If

                End If
            End With
        Next

        ' Internet holds the comma list of eMail keys that AddUnEmail appends to. If it is still
        ' empty here, the client's own addresses are used as a fallback.
        If RowProp("Internet") = String.Empty Then
            ' Courriel on the FKRelIndividu=1 client row is read as a comma list of PKeMail
            ' values, not as an address.
            Dim tmpFKeMail As String = mdeltek.G_DBConnection.GetDataScalar("SELECT Courriel FROM Clients WHERE FKRelIndividu=1 AND FKFicheClient = " & RowProp("FKFicheClient") & ";", String.Empty).ToString
            Dim listeFKeMail As String = ListeEntiersSql(tmpFKeMail)
            ' An invalid or empty key list skips the query entirely, so no emails are copied.
            If listeFKeMail <> String.Empty Then
                For Each dr As DataRow In mdeltek.G_DBConnection.GetDataTable("SELECT * from eMail where PKeMail in (" & listeFKeMail & ");", False).Rows
                    ' Each copy keeps the Main flag and FKeMailType of the source eMail row.
                    AddUnEmail(RowProp, FaceType, dr("eMail").ToString, CInt(dr("Main")), CInt(dr("FKeMailType")))
                    retour = True
                Next
            End If

        End If
        Return retour
    End Function

    ''' <summary>
    ''' Inserts one eMail record and appends its new key to RowProp("Internet"), e.g. "15" plus key
    ''' 22 gives "15,22". Propritetaire keeps its enum value and links PKAutoProp. Any other face is
    ''' stored as 2 and links PKHabiProp. FKClient is always 0.
    ''' </summary>
    Private Sub AddUnEmail(ByRef RowProp As DataRow, ByVal FaceType As e_TypeFace, ByVal AddEmail As String, ByVal EmailMain As Integer, ByVal eMailType As Integer)
        'CREATION DU EMAIL
        Dim ValeursAInserer As New Generic.Dictionary(Of String, String)
        ValeursAInserer.Add("FKClient", "0")
        If FaceType = e_TypeFace.Propritetaire Then
            ValeursAInserer.Add("FaceType", CInt(FaceType))
            ValeursAInserer.Add("FKProp", RowProp("PKAutoProp"))
        Else
            ValeursAInserer.Add("FaceType", 2)
            ValeursAInserer.Add("FKProp", RowProp("PKHabiProp"))
        End If
        ValeursAInserer.Add("eMail", AddEmail)
        ValeursAInserer.Add("FKeMailType", eMailType.ToString)
        ValeursAInserer.Add("Actif", "1")
        ValeursAInserer.Add("Main", EmailMain.ToString)

        Dim PKeMailNew As Integer = mdeltek.G_DBConnection.Insert("eMail", ValeursAInserer)

        If RowProp("Internet") <> "" Then RowProp("Internet") += ","
        RowProp("Internet") += PKeMailNew.ToString


        ValeursAInserer.Clear()
        ValeursAInserer = Nothing

    End Sub

    ''' <summary>
    ''' When AutomatDL is False, the message box is shown. Otherwise a canned answer is chosen from
    ''' Button: YesNo gives No, YesNoCancel or OkCancel gives Cancel, and OkOnly (also the value of
    ''' an omitted Button) gives Ok. Button is compared as a whole value, so any other style, or a
    ''' style combined with icon flags, returns the default MsgBoxResult value 0.
    ''' </summary>
    Public Function MsgBoxDownload(ByVal AutomatDL As Boolean, Prompt As Object, Optional ByVal Button As MsgBoxStyle = Nothing, Optional ByVal Title As Object = Nothing) As MsgBoxResult
        Dim retMsgBoxResult As MsgBoxResult
        If Not AutomatDL Then
            retMsgBoxResult = MsgBox(Prompt, Button, Title)
        Else
            If Button = MsgBoxStyle.YesNo Then
                retMsgBoxResult = MsgBoxResult.No
            ElseIf Button = MsgBoxStyle.YesNoCancel Or Button = MsgBoxStyle.OkCancel Then
                retMsgBoxResult = MsgBoxResult.Cancel
            ElseIf Button = MsgBoxStyle.OkOnly Then
                retMsgBoxResult = MsgBoxResult.Ok
            ElseIf Button = MsgBoxStyle.AbortRetryIgnore Then
            End If
        End If
        Return retMsgBoxResult
    End Function

    ''' <summary>
    ''' Ignores its arguments, shows nothing and always returns Ok.
    ''' </summary>
    Public Function DebugMsgBox(Prompt As Object, Optional ByVal Button As MsgBoxStyle = Nothing, Optional ByVal Title As Object = Nothing) As MsgBoxResult
        Dim retMsgBoxResult As MsgBoxResult = MsgBoxResult.Ok
        Return retMsgBoxResult
    End Function

    ''' <summary>
    ''' A numeric code is first mapped through ProfessionsConversion (CodeNum to CodeAlpha) and then
    ''' described from the EMPCD group. A non-numeric code is looked up directly.
    ''' CodeLangueCourrante is appended to the column name, so "FR" selects DescFR. The method
    ''' returns "---" when nothing matches.
    ''' </summary>
    Private Function GetProfessionDesc(ByRef CodeProf As String, ByRef CodeLangueCourrante As String) As String
        If IsNumeric(CodeProf) Then
            Return mdeltek.G_DBConnection.GetDataScalar("SELECT CodeCSIO.Desc" & CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO JOIN EvrorenPublic.ProfessionsConversion ON CodeCSIO.Code=ProfessionsConversion.CodeAlpha WHERE CodeCSIO.Groupe='EMPCD' AND ProfessionsConversion.CodeNum='" & EchapperValeurSql(CodeProf) & "';", "---")
        Else
            Return mdeltek.G_DBConnection.GetDataScalar("SELECT Desc" & CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPCD' AND CODE='" & EchapperValeurSql(CodeProf) & "';", "---")
        End If
    End Function
    ''' <summary>
    ''' Converts a numeric profession code to its alphabetic CodeCSIO code, giving an empty string
    ''' when there is no mapping. A non-numeric code is returned unchanged.
    ''' </summary>
    Private Function GetProfessionCode(ByRef CodeProf As String) As String
        If IsNumeric(CodeProf) Then
            Return mdeltek.G_DBConnection.GetDataScalar("SELECT CodeCSIO.Code FROM EvrorenPublic.CodeCSIO JOIN EvrorenPublic.ProfessionsConversion ON CodeCSIO.Code=ProfessionsConversion.CodeAlpha WHERE CodeCSIO.Groupe='EMPCD' AND ProfessionsConversion.CodeNum='" & EchapperValeurSql(CodeProf) & "';", String.Empty)
        Else
            Return CodeProf
        End If
    End Function

    ''' <summary>
    ''' Builds one creancier row for a vehicle. The name comes from the 5AOI segment, and the
    ''' address from the 9AOI that follows that segment's data block. If there is no such 9AOI, the
    ''' address columns stay unset. The row is added to tbCreancier only after every column is
    ''' filled.
    ''' </summary>
    Private Sub AjouterAutoCreancier(ByRef tbCreancier As DataTable, ByRef RowVehiclue As DataRow, ByRef un5AOI As cDownload.ld_5AOI, ByRef trans As cDownload, ByVal TypeCreancier As String, ByVal NoCreancier As Integer)

        Dim RowCreancier As DataRow = tbCreancier.NewRow
        RowCreancier("FKFicheClient") = RowVehiclue("FKFicheClient")
        RowCreancier("NoCreancier") = NoCreancier
        RowCreancier("NoPolice") = RowVehiclue("NoPolice")
        RowCreancier("VehNo") = RowVehiclue("VehNo")
        RowCreancier("DlDate") = RowVehiclue("DlDate")
        RowCreancier("DlSequence") = RowVehiclue("DlSequence")
        RowCreancier("actif") = "O"
        RowCreancier("DlRmk") = RowVehiclue("DlRmk")
        RowCreancier("RefCreancier") = ""
        RowCreancier("TypeCre") = TypeCreancier
        RowCreancier("CrNom") = un5AOI.INAME.NomComplet.Trim


        Dim Un9AOI As cDownload.ld_9AOI = trans.Get_9AOI_SuiteDE(un5AOI.SousEntete.DataBloc)
        If Not Un9AOI Is Nothing Then
            ' With a blank CITY, the city is taken from the joined address lines after a comma.
            ' Note that ADLN1 and ADLN2 are joined with no separator.
            If Un9AOI.CITY.ValueSans.Trim = "" Then
                Dim iPos As Integer
                Dim tmpAdresse As String
                tmpAdresse = (Un9AOI.ADLN1.ValueSans.Trim & Un9AOI.ADLN2.ValueSans.Trim)
                iPos = 1
                iPos = InStr(iPos, tmpAdresse, ",")
                If iPos > 0 AndAlso InStr(iPos, tmpAdresse, ",") > 0 Then
                    iPos = InStr(iPos, tmpAdresse, ",")
                End If
                ' Splits at the comma found above, with both parts trimmed and cut to 50
                ' characters. For example, "12 rue Principale,Laval" gives CrRue "12 rue
                ' Principale" and CrVille "Laval".
                If iPos > 0 Then
                    RowCreancier("CrRue") = Mid(Mid(tmpAdresse, 1, iPos - 1).Trim, 1, 50)
                    RowCreancier("CrVille") = Mid(Mid(tmpAdresse, iPos + 1).Trim, 1, 50)
                Else
                    ' With no comma at all, the whole text becomes the street. CrVille then gets
                    ' only ", " followed by the province, since CITY is blank.
                    RowCreancier("CrRue") = Mid(Un9AOI.ADLN1.ValueSans.Trim & Un9AOI.ADLN2.ValueSans.Trim, 1, 50)
                    RowCreancier("CrVille") = Un9AOI.CITY.ValueSans.Trim & ", " & Un9AOI.PROV.ValueSans.Trim
                End If
            Else

                RowCreancier("CrRue") = Mid(Un9AOI.ADLN1.ValueSans.Trim & Un9AOI.ADLN2.ValueSans.Trim, 1, 50)
                RowCreancier("CrVille") = Un9AOI.CITY.ValueSans.Trim & ", " & Un9AOI.PROV.ValueSans.Trim
            End If
            RowCreancier("CrCPostal") = Un9AOI.POSCD.ValueFormatterSans.Trim
        End If

        tbCreancier.Rows.Add(RowCreancier)

    End Sub
    ''' <summary>
    ''' The emplacement counterpart of AjouterAutoCreancier. The type goes into CrType rather than
    ''' TypeCre. The street joins the two address lines with a space and is trimmed and cut to 60
    ''' characters. The city is always "CITY, PROV", and no comma splitting is done.
    ''' </summary>
    Private Sub AjouterHabiCreancier(ByRef tbCreancier As DataTable, ByRef RowEmpl As DataRow, ByRef un5AOI As cDownload.ld_5AOI, ByRef trans As cDownload, ByVal TypeCreancier As Object, ByVal NoCreancier As Integer)


        Dim RowCreancier As DataRow = tbCreancier.NewRow
        RowCreancier("FKFicheClient") = RowEmpl("FKFicheClient")
        RowCreancier("NoCreancier") = NoCreancier
        RowCreancier("NoPolice") = RowEmpl("NoPolice")
        RowCreancier("NoEmplacement") = RowEmpl("NoEmplacement")
        RowCreancier("DlDate") = RowEmpl("DlDate")
        RowCreancier("DlSequence") = RowEmpl("DlSequence")
        RowCreancier("actif") = "O"
        RowCreancier("DlRmk") = RowEmpl("DlRmk")
        RowCreancier("RefCreancier") = ""
        RowCreancier("CrType") = TypeCreancier
        RowCreancier("CrNom") = un5AOI.INAME.NomComplet.Trim

        Dim Un9AOI As cDownload.ld_9AOI = trans.Get_9AOI_SuiteDE(un5AOI.SousEntete.DataBloc)
        If Not Un9AOI Is Nothing Then
            RowCreancier("CrRue") = Mid((Un9AOI.ADLN1.ValueSans.Trim & " " & Un9AOI.ADLN2.ValueSans.Trim).Trim, 1, 60)
            RowCreancier("CrVille") = Un9AOI.CITY.ValueSans.Trim & ", " & Un9AOI.PROV.ValueSans.Trim
            RowCreancier("CrCPostal") = Un9AOI.POSCD.ValueFormatterSans.Trim
        End If

        tbCreancier.Rows.Add(RowCreancier)


    End Sub



    ''' <summary>
    ''' The row is added to tbAutoAvenants before the FAQ columns are filled, so the returned row is
    ''' already in the table. The caller can keep editing it. FAQP takes the premium computed by the
    ''' caller.
    ''' </summary>
    Private Function AjouterAutoVehAvenant(ByRef tbAutoAvenants As DataTable, ByRef RowVehicule As DataRow, ByRef un6SAC As cDownload.ld_6SAC, ByRef tmpAmountPrem As Double, ByRef userOuvert As cEmployee) As DataRow

        Dim RowNew As DataRow = tbAutoAvenants.NewRow
        RowNew("FKFicheClient") = RowVehicule("FKFicheClient")
        RowNew("NoClient") = RowVehicule("NoClient")
        RowNew("NoPolice") = RowVehicule("NoPolice")
        RowNew("VehNo") = RowVehicule("VehNo")
        RowNew("DlDate") = RowVehicule("DlDate")
        RowNew("DlSequence") = RowVehicule("DlSequence")
        RowNew("actif") = "O"
        RowNew("DlRmk") = RowVehicule("DlRmk")

        tbAutoAvenants.Rows.Add(RowNew)


        RowNew("FAQ") = un6SAC.AUCOV.ValueSans.Trim

        If un6SAC.DESC.ValueSans.Trim <> "" Then
            ' FAQL is the first LMT1 value, " - ", then the description, cut to the column's
            ' MaxLength. For example, a limit of 1000000 with the description "Collision" gives
            ' "1000000 - Collision".
            RowNew("FAQL") = Mid(un6SAC.LMT1(0) & " - " & un6SAC.DESC.ValueSans.Trim, 1, tbAutoAvenants.Columns("FAQL").MaxLength)
        Else


            RowNew("FAQL") = Mid(un6SAC.LMT1(0) & " - " & mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='AUCOV' AND CODE='" & EchapperValeurSql(un6SAC.AUCOV.ValueSans.Trim) & "';", " "), 1, tbAutoAvenants.Columns("FAQL").MaxLength)
        End If

        RowNew("FAQP") = tmpAmountPrem
        RowNew("AvCode") = un6SAC.AUCOV.ValueSans.Trim

        Return RowNew

    End Function

    ''' <summary>
    ''' Unlike the auto version, this fills every column before Rows.Add. CodeAvenant keeps HACOV
    ''' untrimmed, while the CodeCSIO lookup uses the trimmed code.
    ''' </summary>
    Private Function AjouterHabiAvenant(ByRef tbHabiAvenants As DataTable, ByRef RowEmpl As DataRow, ByRef un6CVH As cDownload.ld_6CVH, ByRef userOuvert As cEmployee) As DataRow

        Dim RowNew As DataRow = tbHabiAvenants.NewRow
        RowNew("FKFicheClient") = RowEmpl("FKFicheClient")
        RowNew("NoClient") = RowEmpl("NoClient")
        RowNew("NoPolice") = RowEmpl("NoPolice")
        RowNew("NoEmplacement") = RowEmpl("NoEmplacement")

        RowNew("CodeAvenant") = un6CVH.HACOV.ValueSans

        If un6CVH.DESCR.ValueSans.Trim <> "" Then
            RowNew("Description") = un6CVH.DESCR.ValueSans.Trim
        Else
            RowNew("Description") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='HACOV' AND CODE='" & EchapperValeurSql(un6CVH.HACOV.ValueSans.Trim) & "';", " ")
        End If

        ' Limite, Prime and Franchise are set only when their fields carry data, so otherwise they
        ' stay at the column default. Franchise also requires numeric text and is converted with
        ' EvrorenCDec.
        If un6CVH.HALMT.AvecData Then RowNew("Limite") = un6CVH.HALMT(0)

        If un6CVH.FPREM.AvecData Then RowNew("Prime") = un6CVH.FPREM(0)
        If un6CVH.HADED.AvecData AndAlso IsNumeric(un6CVH.HADED.ValueSans) Then RowNew("Franchise") = EvrorenCDec(un6CVH.HADED.ValueSans)

        RowNew("DlDate") = RowEmpl("DlDate")
        RowNew("DlSequence") = RowEmpl("DlSequence")
        RowNew("actif") = "O"
        RowNew("DlRmk") = RowEmpl("DlRmk")

        tbHabiAvenants.Rows.Add(RowNew)

        Return RowNew

    End Function

    ''' <summary>
    ''' Rabais sets RAB=1/MAJ=0, and otherwise RAB=0/MAJ=1. RMMontant and Noval are always "0" for
    ''' vehicles. As with the vehicle avenant, the row is already in the table when it is returned.
    ''' </summary>
    Private Function AjouterAutoVehRabMaj(ByRef tbAutoRabMaj As DataTable, ByRef RowVehicule As DataRow, ByVal Rabais As Boolean, ByRef un6SAC As cDownload.ld_6SAC, ByRef userOuvert As cEmployee) As DataRow

        Dim RowANew As DataRow = tbAutoRabMaj.NewRow
        RowANew("FKFicheClient") = RowVehicule("FKFicheClient")
        RowANew("NoClient") = RowVehicule("NoClient")
        RowANew("NoPolice") = RowVehicule("NoPolice")
        RowANew("VehNo") = RowVehicule("VehNo")
        RowANew("DlDate") = RowVehicule("DlDate")
        RowANew("DlSequence") = RowVehicule("DlSequence")
        RowANew("actif") = "O"
        RowANew("DlRmk") = RowVehicule("DlRmk")

        tbAutoRabMaj.Rows.Add(RowANew)


        RowANew("RMC") = un6SAC.AUCOV.ValueSans.Trim

        If Rabais Then
            RowANew("RAB") = 1
            RowANew("MAJ") = 0
        Else
            RowANew("RAB") = 0
            RowANew("MAJ") = 1
        End If


        RowANew("RMMontant") = "0"
        RowANew("Noval") = "0"
        Dim tmpRMType As String
        ' A code starting with "Z" builds its type text from the rest of the code plus DESC, and
        ' takes its percentage from the first RATE value.
        If un6SAC.AUCOV.ValueSans.Trim.Substring(0, 1) = "Z" Then
            tmpRMType = Mid(un6SAC.AUCOV.ValueSans.Trim, 2) & " - " & un6SAC.DESC.ValueSans.Trim
            RowANew("RMPour") = un6SAC.RATE(0)
        Else
            tmpRMType = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='AUCOV' AND CODE='" & EchapperValeurSql(un6SAC.AUCOV.ValueSans.Trim) & "';", " ")
            RowANew("RMPour") = 0
            ' For other codes, the percentage comes from NUMV when NUMV is numeric. Otherwise the
            ' latest numeric RMPour stored for the same client, policy and code (highest
            ' DlSequence) is reused. Failing both, the value stays 0.
            If IsNumeric(un6SAC.NUMV.ValueSans) Then
                RowANew("RMPour") = un6SAC.NUMV.ValueSans.Trim
            Else
                Dim tmpRMPour As String
                ' The default "z" is non-numeric, so when no earlier row is found, the IsNumeric
                ' test below fails and RMPour is left at 0.
                tmpRMPour = mEvroren.G_DBConnection.GetDataScalar("SELECT RMPour FROM AutoRabMaj WHERE FKFicheClient=" & RowVehicule("FKFicheClient") & " AND NoPolice=" & RowVehicule("NoPolice") & " AND RMC='" & EchapperValeurSql(un6SAC.AUCOV.ValueSans.Trim) & "' AND RMPour REGEXP '^[0-9]+$' ORDER BY DlSequence DESC LIMIT 0,1;", "z")
                If IsNumeric(tmpRMPour) Then
                    RowANew("RMPour") = tmpRMPour
                End If
            End If
        End If
        RowANew("RMType") = Mid(tmpRMType, 1, tbAutoRabMaj.Columns("RMType").MaxLength).Trim
        ' Percentages outside ±100 are treated as scaled by 100, so 1500 becomes 15 and -2500
        ' becomes -25.
        If Not RowANew("RMPour").Equals(DBNull.Value) AndAlso (RowANew("RMPour") > 100.0 Or RowANew("RMPour") < -100.0) Then RowANew("RMPour") /= 100

        Return RowANew
    End Function

    ''' <summary>
    ''' The emplacement counterpart of AjouterAutoVehRabMaj. Its type text comes from DESCR or
    ''' CodeCSIO HACOV, and its amount comes from FPREM.
    ''' </summary>
    Private Function AjouterHabiRabMaj(ByRef tbHabiRabMaj As DataTable, ByRef RowEmpl As DataRow, ByVal Rabais As Boolean, ByRef un6CVH As cDownload.ld_6CVH, ByRef userOuvert As cEmployee) As DataRow

        Dim RowANew As DataRow = tbHabiRabMaj.NewRow
        RowANew("FKFicheClient") = RowEmpl("FKFicheClient")
        RowANew("NoClient") = RowEmpl("NoClient")
        RowANew("NoPolice") = RowEmpl("NoPolice")
        RowANew("NoEmplacement") = RowEmpl("NoEmplacement")
        RowANew("DlDate") = RowEmpl("DlDate")
        RowANew("DlSequence") = RowEmpl("DlSequence")
        RowANew("actif") = "O"
        RowANew("DlRmk") = RowEmpl("DlRmk")

        tbHabiRabMaj.Rows.Add(RowANew)

        RowANew("RMC") = un6CVH.HACOV.ValueSans.Trim

        If Rabais Then
            RowANew("RAB") = 1
            RowANew("MAJ") = 0
        Else
            RowANew("RAB") = 0
            RowANew("MAJ") = 1
        End If

        If un6CVH.DESCR.ValueSans.Trim <> "" Then
            RowANew("RMType") = un6CVH.DESCR.ValueSans.Trim
        Else
            RowANew("RMType") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='HACOV' AND CODE='" & EchapperValeurSql(un6CVH.HACOV.ValueSans.Trim) & "';", " ")
        End If

        RowANew("RMMontant") = "0"
        If un6CVH.FPREM.AvecData Then RowANew("RMMontant") = un6CVH.FPREM(0)

        RowANew("Noval") = "0"
        If IsNumeric(un6CVH.NOVAL.ValueSans) Then
            ' Prefixing "0" keeps the numeric value unchanged. Values above 2147483648 are divided
            ' by 10,000,000, so 25000000000 becomes 2500. Smaller values are stored as the raw
            ' text.
            If CLng(0 & un6CVH.NOVAL.ValueSans.Trim) > 2147483648 Then
                RowANew("Noval") = CDbl(un6CVH.NOVAL.ValueSans) / 10000000
            Else
                RowANew("Noval") = un6CVH.NOVAL.ValueSans
            End If
        End If

        ' When both fields carry data, RATE overrides HALMT. The same ±100 scaling as for vehicles
        ' is then applied.
        If un6CVH.HALMT.AvecData Then RowANew("RMPour") = un6CVH.HALMT(0)
        If un6CVH.RATE.AvecData Then RowANew("RMPour") = un6CVH.RATE(0)
        If Not RowANew("RMPour").Equals(DBNull.Value) AndAlso (RowANew("RMPour") > 100.0 Or RowANew("RMPour") < -100.0) Then RowANew("RMPour") /= 100

        Return RowANew
    End Function

End Module
End Namespace
