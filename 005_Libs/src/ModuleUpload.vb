' Builds the text of policy uploads from database rows, and copies stored files from the database
' to disk. GenererUploadHabi and GenererUploadAuto each read one proposal row and its child
' tables, create cDownload record objects and append them to lstTrans in output order. Each child
' record names its parent through SousEntete (GroupLevel, a four-digit Iteration and SetParent),
' and the list is turned into text once with GetDataCSIO. GetDownloadHabi instead parses a stored
' download, patches selected fields and serializes it again. TypeTransaction picks between
' default, N and RSA field values, and the private helpers at the end format dates, names, phone
' numbers, provinces and codes for all three builders.
Imports BelmeRen.mEvroren
Imports BelmeRen
Imports System.IO

Public Module ModuleUpload
    ''' <summary>
    ''' QC is the province code written whenever DetectProvince recognises a Québec spelling. It is
    ''' also written directly into the 2TRG, 6SAD, 6SAV and 9SAV records.
    ''' </summary>
    Private Const QC As String = "QC"
    Private Const QUEBEC As String = "QUEBEC"
    Private Const QUEBEC_ACCENT As String = "QUÉBEC"
    Private Const PQ As String = "PQ"
    ''' <summary>
    ''' Exact spellings that DetectProvince maps to QC once the input has been trimmed and
    ''' upper-cased. String.Empty is in the list, so a blank or missing province is sent as QC, not
    ''' as an empty code.
    ''' </summary>
    Private ListOfProvince As New List(Of String) From {String.Empty, QUEBEC, QUEBEC_ACCENT, PQ, QC}

    ''' <summary>
    ''' Copies one stored file out of the database to PathFileName. The chunk table name is built
    ''' from TableDate: a TableDate in month 3 selects a table whose name ends in the four-digit
    ''' year, an underscore and 03. The caller must pass the date the file was stored under, or the
    ''' lookup reads the wrong monthly table.
    ''' </summary>
    Public Sub GeteDoc(PathFileName As String, FKFile As Integer, TableDate As Date)
        Dim Tablename As String = "FilesSansPapierChunk" & TableDate.Year & "_" & TableDate.Month.ToString("00")
        ' GetFileFromBD returns the whole file as a MemoryStream. FKFile identifies the row within
        ' the monthly table chosen above.
        Dim strData As System.IO.MemoryStream = G_DBConnection.GetFileFromBD(FKFile, Tablename, Nothing, "")

        ' FileMode.Create replaces an existing file at PathFileName or creates a new one, so an
        ' earlier copy is overwritten rather than appended to.
        Using writestream As FileStream = New FileStream(PathFileName, FileMode.Create, FileAccess.Write)
            ' MemoryStream.WriteTo copies the entire buffer whatever the stream's current Position
            ' is, so the stream does not need to be rewound first.
            strData.WriteTo(writestream) ' write data from the memory stream to the file stream
            writestream.Close()
            strData.Close()
        End Using
    End Sub


    Private Sub empty(ByVal Args As Object)

    End Sub
#Region "HABI"

    ''' <summary>
    ''' Reloads a stored download by PKDownload, parses it into a cDownload and rewrites header,
    ''' routing and policy fields with the values GenererUploadHabi uses for RSA transactions, then
    ''' returns the text serialized again. The agency code goes into 1MHG.CNTNO, 2TRG.FTADD and
    ''' 5BPI.BACNO. The sender and receiver addresses go into 2TRG.ITADD and ITADD_1, and the origin
    ''' and destination message addresses into 1MHG.MSADD and MSADD_1.
    ''' </summary>
    Public Function GetDownloadHabi(PKDownload As Integer, CodeAgenceCourtier As String, InformalTransactionAddressSender As String, InformalTransactionAddressReceve As String,
                                lRec1MHG_MSADD_Ori As String, lRec1MHG_MSADD_Des As String) As String
        ' The stored download text is read as a single scalar from Downloads, with PKDownload
        ' placed in the SQL as a number.
        Dim Contenue As String = G_DBConnection.GetDataScalar("SELECT Contenue FROM Downloads where PKDownload =" & PKDownload)
        ' The cDownload constructor does the parsing. The code relies on the Get_ calls returning
        ' the same objects that GetDataCSIO serializes at the end, because it changes them and
        ' never adds them back to the list.
        Dim vCDownload As New cDownload(Contenue)

        Dim ld_1MHG As cDownload.ld_1MHG = vCDownload.Get_1MHG
        Dim ld_2TRG As cDownload.ld_2TRG = vCDownload.Get_2TRG
        Dim ld_5BPI As cDownload.ld_5BPI = vCDownload.Get_5BPI
        Dim ld_2TCG As cDownload.ld_2TCG = vCDownload.Get_2TCG

        ld_1MHG.CNTNO.CSIOValue = CodeAgenceCourtier
        ' MTRVL 92 and the other 1MHG values here match the RSA branch of the Avec1MHG block in
        ' both upload builders. Keep the three places in step when one of them changes.
        ld_1MHG.MTRVL.Value = 92
        ld_1MHG.SYSCD.Value = "CQRS"
        ld_1MHG.MSADD.CSIOValue = lRec1MHG_MSADD_Ori
        ld_1MHG.MSADD_1.CSIOValue = lRec1MHG_MSADD_Des
        ld_1MHG.MSRLV.CSIOValue = "    "
        ' MSQNO takes the millisecond part of the current time, so it is always a value from 0 to
        ' 999.
        ld_1MHG.MSQNO.Value = Date.Now.Millisecond
        ld_1MHG.SPCHD.CSIOValue = ""
        ld_1MHG.MSGRC.CSIOValue = ""
        ld_1MHG.ERRCD.CSIOValue = ""
        ld_1MHG.NRFNO.Value = ""
        ld_1MHG.NRSVD.Value = "N"


        ' These 2TRG assignments repeat the RSA branch of GenererUploadHabi, including the extra
        ' Svar entry added to m_lstChamp below.
        ld_2TRG.VERNO.CSIOValue = "A4"
        ld_2TRG.RESAL.CSIOValue = "3"
        ld_2TRG.FTADD.CSIOValue = CodeAgenceCourtier
        ld_2TRG.RTGCD.CSIOValue = "P"
        ld_2TRG.CBPUR.CSIOValue = "NBQ"
        ld_2TRG.TRFNC.CSIOValue = "NBQ"
        ld_2TRG.PCYCL.CSIOValue = "B"
        ld_2TRG.IMODE.CSIOValue = "R"
        ld_2TRG.SPLRO.Value = 0
        ld_2TRG.SFTLV.Value = "CQ"
        ld_2TRG.ITADD.Value = InformalTransactionAddressSender
        ld_2TRG.FTADD_1.Value = ""
        ld_2TRG.ITADD_1.Value = InformalTransactionAddressReceve
        ld_2TRG.SPHDL.Value = ""
        ld_2TRG.ORGRF.Value = "EVROREN"
        ld_2TRG.PROV.CSIOValue = ""
        ld_2TRG.RAMCD.CSIOValue = ""
        ld_2TRG.IBFLG.CSIOValue = " "
        ' Svar(" ", 44) is appended as the last entry of m_lstChamp, so the serialized 2TRG gets
        ' one more entry after its named fields.
        ld_2TRG.m_lstChamp.Add(New cDownload.Svar(" ", 44))

        ' Keeps the first ten characters of the parsed 2TCG and replaces everything after them
        ' with the fixed literal. The field list is then cleared so that SetData can re-parse the
        ' combined string, which means the record's fields now come from the new text and not from
        ' the old values. The Svar entry of 25 added next follows that text.
        Dim Str = ld_2TCG.GetCSIOValues.Substring(0, 10) + "020A41109521095301953029540195900959109591795920A49219592595932959339593795   00   00   00   00   00                         "
        ld_2TCG.m_lstChamp.Clear()
        ld_2TCG.SetData(Str)
        ld_2TCG.m_lstChamp.Add(New cDownload.Svar(" ", 25))

        ' The agency code goes into BACNO, and OPIDT is copied from the EFFDT already in the
        ' parsed record.
        ld_5BPI.BACNO.Value = CodeAgenceCourtier
        ld_5BPI.OPIDT.Value = ld_5BPI.EFFDT.Value

        ' Each 6HRU location record is adjusted. An empty SWPYR becomes four spaces, and a HACFC
        ' code whose last character is 9 is replaced by the steps below.
        For Each ld_6HRU In vCDownload.Get_6HRUs
            If ld_6HRU.SWPYR.AvecData = False Then ld_6HRU.SWPYR.CSIOValue = "    "

            ' For a code ending in 9, the query looks for another HabiEmplacements row with the
            ' same client, policy and postal code whose CodeFormule is different and has a second
            ' character other than 9. Only rows linked to this download through HabiProp are
            ' searched. Rows are ordered by client, policy, location and key, and the first match
            ' is taken. If nothing matches, GetDataScalar's default argument, the current value,
            ' is kept.
            If ld_6HRU.HACFC.Value.Last = "9" Then
                ld_6HRU.HACFC.Value = G_DBConnection.GetDataScalar("SELECT HE2.CodeFormule 
FROM HabiEmplacements AS HE1 
	JOIN HabiProp AS HP ON HE1.FKFicheClient=HP.FKFicheClient AND HE1.NoPolice=HP.NoPolice AND HP.FKDownload=" & PKDownload & " 
	LEFT JOIN HabiEmplacements AS HE2 ON HE1.FKFicheClient=HE2.FKFicheClient AND HE1.NoPolice=HE2.NoPolice  
	/*AND HE1.NoEmplacement=HE2.NoEmplacement */ AND HE1.CodeFormule <> HE2.CodeFormule AND HE1.CPostal=HE2.CPostal 
WHERE SUBSTR(HE1.CodeFormule,2,1)=9 AND SUBSTR(HE2.CodeFormule,2,1)<>9  
ORDER BY HE1.FKFicheClient,HE1.NoPolice,HE1.NoEmplacement, HE2.`PKHabiEmplacements` 
LIMIT 1;", ld_6HRU.HACFC.Value)
            End If
            ' If no replacement was found the code still ends in 9, so only its first character is
            ' kept and 2 is appended. For example, 19 becomes 12 and 09 becomes 02.
            If ld_6HRU.HACFC.Value.Last = "9" Then ld_6HRU.HACFC.Value = ld_6HRU.HACFC.Value.First & "2"
        Next

        ' ConvertirCodeProf returns a non-empty code unchanged and an empty one as an empty
        ' string. A blank result is then written as three spaces.
        Dim ld_5VELVOVO = vCDownload.Get_5VELVOVO
        ld_5VELVOVO.EMPCD.Value = ConvertirCodeProf(ld_5VELVOVO.EMPCD.Value)
        If ld_5VELVOVO.EMPCD.ValueSans.Trim = "" Then ld_5VELVOVO.EMPCD.Value = "   "

        Dim ld_5PPH As cDownload.ld_5PPH = vCDownload.Get_5PPH
        ' When ZZDEL holds no data, it takes the earliest DateEff in Operation for every client
        ' that has an Operation row for this download, formatted YYYYMMDD. If nothing usable comes
        ' back, CSIODate returns its default and the next line tries again.
        If ld_5PPH.ZZDEL.AvecData = False Then ld_5PPH.ZZDEL.CSIOValue = CSIODate(G_DBConnection.GetDataScalar("SELECT MIN(DateEff) FROM Operation WHERE FKClient IN (SELECT FKClient FROM Operation AS O WHERE O.FKDownload=" & PKDownload & ");"), "YYYYMMDD")
        ' Second fallback: ZZDEL takes the EFFDT of the 5BPI, also written as YYYYMMDD.
        If ld_5PPH.ZZDEL.AvecData = False Then ld_5PPH.ZZDEL.CSIOValue = CSIODate(ld_5BPI.EFFDT.Value, "YYYYMMDD")

        Return vCDownload.GetDataCSIO
    End Function

    ''' <summary>
    ''' Builds a complete HABL upload for one client, policy and download sequence from the HabiProp
    ''' row and the Habi tables linked to it. It returns an empty string unless exactly one HabiProp
    ''' row matches. Records are appended to vCDownload.lstTrans in output order, and each child's
    ''' SousEntete gives its level, a four-digit Iteration and its parent, so moving an Add changes
    ''' the structure of the result. The optional agency and address arguments are read only for
    ''' RSA.
    ''' </summary>
    Public Function GenererUploadHabi(noFicheClient As Long, noPolice As Integer, noSeq As Integer, TypeTransaction As TypeTransaction, Avec1MHG As Boolean, Optional CodeAgenceCourtier As String = "",
                                      Optional InformalTransactionAddressSender As String = "", Optional InformalTransactionAddressReceve As String = "",
                                      Optional lRec1MHG_MSADD_Ori As String = "", Optional lRec1MHG_MSADD_Des As String = "") As String
        Dim ContenueDownload = ""

        Dim vCDownload As New cDownload("")

        Dim ld_2TRG As cDownload.ld_2TRG
        Dim ld_2TCG As cDownload.ld_2TCG

        ' Every proposal-level value comes from this one row. dt2.Rows(0) is read throughout the
        ' method, including inside the location loop where it supplies the coverage dates.
        Dim dt2 As DataTable = G_DBConnection.GetDataTable("SELECT DateMAJ, DateEff, DateEch, AssNom, Rue, App, Ville, Province, CPostal, TelR, TelT, FAX, Reel, Polid," _
                                                               & " FKCieDetail, FA, FD, le, FKLangue, FKCieDetail, Naissance1, OldDteEch, OldAssCie, oldPolid, OldDteEch,CodeProfess1" _
                                                               & " FROM HabiProp" _
                                                               & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", False)
        ' With zero rows or several matching rows the proposal is ambiguous, so nothing is built
        ' and the caller gets an empty string.
        If dt2.Rows.Count <> 1 Then Return ""

        ' The default 2TRG values are set first. The RSA block below overwrites many of them, so
        ' for RSA the later assignment is the one sent.
        ld_2TRG = New cDownload.ld_2TRG(True)
        ld_2TRG.VERNO.CSIOValue = "98"
        ld_2TRG.SFTLV.CSIOValue = "EVROREN "
        ld_2TRG.TRIMG.CSIOValue = ""
        ld_2TRG.ATMLV.CSIOValue = "3"
        ld_2TRG.TRCAT.CSIOValue = "P "
        ld_2TRG.RTGCD.CSIOValue = "P"
        ld_2TRG.LOBRC.CSIOValue = "HABL "
        ld_2TRG.TRFNC.CSIOValue = "NBQ"
        ld_2TRG.PCYCL.CSIOValue = "B"
        ld_2TRG.IMODE.CSIOValue = "N"
        ld_2TRG.SPLRO.CSIOValue = ""
        ld_2TRG.ERPOP.CSIOValue = ""
        ld_2TRG.FTADD.CSIOValue = ""
        ld_2TRG.ITADD.CSIOValue = ""
        ld_2TRG.FTADD.CSIOValue = ""
        ld_2TRG.ITADD_1.CSIOValue = ""
        ld_2TRG.SPHDL.CSIOValue = ""
        ld_2TRG.ORGRF.CSIOValue = ""
        ld_2TRG.TRSEQ.Value = CDbl("1")
        ' TRDTE and EFFDT use the AYMMDD form, in which a year from 2000 onward is coded with a
        ' letter for its decade (see CSIODate).
        ld_2TRG.TRDTE.CSIOValue = CSIODate(dt2.Rows(0)("DateMAJ"), "AYMMDD")
        ld_2TRG.TRSEQ_1.Value = CDbl("1")
        ld_2TRG.ZZDEL.CSIOValue = ""
        ld_2TRG.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"), "AYMMDD")
        ld_2TRG.RESAL.CSIOValue = "3"
        ld_2TRG.CBPUR.CSIOValue = "NBQ"
        ld_2TRG.TSYNC.CSIOValue = ""
        ld_2TRG.FTADS.CSIOValue = ""
        ld_2TRG.FTADS_1.CSIOValue = ""
        ld_2TRG.PROV.CSIOValue = QC
        ld_2TRG.RAMCD.CSIOValue = ""
        ld_2TRG.IBFLG.CSIOValue = "Y"

        ' For RSA, the version, routing and address fields are overwritten with fixed or
        ' caller-supplied values and one Svar entry is appended. These are the same changes
        ' GetDownloadHabi makes to a stored download.
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ld_2TRG.VERNO.CSIOValue = "A4"
            ld_2TRG.RESAL.CSIOValue = "3"
            ld_2TRG.FTADD.CSIOValue = CodeAgenceCourtier
            ld_2TRG.RTGCD.CSIOValue = "P"
            ld_2TRG.CBPUR.CSIOValue = "NBQ"
            ld_2TRG.TRFNC.CSIOValue = "NBQ"
            ld_2TRG.PCYCL.CSIOValue = "B"
            ld_2TRG.IMODE.CSIOValue = "R"
            ld_2TRG.SPLRO.Value = 0
            ld_2TRG.SFTLV.Value = "CQ"
            ld_2TRG.ITADD.Value = InformalTransactionAddressSender
            ld_2TRG.FTADD_1.Value = ""
            ld_2TRG.ITADD_1.Value = InformalTransactionAddressReceve
            ld_2TRG.SPHDL.Value = ""
            ld_2TRG.ORGRF.Value = "EVROREN"
            ld_2TRG.PROV.CSIOValue = ""
            ld_2TRG.RAMCD.CSIOValue = ""
            ld_2TRG.IBFLG.CSIOValue = " "
            ld_2TRG.m_lstChamp.Add(New cDownload.Svar(" ", 44))
        End If
        ' 2TRG is the first record in the list. Only the optional 1MHG header inserted at position
        ' 0 at the end can come before it.
        vCDownload.lstTrans.Add(ld_2TRG)

        ' The default 2TCG holds pairs of codes and versions. For RSA it is rebuilt from a fixed
        ' literal, and only the first ten characters produced by these assignments are kept.
        ld_2TCG = New cDownload.ld_2TCG(True)
        ld_2TCG.STVNO.CSIOValue = "020"
        ld_2TCG.VERNO.CSIOValue = "98"
        ld_2TCG.TCG03.CSIOValue = "301"
        ld_2TCG.TCG04.CSIOValue = "98"
        ld_2TCG.TCG05.CSIOValue = "302"
        ld_2TCG.TCG06.CSIOValue = "98"
        ld_2TCG.TCG07.CSIOValue = "900"
        ld_2TCG.TCG08.CSIOValue = "98"
        ld_2TCG.TCG09.CSIOValue = "920"
        ld_2TCG.TCG10.CSIOValue = "98"
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            Dim Str = ld_2TCG.GetCSIOValues.Substring(0, 10) + "020A41109521095301953029540195900959109591795920A49219592595932959339593795   00   00   00   00   00                         "
            ld_2TCG.m_lstChamp.Clear()
            ' SetData re-parses the combined text into the emptied field list. The ten preserved
            ' characters must therefore stay in front of the literal.
            ld_2TCG.SetData(Str)
            ld_2TCG.m_lstChamp.Add(New cDownload.Svar(" ", 25))
        End If
        vCDownload.lstTrans.Add(ld_2TCG)

        ' 5BIS is the root of the record hierarchy. It has no SetParent call, and 6SAP, 5BPI and
        ' 5VELVOVO are parented to it.
        Dim ld_5BIS = New cDownload.ld_5BIS(True)
        ld_5BIS.SousEntete.GroupLevel = "B1"
        ld_5BIS.SousEntete.Iteration = "0001"
        ' Both branches below replace this first INAME value, so it only serves as a starting
        ' value.
        ld_5BIS.INAME.CSIOValue = "I        " & dt2.Rows(0)("AssNom").ToString

        ' With a comma, the text after the first space fills the 16-wide slot and the text before
        ' it fills the 20-wide slot, with 11 spaces between them. For ABC, DEF, the comma becomes
        ' a space giving ABC  DEF, and the first space of the original is at position 5. Right(…,
        ' 8−5) yields DEF and Trim(Left(…, 5)) yields ABC. The driver code in GenererUploadAuto
        ' splits names the same way, storing the part before the comma as Nom.
        If InStr(1, dt2.Rows(0)("AssNom").ToString, ",") > 0 Then
            ld_5BIS.INAME.CSIOValue = "I        " & CSIOPadStr("Right", Right(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), Len(dt2.Rows(0)("AssNom").ToString) - InStr(1, dt2.Rows(0)("AssNom").ToString, " ")), " ", 16) _
                                                       & CSIOPadStr("Right", " ", " ", 11) _
                                                       & CSIOPadStr("Right", Trim(Left(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), InStr(1, dt2.Rows(0)("AssNom").ToString, " "))), " ", 20)
        Else
            ' Without a comma the order is reversed. For DEF ABC the first space is at position 4,
            ' so DEF fills the 16-wide slot and ABC the 20-wide one. A name with no space gives
            ' InStr 0, which leaves the 16-wide slot blank and puts the whole name in the 20-wide
            ' slot.
            ld_5BIS.INAME.CSIOValue = "I        " & CSIOPadStr("Right", Trim(Left(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), InStr(1, dt2.Rows(0)("AssNom").ToString, " "))), " ", 16) _
                                                        & CSIOPadStr("Right", " ", " ", 11) _
                                                        & CSIOPadStr("Right", Right(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), Len(dt2.Rows(0)("AssNom").ToString) - InStr(1, dt2.Rows(0)("AssNom").ToString, " ")), " ", 20)

        End If
        ' Question marks are blanked after the name is assembled, so a ? in the stored name never
        ' reaches the output.
        ld_5BIS.INAME.CSIOValue = ld_5BIS.INAME.CSIOValue.Replace("?", " ")

        ld_5BIS.IIDCO.CSIOValue = ""
        ' IIDAG joins the client and policy numbers: client 123 and policy 4 give C123P4. Str puts
        ' a leading space in front of a positive number, and Trim removes it.
        ld_5BIS.IIDAG.CSIOValue = "C" & Trim(Str(noFicheClient)) & "P" & noPolice & ""
        ld_5BIS.LECD.CSIOValue = "OT"
        ' When the ID in Licences is 2, the split layout is replaced by T followed by the raw name
        ' padded to 59 characters, 60 in all. The 60-space value written first is overwritten on
        ' the next line. The scalar default -1 covers an empty Licences table.
        If G_DBConnection.GetDataScalar("SELECT ID FROM Licences;", "-1") = 2 Then
            ld_5BIS.INAME.CSIOValue = " ".PadRight(60, " ")
            ld_5BIS.INAME.CSIOValue = "T" + dt2.Rows(0)("AssNom").ToString().PadRight(59, " ")
        End If
        If TypeTransaction = Libs.TypeTransaction.RSA Then ld_5BIS.LECD.CSIOValue = "IN"
        vCDownload.lstTrans.Add(ld_5BIS)

        Dim ld_9BIS = New cDownload.ld_9BIS(True)
        ld_9BIS.SousEntete.GroupLevel = "B1"
        ld_9BIS.SousEntete.Iteration = "0001"
        ' The mailing address goes into 9BIS. extraireVille removes a ", QC" or ", PQ" suffix from
        ' the city, DetectProvince normalizes the province, spaces are stripped from the postal
        ' code, and CSIOEpurerNombre keeps only the digits of the phone and fax numbers.
        ld_9BIS.ADLN1.CSIOValue = dt2.Rows(0)("Rue").ToString
        ld_9BIS.ADLN2.CSIOValue = dt2.Rows(0)("App").ToString.Trim
        ld_9BIS.CITY.CSIOValue = extraireVille(dt2.Rows(0)("Ville").ToString)
        ld_9BIS.PROV.CSIOValue = DetectProvince(dt2.Rows(0)("Province").ToString)
        ld_9BIS.POSCD.CSIOValue = dt2.Rows(0)("CPostal").ToString.Replace(" ", "")
        ld_9BIS.PHONE.CSIOValue = CSIOEpurerNombre(dt2.Rows(0)("TelR").ToString)
        ld_9BIS.PHONE_1.CSIOValue = CSIOEpurerNombre(dt2.Rows(0)("TelT").ToString)
        ld_9BIS.TWNCD.CSIOValue = ""
        ld_9BIS.FAX.CSIOValue = CSIOEpurerNombre(dt2.Rows(0)("FAX").ToString)
        ld_9BIS.TYPBS.CSIOValue = ""
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ld_9BIS.CNTRY.Value = "CA"
        End If

        vCDownload.lstTrans.Add(ld_9BIS)

        ' The Habi builder adds 6SAP only for N transactions, while GenererUploadAuto adds it for
        ' both N and RSA.
        If TypeTransaction = Libs.TypeTransaction.N Then
            Dim ld_6SAP As New cDownload.ld_6SAP(True)
            ld_6SAP.SousEntete.GroupLevel = "B2"
            ld_6SAP.SousEntete.Iteration = "0001"
            ld_6SAP.SousEntete.SetParent(ld_5BIS)
            ' Reel is compared as upper-case text. OUI, YES, 1 or -1 give Y, and NON, NO or 0 give
            ' N. Anything else gives ?, including an empty value or DBNull, whose ToString is
            ' empty.
            If dt2.Rows(0)("Reel").ToString.ToUpper = "OUI" Or dt2.Rows(0)("Reel").ToString.ToUpper = "YES" Or dt2.Rows(0)("Reel").ToString.ToUpper = "1" Or dt2.Rows(0)("Reel").ToString.ToUpper = "-1" Then
                ld_6SAP.ROIND.CSIOValue = "Y"
            ElseIf dt2.Rows(0)("Reel").ToString.ToUpper = "NON" Or dt2.Rows(0)("Reel").ToString.ToUpper = "NO" Or dt2.Rows(0)("Reel").ToString.ToUpper = "0" Then
                ld_6SAP.ROIND.CSIOValue = "N"
            Else
                ld_6SAP.ROIND.CSIOValue = "?"
            End If
            vCDownload.lstTrans.Add(ld_6SAP)
        End If

        ' 5BPI holds the policy fields and is parented to 5BIS. 5OIC, 5PPH, 5LAG and 5LHG records
        ' are parented to it in turn.
        Dim ld_5BPI = New cDownload.ld_5BPI(True)
        ld_5BPI.SousEntete.GroupLevel = "F1"
        ld_5BPI.SousEntete.Iteration = "0001"
        ld_5BPI.SousEntete.SetParent(ld_5BIS)
        ' POLNO takes the proposal's Polid. RSA empties it further down.
        ld_5BPI.POLNO.CSIOValue = dt2.Rows(0)("Polid").ToString
        ld_5BPI.BACNO.CSIOValue = ""
        ld_5BPI.COCD.CSIOValue = "OT3"
        ld_5BPI.LOBCD.CSIOValue = "HABL"
        ld_5BPI.LOBSC.CSIOValue = ""

        ' Only one CodeFormule is read, whichever of this proposal's location rows GetDataScalar
        ' returns, and its first character picks LOBSC. For example, a code starting with 2 gives
        ' COND. An empty result gives OTHR.
        Dim QFm = G_DBConnection.GetDataScalar("SELECT CodeFormule FROM HabiEmplacements WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", "").ToString
        If QFm.Length >= 1 Then
            Select Case QFm.Substring(0, 1)
                Case 0
                    ld_5BPI.LOBSC.CSIOValue = "HOME"
                Case 1
                    ld_5BPI.LOBSC.CSIOValue = "TENA"
                Case 2
                    ld_5BPI.LOBSC.CSIOValue = "COND"
                Case 3
                    ld_5BPI.LOBSC.CSIOValue = "MOBL"
                Case 4
                    ld_5BPI.LOBSC.CSIOValue = "SEAS"
                Case 5
                    ld_5BPI.LOBSC.CSIOValue = "SEAS"
                Case 6
                    ld_5BPI.LOBSC.CSIOValue = "FIRE"
                Case 7
                    ld_5BPI.LOBSC.CSIOValue = "OTHR"
                Case 8
                    ld_5BPI.LOBSC.CSIOValue = "FIRE"
                Case 9
                    ld_5BPI.LOBSC.CSIOValue = "OTHR"
                Case Else
                    ld_5BPI.LOBSC.CSIOValue = "OTHR"
            End Select

        Else
            ld_5BPI.LOBSC.CSIOValue = "OTHR"
        End If
        ' RSA leaves LOBSC empty whatever the formule code is.
        If (TypeTransaction = Libs.TypeTransaction.RSA) Then
            ld_5BPI.LOBSC.Value = ""
        End If


        ' EFFDT and EXPDT use the default AYMMDD form. A DBNull, non-date or g_DateNull value
        ' becomes six spaces.
        ld_5BPI.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))

        ld_5BPI.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
        ld_5BPI.PRDSC.CSIOValue = ""
        ld_5BPI.OPIDT.CSIOValue = ""
        ld_5BPI.RTERM.CSIOValue = ""
        ld_5BPI.FPREM.CSIOValue = ""
        ld_5BPI.CPREM.CSIOValue = ""
        ' Looks for a policy of the same client and company with class A and status code N.
        ' GetDataScalar returns -1 when none is found, and any PoliceNum of 1 or more sets OTINS
        ' to Y.
        Dim QtitSem As Integer = G_DBConnection.GetDataScalar("SELECT PoliceNum FROM (Polices LEFT JOIN Classes ON Polices.FKClasse = Classes.PKClasse) LEFT JOIN lstStatusPolice ON Polices.FKStatusPolice = lstStatusPolice.PKStatusPolice WHERE Polices.FKFicheClient=" & noFicheClient & " AND Polices.FKCie='" & dt2.Rows(0)("FKCieDetail").ToString & "' AND Classes.Classe='A' AND lstStatusPolice.Code='N'", -1)
        If QtitSem < 1 Then ld_5BPI.OTINS.CSIOValue = "N" Else ld_5BPI.OTINS.CSIOValue = "Y"

        ld_5BPI.SGNBY.CSIOValue = ""
        ld_5BPI.STERM.CSIOValue = ""
        ld_5BPI.BLMCD.CSIOValue = ""
        ' FA takes precedence over FD, and when neither is set the value is ?. Both columns go
        ' through CBool, so they must hold values that CBool can convert.
        If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
            If CBool(dt2.Rows(0)("FA")) Then
                ld_5BPI.BLMCD.CSIOValue = "A"
            ElseIf CBool(dt2.Rows(0)("FD")) Then
                ld_5BPI.BLMCD.CSIOValue = "P"
            Else
                ld_5BPI.BLMCD.CSIOValue = "?"
            End If
        End If

        ld_5BPI.PAYOR.CSIOValue = ""
        ' FKLangue is cast to e_LangueCode and only the first character of the resulting name is
        ' kept. An empty FKLangue is treated as 0. RSA later forces F.
        ld_5BPI.LANCD.CSIOValue = CType(IIf(dt2.Rows(0)("FKLangue").ToString = "", 0, dt2.Rows(0)("FKLangue").ToString), e_LangueCode).ToString.Substring(0, 1)
        ld_5BPI.RSBND.CSIOValue = ""
        ld_5BPI.DHCD.CSIOValue = ""
        ld_5BPI.MULIN.CSIOValue = "0"
        ld_5BPI.GRPNO.CSIOValue = ""
        ld_5BPI.COCD_1.CSIOValue = "OT3"
        ld_5BPI.INSCA.CSIOValue = ""
        ld_5BPI.PRINS.CSIOValue = ""



        ' The company's code replaces the OT3 placeholder in both COCD fields, padded on the right
        ' to six characters. ? is the scalar default meaning no company was found, and in that
        ' case OT3 stays.
        If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
            Dim vCode As String = G_DBConnection.GetDataScalar("SELECT Cies.Code FROM CieDetails LEFT JOIN Cies ON CieDetails.FKCie = Cies.PKCie WHERE PKCieDetail=" & dt2.Rows(0)("FKCieDetail").ToString & ";", "?")

            If vCode <> "?" Then
                ld_5BPI.COCD.CSIOValue = vCode.PadRight(6, " ")
                ld_5BPI.COCD_1.CSIOValue = vCode.PadRight(6, " ")
            End If
        End If

        ' RSA overrides for the agency code, billing, payer, language and other codes, an empty
        ' POLNO, and OPIDT copied from EFFDT. They run after the N/RSA blocks above, so they
        ' replace the values computed there.
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ld_5BPI.BACNO.Value = CodeAgenceCourtier
            ld_5BPI.BLMCD.Value = "P"
            ld_5BPI.PAYOR.Value = "IN"
            ld_5BPI.LANCD.Value = "F"
            ld_5BPI.RSBND.Value = "?"
            ld_5BPI.DHCD.Value = "C"
            ld_5BPI.MULIN.Value = "?"
            ld_5BPI.POLNO.Value = ""
            ld_5BPI.OPIDT.Value = ld_5BPI.EFFDT.Value
        End If
        vCDownload.lstTrans.Add(ld_5BPI)
        ' Ajout5OIC parents its records on cContenu.Get_5BPI, so it is called only after ld_5BPI
        ' is in the list. Its records follow 5BPI in the output.
        Ajout5OIC(TypeTransaction, noFicheClient, noPolice, vCDownload)

        ' 5VELVOVO holds the insured's birth date and, for RSA, the profession code. It is a child
        ' of 5BIS.
        Dim ld_5VELVOVO = New cDownload.ld_5VELVOVO(True)
        ld_5VELVOVO.SousEntete.GroupLevel = "B2"
        ld_5VELVOVO.SousEntete.Iteration = "0001"
        ld_5VELVOVO.SousEntete.SetParent(ld_5BIS)
        ld_5VELVOVO.BIRDT.SetValue = dt2.Rows(0)("Naissance1")
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ' For RSA, a Naissance1 that is not a date, or that equals g_DateNull, is replaced by
            ' the DateNaissance of the client linked through Polices.FKAssure for this client and
            ' policy number.
            If IsDate(dt2.Rows(0)("Naissance1")) = False OrElse CDate(dt2.Rows(0)("Naissance1")) = g_DateNull Then
                ld_5VELVOVO.BIRDT.SetValue = G_DBConnection.GetDataScalar("SELECT C.DateNaissance FROM Clients AS C JOIN Polices AS P ON P.FKAssure = C.PKClient WHERE P.FKFicheCLient=" & noFicheClient & " AND P.PoliceNum=" & noPolice & ";")
            End If
            ' For RSA the profession code goes through ConvertirCodeProf, and an empty result is
            ' written as ???, so the field is never blank.
            ld_5VELVOVO.EMPCD.Value = ConvertirCodeProf(dt2.Rows(0)("CodeProfess1").ToString)
            If ld_5VELVOVO.EMPCD.ValueSans.Trim() = "" Then
                ld_5VELVOVO.EMPCD.Value = "???"
            End If
        End If
        vCDownload.lstTrans.Add(ld_5VELVOVO)
        ' A 5PPH holding OldAssCie, oldPolid and OldDteEch is added only for N or RSA, and only
        ' when OldDteEch is later than g_DateNull. It is parented to 5BPI.
        If (TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA) AndAlso dt2.Rows(0)("OldDteEch") > g_DateNull Then
            Dim ld_5PPH As New cDownload.ld_5PPH(True)

            With ld_5PPH
                .SousEntete.GroupLevel = "F2"
                .SousEntete.Iteration = "0001"
                .SousEntete.SetParent(ld_5BPI)
                .COCD.CSIOValue = " "
                .CONME.CSIOValue = dt2.Rows(0)("OldAssCie").ToString
                .POLNO.CSIOValue = dt2.Rows(0)("oldPolid").ToString
                .PPCD.CSIOValue = ""
                .PTIND.CSIOValue = ""
                .EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("OldDteEch"))
                .CLMRT.CSIOValue = ""
                .ZZDEL.CSIOValue = ""
                .LOBCD.CSIOValue = ""
                .PPTCD.CSIOValue = ""
                .INSD2.CSIOValue = ""
            End With
            vCDownload.lstTrans.Add(ld_5PPH)
        End If

        ' noLAG numbers the locations from 1 in row order. The same number goes into the 5LAG and
        ' 6HRU Iteration, FXID4 and COMNO, so all records of a location share one index.
        Dim noLAG As Integer = 0
        'Emplacement Adresses
        Dim dt1 As DataTable = G_DBConnection.GetDataTable("SELECT * FROM HabiEmplacements" _
                                                               & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", False)
        ' For each HabiEmplacements row of the proposal, the loop emits in order a 5LAG, its 6HRU,
        ' the coverage 6CVH records, the floater 6PPS records, the HabiRabMaj and HabiAvenants
        ' 6CVH records, and the 5LHG claim records. Each record is appended as soon as it is
        ' built, so everything for one location is grouped together.
        For Each dr1 As DataRow In dt1.Rows
            noLAG = noLAG + 1

            Dim ld_5LAG = New cDownload.ld_5LAG(True)
            ld_5LAG.SousEntete.GroupLevel = "L1"
            ld_5LAG.SousEntete.Iteration = noLAG.ToString("0000")
            ld_5LAG.SousEntete.SetParent(ld_5BPI)
            ld_5LAG.FXID4.Value = CInt(noLAG)
            ' The street is split at 30 characters. A 45-character street puts characters 1 to 30
            ' in ADLN1 and 31 to 45 in ADLN2, while a street of 30 characters or fewer leaves
            ' ADLN2 empty.
            ld_5LAG.ADLN1.CSIOValue = Mid(dr1("Rue").ToString, 1, 30)
            If Len(dr1("Rue").ToString) > 30 Then
                ld_5LAG.ADLN2.CSIOValue = Mid(dr1("Rue").ToString, 31)
            Else
                ld_5LAG.ADLN2.Value = ""
            End If
            ld_5LAG.CITY.CSIOValue = dr1("Ville").ToString
            ld_5LAG.PROV.CSIOValue = DetectProvince(dr1("Province").ToString.ToUpper)

            ld_5LAG.POSCD.CSIOValue = dr1("CPostal").ToString.Replace(" ", "").ToUpper
            ld_5LAG.TWNCD.CSIOValue = dr1("CodeMuni").ToString
            ld_5LAG.COMNO.Value = CInt(noLAG)
            vCDownload.lstTrans.Add(ld_5LAG)


            Dim ld_6HRU = New cDownload.ld_6HRU(True)
            ld_6HRU.SousEntete.GroupLevel = "R1"
            ld_6HRU.SousEntete.Iteration = noLAG.ToString("0000")
            ld_6HRU.SousEntete.SetParent(ld_5LAG)
            ld_6HRU.HRU01.CSIOValue = dr1("CodeFormule").ToString
            ld_6HRU.HRU02.CSIOValue = dr1("CodeRevetement").ToString
            ld_6HRU.HRU03.CSIOValue = dr1("AnneeConst").ToString
            ld_6HRU.HRU04.CSIOValue = dr1("NbFamille").ToString
            ld_6HRU.HRU06.SetValue = dr1("CoutRemplacement")
            ld_6HRU.HRU07.CSIOValue = dr1("CodeBatiment").ToString
            ld_6HRU.HRU08.CSIOValue = dr1("CodeAffectation").ToString
            ' Some CodeFormule values are sent under a different HRU01 code. For example, 06 is
            ' sent as 05, 19 as 15, 49 as 41 and 90 as 89. Codes not listed keep the value set
            ' just above.
            Select Case dr1("CodeFormule").ToString
                Case "06", "07", "09", "0A", "0B", "0C"
                    ld_6HRU.HRU01.CSIOValue = "05"
                Case "16", "19", "1A"
                    ld_6HRU.HRU01.CSIOValue = "15"
                Case "42", "49", "44", "4B", "45"
                    ld_6HRU.HRU01.CSIOValue = "41"
                Case "3B", "39"
                    ld_6HRU.HRU01.CSIOValue = "35"
                Case "28", "29", "2A", "2D"
                    ld_6HRU.HRU01.CSIOValue = "22"
                Case "82", "83", "84", "85", "87", "88"
                    ld_6HRU.HRU01.CSIOValue = "89"
                Case "90"
                    ld_6HRU.HRU01.CSIOValue = "89"
            End Select
            ld_6HRU.HRU08.CSIOValue = dr1("CodeAffectation").ToString
            ld_6HRU.HRU10.CSIOValue = dr1("Territoire").ToString
            ld_6HRU.HRU12A.CSIOValue = dr1("CodeBF").ToString
            ld_6HRU.HRU14A.CSIOValue = dr1("CodePompier").ToString
            ' RSA sets RMCD to a single space.
            If TypeTransaction = Libs.TypeTransaction.RSA Then ld_6HRU.RMCD.Value = " "
            ld_6HRU.HRU20.CSIOValue = dr1("CodeIncendie").ToString
            ld_6HRU.HRU21.CSIOValue = dr1("CodeVoleur").ToString
            ld_6HRU.HRU22.CSIOValue = dr1("NbDetecteur").ToString
            ' Only the exact value X in Extincteur gives Y. Any other value, including an empty
            ' one, gives N.
            If dr1("Extincteur").ToString <> "X" Then
                ld_6HRU.HRU23.CSIOValue = "N"
            Else
                ld_6HRU.HRU23.CSIOValue = "Y"
            End If


            ld_6HRU.HRU25.CSIOValue = dr1("ProfondeurPiscine").ToString
            ' The four renovation fields go through ConvertirRenovationUL, which turns a
            ' five-character value (one character followed by a year) into three characters using
            ' the decade letter.
            ld_6HRU.HRU26.CSIOValue = ConvertirRenovationUL(dr1("RenovElectricite").ToString)
            ld_6HRU.HRU27.CSIOValue = ConvertirRenovationUL(dr1("RenovPlomberie").ToString)
            ld_6HRU.HRU28.CSIOValue = ConvertirRenovationUL(dr1("RenovChauffage").ToString)
            ld_6HRU.HRU29.CSIOValue = dr1("CodeChauffPrinc").ToString
            ld_6HRU.HRU30.CSIOValue = dr1("CodeEnergiePrinc").ToString
            ld_6HRU.HRU32.CSIOValue = ConvertirRenovationUL(dr1("RenovToiture").ToString)
            ld_6HRU.HRU36.CSIOValue = dr1("CodeChauffSec").ToString
            ld_6HRU.HRU37.CSIOValue = dr1("CodeEnergieSec").ToString

            ld_6HRU.HRU50.CSIOValue = dr1("EmperageTypeCode").ToString
            ld_6HRU.HRU66.CSIOValue = dr1("FillageTypeCode").ToString
            ld_6HRU.HRU49.CSIOValue = dr1("DisjoncteurTypeCode").ToString
            vCDownload.lstTrans.Add(ld_6HRU)

            ''FOR BESOIN GARANTIE
            Dim noCVH As Integer = 0

            'Tableau de garanties au niveau des emplacements
            Dim ld_6CVH = New cDownload.ld_6CVH(True)
            ' noCVH restarts at 0 for each location. The first 6CVH under each 6HRU therefore has
            ' Iteration 0001, and every later coverage, FREEZ floater, HabiRabMaj record and
            ' HabiAvenants record continues the same count.
            noCVH = noCVH + 1
            ld_6CVH.SousEntete.GroupLevel = "W1"
            ld_6CVH.SousEntete.Iteration = noCVH.ToString("0000")
            ld_6CVH.SousEntete.SetParent(ld_6HRU)
            ' Val reads only the leading digits. So 0A gives 0 and falls to Case Else (DWELL), 15
            ' gives PPTC, 81 gives DWELL, and 80 or 82 to 89 give THFTX.
            Select Case Val(dr1("CodeFormule").ToString)
                Case 1 To 9
                    ld_6CVH.HACOV.CSIOValue = "DWELL"
                Case 11 To 19
                    ld_6CVH.HACOV.CSIOValue = "PPTC"
                Case 21 To 29
                    ld_6CVH.HACOV.CSIOValue = "PPTC"
                Case 81
                    ld_6CVH.HACOV.CSIOValue = "DWELL"
                Case 80, 82 To 89
                    ld_6CVH.HACOV.CSIOValue = "THFTX"
                Case Else
                    ld_6CVH.HACOV.CSIOValue = "DWELL"
            End Select
            ld_6CVH.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
            ld_6CVH.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
            ld_6CVH.FPREM.SetValue = dr1("Prime")
            ld_6CVH.HALMT.SetValue = dr1("Batiment")
            ' The deductible is written as five digits, so 500 becomes 00500, in HADED_1. For RSA
            ' the same value goes into HADED and HADED_1 is emptied.
            ld_6CVH.HADED_1.CSIOValue = EvrorenCDec(dr1("Franchise")).ToString("00000")
            If TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_6CVH.HADED.CSIOValue = EvrorenCDec(dr1("Franchise")).ToString("00000")
                ld_6CVH.HADED_1.Value = ""
            End If
            vCDownload.lstTrans.Add(ld_6CVH)

            'Vérifier si on Répondant Civil
            If Val(dr1("RespCivile").ToString) > 0 Then
                ' Each optional coverage in this block is emitted only when Val of its column is
                ' positive. It gets premium 0, the column as its limit and the next noCVH as its
                ' Iteration. An empty or non-numeric column gives Val 0 and no record.
                Dim ld_6CVH1 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH1.SousEntete.GroupLevel = "W1"
                ld_6CVH1.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH1.SousEntete.SetParent(ld_6HRU)
                ld_6CVH1.HACOV.CSIOValue = "PL"
                ld_6CVH1.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH1.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH1.FPREM.Value = 0
                ld_6CVH1.HALMT.SetValue = dr1("RespCivile")
                vCDownload.lstTrans.Add(ld_6CVH1)
            End If

            'Vérifier si FraisSubsistance
            If Val(dr1("FraisSubsistance").ToString) > 0 Then
                Dim ld_6CVH2 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH2.SousEntete.GroupLevel = "W1"
                ld_6CVH2.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH2.SousEntete.SetParent(ld_6HRU)
                ld_6CVH2.HACOV.CSIOValue = "ALVE"
                ld_6CVH2.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH2.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH2.FPREM.Value = 0
                ld_6CVH2.HALMT.SetValue = dr1("FraisSubsistance")
                vCDownload.lstTrans.Add(ld_6CVH2)
            End If

            'Verifier si Contenu. 
            If Val(dr1("Contenu").ToString) > 0 Then
                Dim ld_6CVH3 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH3.SousEntete.GroupLevel = "W1"
                ld_6CVH3.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH3.SousEntete.SetParent(ld_6HRU)
                ld_6CVH3.HACOV.CSIOValue = "PP"
                ld_6CVH3.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH3.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH3.FPREM.Value = 0
                ld_6CVH3.HALMT.SetValue = dr1("Contenu")
                ' The Contenu coverage is the only one here that also sets TYPOF, to RC.
                ld_6CVH3.TYPOF.CSIOValue = "RC"
                vCDownload.lstTrans.Add(ld_6CVH3)
            End If


            'REMPLACEMENT (GUARR)
            If Val(dr1("CoutRemplacement").ToString) > 0 Then
                Dim ld_6CVH4 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH4.SousEntete.GroupLevel = "W1"
                ld_6CVH4.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH4.SousEntete.SetParent(ld_6HRU)
                ld_6CVH4.HACOV.CSIOValue = "GUARR"
                ld_6CVH4.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH4.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH4.FPREM.Value = 0
                ld_6CVH4.HALMT.SetValue = dr1("CoutRemplacement")
                vCDownload.lstTrans.Add(ld_6CVH4)
            End If

            'DEPENDANCES(OS)
            If Val(dr1("Dependance").ToString) > 0 Then
                Dim ld_6CVH5 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH5.SousEntete.GroupLevel = "W1"
                ld_6CVH5.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH5.SousEntete.SetParent(ld_6HRU)
                ld_6CVH5.HACOV.CSIOValue = "OS"
                ld_6CVH5.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH5.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH5.FPREM.Value = 0
                ld_6CVH5.HALMT.SetValue = dr1("Dependance")
                vCDownload.lstTrans.Add(ld_6CVH5)
            End If

            If dr1("ValNeufContenu").ToString <> "" Then
                Dim ld_6CVH6 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH6.SousEntete.GroupLevel = "W1"
                ld_6CVH6.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH6.SousEntete.SetParent(ld_6HRU)
                ld_6CVH6.HACOV.CSIOValue = "GRCB"
                ld_6CVH6.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH6.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH6.FPREM.Value = 0
                ld_6CVH6.HALMT.SetValue = dr1("Contenu")
                vCDownload.lstTrans.Add(ld_6CVH6)
            End If

            'Garantie du GLOBALE
            If Val(dr1("MontantGlobal").ToString) > 0 Then
                Dim ld_6CVH7 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH7.SousEntete.GroupLevel = "W1"
                ld_6CVH7.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH7.SousEntete.SetParent(ld_6HRU)
                ld_6CVH7.HACOV.CSIOValue = "HSL"
                ld_6CVH7.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH7.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH7.FPREM.Value = 0
                ld_6CVH7.HALMT.SetValue = dr1("MontantGlobal")
                vCDownload.lstTrans.Add(ld_6CVH7)
            End If

            'Frais Medicaux. 
            If Val(dr1("FraisMedicaux").ToString) > 0 Then
                Dim ld_6CVH8 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH8.SousEntete.GroupLevel = "W1"
                ld_6CVH8.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH8.SousEntete.SetParent(ld_6HRU)
                ld_6CVH8.HACOV.CSIOValue = "MEDPM"
                ld_6CVH8.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH8.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH8.FPREM.Value = 0
                ld_6CVH8.HALMT.SetValue = dr1("FraisMedicaux")
                vCDownload.lstTrans.Add(ld_6CVH8)
            End If

            'Dommage Materiel AU LIEU AVOIR Bris de glace
            If Val(dr1("DommagesMateriel").ToString) > 0 Then
                Dim ld_6CVH9 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH9.SousEntete.GroupLevel = "W1"
                ld_6CVH9.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH9.SousEntete.SetParent(ld_6HRU)
                ld_6CVH9.HACOV.CSIOValue = "VLPD"
                ld_6CVH9.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH9.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH9.FPREM.Value = 0
                ld_6CVH9.HALMT.SetValue = dr1("DommagesMateriel")
                vCDownload.lstTrans.Add(ld_6CVH9)
            End If
#Region "Ajouter les Garanties Flottantes (HabiFlottantes)"
            ' The floater totals are reset for each location. noPPS numbers the 6PPS records under
            ' this location's 5LAG separately from noCVH.
            Dim noPPS As Integer = 0
            Dim PrimeTotalPPS As Decimal = 0
            Dim AutrePPS_Ded As Decimal = 0
            Dim AutrePPS_Total As Decimal = 0
            Dim dtHabiFlottantes As DataTable = G_DBConnection.GetDataTable("SELECT * FROM HabiFlottantes" _
                                                            & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & " AND NoEmplacement=" & dr1("NoEmplacement").ToString & ";", False)
            For Each drHabiFlottantes As DataRow In dtHabiFlottantes.Rows
                ' The Code is matched in upper case. FREEZ becomes a 6CVH under the 6HRU, OT rows
                ' are summed into one combined entry after the loop, and any other code becomes
                ' its own 6PPS with one ARPAE 6CVH child.
                Select Case drHabiFlottantes("Code").ToString.ToUpper
                    Case "FREEZ"
                        ' A FREEZ row is sent only when its total, deductible or premium is
                        ' positive. Its Iteration continues the location's noCVH sequence.
                        If Val(drHabiFlottantes("GarantieTotale").ToString) > 0 Or Val(drHabiFlottantes("Franchise").ToString) > 0 Or Val(drHabiFlottantes("Prime").ToString) > 0 Then
                            Dim ld_6CVHHA = New cDownload.ld_6CVH(True)
                            noCVH = noCVH + 1
                            ld_6CVHHA.SousEntete.GroupLevel = "W1"
                            ld_6CVHHA.SousEntete.Iteration = noCVH.ToString("0000")
                            ld_6CVHHA.SousEntete.SetParent(ld_6HRU)
                            ld_6CVHHA.HACOV.CSIOValue = "FREEZ"
                            ld_6CVHHA.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                            ld_6CVHHA.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                            ld_6CVHHA.FPREM.SetValue = drHabiFlottantes("Prime")
                            ld_6CVHHA.HALMT.SetValue = drHabiFlottantes("GarantieTotale")
                            vCDownload.lstTrans.Add(ld_6CVHHA)
                        End If
                    Case "OT"
                        'On doit calcul Autres PPS
                        If IsNumeric(drHabiFlottantes("Prime")) Then PrimeTotalPPS = PrimeTotalPPS + drHabiFlottantes("Prime")
                        If IsNumeric(drHabiFlottantes("Franchise")) Then AutrePPS_Ded = AutrePPS_Ded + drHabiFlottantes("Franchise")
                        If IsNumeric(drHabiFlottantes("GarantieTotale")) Then AutrePPS_Total = AutrePPS_Total + drHabiFlottantes("GarantieTotale")
                    Case Else
                        If Val(drHabiFlottantes("GarantieTotale").ToString) > 0 Or Val(drHabiFlottantes("Franchise").ToString) > 0 Or Val(drHabiFlottantes("Prime").ToString) > 0 Then
                            ' Each other floater gets a 6PPS whose FXID4 and Iteration both equal
                            ' noPPS, plus a child 6CVH parented to that 6PPS. The child's
                            ' Iteration is always 0001 because each 6PPS here has exactly one
                            ' coverage.
                            noPPS = noPPS + 1
                            Dim ld_6PPS = New cDownload.ld_6PPS(True)
                            ld_6PPS.SousEntete.GroupLevel = "W1"
                            ld_6PPS.SousEntete.Iteration = noPPS.ToString("0000")
                            ld_6PPS.SousEntete.SetParent(ld_5LAG)
                            ld_6PPS.FXID4.CSIOValue = noPPS.ToString("0000")
                            ld_6PPS.PCCD.CSIOValue = drHabiFlottantes("Code").ToString
                            ld_6PPS.TIPC.CSIOValue = "000"
                            ld_6PPS.TVP.SetValue = drHabiFlottantes("GarantieTotale")
                            vCDownload.lstTrans.Add(ld_6PPS)

                            Dim ld_6CVHHA = New cDownload.ld_6CVH(True)
                            ld_6CVHHA.SousEntete.GroupLevel = "W1"
                            ld_6CVHHA.SousEntete.Iteration = "0001"
                            ld_6CVHHA.SousEntete.SetParent(ld_6PPS)
                            ld_6CVHHA.HACOV.CSIOValue = "ARPAE"
                            ld_6CVHHA.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                            ld_6CVHHA.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                            ld_6CVHHA.FPREM.SetValue = drHabiFlottantes("Prime")
                            ld_6CVHHA.HALMT.SetValue = drHabiFlottantes("GarantieTotale")
                            ' The floater deductible uses the same five-digit format as the
                            ' location deductible.
                            ld_6CVHHA.HADED.CSIOValue = EvrorenCDec(drHabiFlottantes("Franchise")).ToString("00000")
                            vCDownload.lstTrans.Add(ld_6CVHHA)
                        End If

                End Select
            Next

            ' All OT rows of a location collapse into one 6PPS with PCCD PE and an ARPAE child
            ' described as Autres. For example, two OT rows with premiums 10 and 15, deductibles
            ' 100 and 0 and totals 1000 and 2000 give FPREM 25, HADED 00100, and 3000 in both TVP
            ' and HALMT. This 6PPS takes the next noPPS after the individual floaters.
            If PrimeTotalPPS > 0 Or AutrePPS_Ded > 0 Or AutrePPS_Total > 0 Then
                noPPS = noPPS + 1
                Dim ld_6PPS = New cDownload.ld_6PPS(True)
                ld_6PPS.SousEntete.GroupLevel = "W1"
                ld_6PPS.SousEntete.Iteration = noPPS.ToString("0000")
                ld_6PPS.SousEntete.SetParent(ld_5LAG)
                ld_6PPS.FXID4.CSIOValue = noPPS.ToString("0000")
                ld_6PPS.PCCD.CSIOValue = "PE"
                ld_6PPS.TIPC.CSIOValue = "000"
                ld_6PPS.TVP.SetValue = AutrePPS_Total
                vCDownload.lstTrans.Add(ld_6PPS)

                Dim ld_6CVHHA = New cDownload.ld_6CVH(True)
                ld_6CVHHA.SousEntete.GroupLevel = "W1"
                ld_6CVHHA.SousEntete.Iteration = "0001"
                ld_6CVHHA.SousEntete.SetParent(ld_6PPS)
                ld_6CVHHA.HACOV.CSIOValue = "ARPAE"
                ld_6CVHHA.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVHHA.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVHHA.FPREM.SetValue = PrimeTotalPPS
                ld_6CVHHA.HALMT.SetValue = AutrePPS_Total
                ld_6CVHHA.HADED.CSIOValue = AutrePPS_Ded.ToString("00000")
                ld_6CVHHA.DESCR.CSIOValue = "Autres"
                vCDownload.lstTrans.Add(ld_6CVHHA)
            End If
#End Region
#Region "Rabais Flottantes (HabiRabMaj)"

            Dim dtHabiRabMaj As DataTable = G_DBConnection.GetDataTable("SELECT * FROM HabiRabMaj" _
                                                           & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & " AND NoEmplacement=" & dr1("NoEmplacement").ToString & ";", False)
            ' Each HabiRabMaj row becomes a 6CVH under the 6HRU. An empty RMC is sent as ZOTH,
            ' RMMontant goes into FPREM and RMPour into HALMT.
            For Each drHabiRabMaj As DataRow In dtHabiRabMaj.Rows
                Dim ld_6CVH10 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH10.SousEntete.GroupLevel = "W1"
                ld_6CVH10.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH10.SousEntete.SetParent(ld_6HRU)
                ld_6CVH10.HACOV.CSIOValue = drHabiRabMaj("RMC").ToString
                If ld_6CVH10.HACOV.Value.Trim = "" Then ld_6CVH10.HACOV.CSIOValue = "ZOTH"
                ld_6CVH10.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH10.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH10.FPREM.SetValue = EvrorenCDec(drHabiRabMaj("RMMontant"))
                ld_6CVH10.HALMT.SetValue = EvrorenCDec(drHabiRabMaj("RMPour"))
                ' NOVAL is trimmed and left-padded with zeros to ten characters, so 123 becomes
                ' 0000000123. A longer value is not shortened.
                ld_6CVH10.NOVAL.Value = drHabiRabMaj("NOVAL").ToString.Trim.PadLeft(10, "0")
                ld_6CVH10.DESCR.CSIOValue = drHabiRabMaj("RMType").ToString
                vCDownload.lstTrans.Add(ld_6CVH10)
            Next
#End Region
#Region "Avenants (HabiAvenants)"
            Dim dtHabiAvenants As DataTable = G_DBConnection.GetDataTable("SELECT * FROM HabiAvenants" _
                                                            & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & " AND NoEmplacement=" & dr1("NoEmplacement").ToString & ";", False)
            ' Each HabiAvenants row becomes a 6CVH in the same way, with CodeAvenant as the
            ' coverage code (ZOTH when blank), Prime as the premium and Limite as the limit.
            For Each drHabiAvenants As DataRow In dtHabiAvenants.Rows
                Dim ld_6CVH11 = New cDownload.ld_6CVH(True)
                noCVH = noCVH + 1
                ld_6CVH11.SousEntete.GroupLevel = "W1"
                ld_6CVH11.SousEntete.Iteration = noCVH.ToString("0000")
                ld_6CVH11.SousEntete.SetParent(ld_6HRU)
                ld_6CVH11.HACOV.CSIOValue = drHabiAvenants("CodeAvenant").ToString
                If ld_6CVH11.HACOV.Value.Trim = "" Then ld_6CVH11.HACOV.CSIOValue = "ZOTH"
                ld_6CVH11.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
                ld_6CVH11.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))
                ld_6CVH11.FPREM.SetValue = EvrorenCDec(drHabiAvenants("Prime"))
                ld_6CVH11.HALMT.SetValue = EvrorenCDec(drHabiAvenants("Limite"))
                ld_6CVH11.DESCR.CSIOValue = drHabiAvenants("DESCRIPTION").ToString
                vCDownload.lstTrans.Add(ld_6CVH11)
            Next
#End Region

            ' nbSinisters restarts at 0 for each location, and each 5LHG record is parented to
            ' 5BPI at level B2.
            Dim nbSinisters = 0
            ' Only claims with apcv P and a NoEmplacement equal to this location are read. Unlike
            ' the other per-location queries, NoEmplacement is quoted as text here.
            Dim dtHabiSin As DataTable = G_DBConnection.GetDataTable("SELECT * FROM Sinistres" _
                   & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & " AND NoEmplacement='" & dr1("NoEmplacement").ToString & "' AND apcv='P'", False)

            For Each drHabiSin As DataRow In dtHabiSin.Rows
                nbSinisters += 1
                Dim ld_5LHG As New cDownload.ld_5LHG(True)
                With ld_5LHG
                    .SousEntete.GroupLevel = "B2"
                    .SousEntete.Iteration = nbSinisters.ToString("0000")
                    .SousEntete.SetParent(ld_5BPI)
                    ' LHG01 is the claim counter written as three digits, so a location's second
                    ' claim is 002.
                    .LHG01.CSIOValue = nbSinisters.ToString("000")
                    .LHG02.CSIOValue = CSIODate(drHabiSin("SDateEff"))
                    .LHG09.SetValue = drHabiSin("montant")
                    ' Ferme goes through CBool, and a true value marks the claim Y.
                    If CBool(drHabiSin("Ferme")) = True Then
                        .LHG11.CSIOValue = "Y"
                    Else
                        .LHG11.CSIOValue = "N"
                    End If
                    .LHG12.CSIOValue = drHabiSin("Details").ToString
                    .LHG13.CSIOValue = drHabiSin("TypeSin").ToString
                End With
                vCDownload.lstTrans.Add(ld_5LHG)

            Next
        Next


        ' Get_5LAGs reads back the 5LAG records added above. Boats are attached only when at least
        ' one location exists, and every boat is parented to the first location.
        Dim lLAG As List(Of cDownload.ld_5LAG)
        lLAG = vCDownload.Get_5LAGs

        Dim noRAG As Integer = 0
        If lLAG.Count > 0 Then
            ' Only boats whose actif is O are read.
            Dim dtHabiBateaux As DataTable = G_DBConnection.GetDataTable("SELECT * FROM HabiBateaux" _
                                                                     & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & " AND actif='O';", False)


            ' noRAG numbers the boats from 1. The 6WSG and its 6WAI child share that number in
            ' Iteration and FXID4, and ITMNO carries it as three digits.
            For Each drHabiBateaux As DataRow In dtHabiBateaux.Rows
                noRAG = noRAG + 1
                Dim ld_6WSG = New cDownload.ld_6WSG(True)
                ld_6WSG.SousEntete.GroupLevel = "R1"
                ld_6WSG.SousEntete.Iteration = noRAG.ToString("0000")
                ld_6WSG.SousEntete.SetParent(lLAG.Item(0))
                ld_6WSG.FXID4.CSIOValue = noRAG.ToString("0000")
                ld_6WSG.WCCD.CSIOValue = "HU"
                ld_6WSG.TIPC.CSIOValue = "001"
                ld_6WSG.TVPC.SetValue = drHabiBateaux("PrixAchat")

                vCDownload.lstTrans.Add(ld_6WSG)

                'Tableau AUTRE
                Dim ld_6WAI = New cDownload.ld_6WAI(True)
                ld_6WAI.SousEntete.GroupLevel = "R2"
                ld_6WAI.SousEntete.Iteration = noRAG.ToString("0000")
                ld_6WAI.SousEntete.SetParent(ld_6WSG)
                ld_6WAI.FXID4.CSIOValue = noRAG.ToString("0000")
                ld_6WAI.WTYCD.CSIOValue = drHabiBateaux("TypeBateau").ToString

                ' The build year is taken only from a value that is a date later than the
                ' DateSerial floor used throughout this module. Otherwise YRBLT keeps its default.
                If IsDate(drHabiBateaux("Annee")) AndAlso drHabiBateaux("Annee") > DateSerial(1753, 1, 1) Then
                    ld_6WAI.YRBLT.CSIOValue = Year(CDate(drHabiBateaux("Annee")))
                End If

                ld_6WAI.ITDES.CSIOValue = drHabiBateaux("Modele").ToString
                ld_6WAI.SERNO.CSIOValue = drHabiBateaux("NoSerie").ToString
                ld_6WAI.HORSE.SetValue = drHabiBateaux("Moteur")
                ld_6WAI.LENG.SetValue = drHabiBateaux("longueur")
                ld_6WAI.SPEED.SetValue = drHabiBateaux("Vitesse")
                ld_6WAI.WNVCD.CSIOValue = drHabiBateaux("CodeEau").ToString
                ' PrixAchat feeds the 6WSG TVPC and both ITVAL and PRPRC on the 6WAI.
                ld_6WAI.ITVAL.SetValue = drHabiBateaux("PrixAchat")
                ld_6WAI.PRPRC.SetValue = drHabiBateaux("PrixAchat")
                ld_6WAI.ITMNO.CSIOValue = noRAG.ToString("000")
                ld_6WAI.POIND.CSIOValue = "N"
                ld_6WAI.SSCIN.CSIOValue = "N"
                vCDownload.lstTrans.Add(ld_6WAI)


            Next
        End If

        ' With Avec1MHG, a 1MHG header and a 3MTG trailer wrap the records. The header is built
        ' last but inserted at index 0, so it comes first.
        If Avec1MHG Then
            Dim ld_1MHG As New cDownload.ld_1MHG(True)
            ld_1MHG.MSADD.CSIOValue = "DLK               "
            ld_1MHG.MSADD_1.CSIOValue = "CQRS              "
            ld_1MHG.PSSWD.CSIOValue = "000000000000"
            ld_1MHG.SYSCD.CSIOValue = "CQRS  "
            ' MTDTM is the current date in AYMMDD form, followed by the time as HHmmss and a final
            ' 0, thirteen characters in all.
            ld_1MHG.MTDTM.CSIOValue = CSIODate(Now, "AYMMDD", "      ") & Now.ToString("HHmmss") & "0"
            ld_1MHG.CNTUN.CSIOValue = "1"
            ld_1MHG.MTRVL.CSIOValue = "98"
            ld_1MHG.TRXSF.CSIOValue = "0"

            ' N sends the header to a different fixed destination from the default. RSA replaces
            ' both addresses with the caller's values below.
            If TypeTransaction = Libs.TypeTransaction.N Then
                ld_1MHG.MSADD_1.CSIOValue = "NEXISYS           "
            End If

            If TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_1MHG.CNTNO.CSIOValue = CodeAgenceCourtier
                ld_1MHG.MTRVL.Value = 92
                ld_1MHG.SYSCD.Value = "CQRS"
                ld_1MHG.MSADD.CSIOValue = lRec1MHG_MSADD_Ori
                ld_1MHG.MSADD_1.CSIOValue = lRec1MHG_MSADD_Des
                ld_1MHG.MSRLV.CSIOValue = "    "
                ld_1MHG.MSQNO.Value = Date.Now.Millisecond
                ld_1MHG.SPCHD.CSIOValue = ""
                ld_1MHG.MSGRC.CSIOValue = ""
                ld_1MHG.ERRCD.CSIOValue = ""
                ld_1MHG.NRFNO.Value = ""
                ld_1MHG.NRSVD.Value = "N"

            End If

            vCDownload.lstTrans.Insert(0, ld_1MHG)

            Dim ld_3MTG As New cDownload.ld_3MTG(True)
            ' The count is taken after the header is inserted and before the trailer is added, so
            ' the +1 counts the trailer itself. For example, 12 records plus the header make 13,
            ' TDMSG is 14, and 14 is the final list length.
            ld_3MTG.TDMSG.Value = vCDownload.lstTrans.Count + 1

            If TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_3MTG.ADDDF.Value = "0"
                ld_3MTG.COMTF.Value = "0"
            End If
            vCDownload.lstTrans.Add(ld_3MTG)
        End If


        ' The whole record list is serialized once, after every record has been added or inserted.
        ContenueDownload = vCDownload.GetDataCSIO

        Return ContenueDownload
    End Function
    ''' <summary>
    ''' For RSA only, adds one 5OIC per other policy of the same client whose company is in the same
    ''' FKRegroupementDeCies group as this policy's company and whose FKStatusPolice is 3 or 4. The
    ''' records are parented to the 5BPI returned by cContenu.Get_5BPI and appended to the end of
    ''' lstTrans. The caller must therefore add its 5BPI first. Other transaction types add nothing.
    ''' </summary>
    Private Sub Ajout5OIC(TypeTransaction As TypeTransaction, ByVal noFicheClient As Integer, ByVal noPolice As Integer, ByRef cContenu As cDownload)
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ' The self-join on Polices leaves out the policy itself through P.PoliceNum <>
            ' PT.PoliceNum. The CieDetails join on FKRegroupementDeCies widens the match from the
            ' exact company to every company in its group.
            Using dt5OIC As DataTable = G_DBConnection.GetDataTable("SELECT  " _
    & Chr(13) & Chr(10) & vbTab & "PT.NoPolice, " _
    & Chr(13) & Chr(10) & vbTab & "CT.Code, " _
    & Chr(13) & Chr(10) & vbTab & "PT.FKClasse, " _
    & Chr(13) & Chr(10) & vbTab & "PT.DateEffective, " _
    & Chr(13) & Chr(10) & vbTab & "PT.DateEcheance " _
    & Chr(13) & Chr(10) & "FROM Polices AS P " _
    & Chr(13) & Chr(10) & vbTab & "LEFT JOIN CieDetails AS CD ON P.FKCIe=CD.PKCieDetail " _
    & Chr(13) & Chr(10) & vbTab & "LEFT JOIN CieDetails AS CDT ON CD.`FKRegroupementDeCies`=CDT.`FKRegroupementDeCies` " _
    & Chr(13) & Chr(10) & vbTab & "LEFT JOIN Polices AS PT ON P.FKFicheClient=PT.FKFicheClient AND P.PoliceNum<>PT.PoliceNum AND PT.FKCIe=CDT.PKCieDetail " _
    & Chr(13) & Chr(10) & vbTab & "LEFT JOIN Cies AS CT ON CDT.FKCie = CT.PKCie " _
    & Chr(13) & Chr(10) & "WHERE P.FKFicheClient=" & noFicheClient & " AND P.PoliceNum=" & noPolice & " AND PT.FKStatusPolice IN (3,4);", False)

                Dim noOIC As Integer = 1

                For Each dr As DataRow In dt5OIC.Rows
                    Dim ld_5OIC As New cDownload.ld_5OIC(True)
                    ld_5OIC.SousEntete.GroupLevel = "F2"
                    ld_5OIC.SousEntete.Iteration = noOIC.ToString("0000")
                    ld_5OIC.SousEntete.SetParent(cContenu.Get_5BPI)
                    ld_5OIC.POLNO.Value = dr("NoPolice").ToString.Trim
                    ld_5OIC.COCD.Value = dr("Code").ToString.Trim
                    ' FKClasse is compared with the Auto, Commercial and Habitation values of
                    ' e_Classes. Any other class leaves LOBCD unset.
                    If dr("FKClasse") = CInt(e_Classes.Auto) Then
                        ld_5OIC.LOBCD.Value = "AUTO"
                    ElseIf dr("FKClasse") = CInt(e_Classes.Commercial) Then
                        ld_5OIC.LOBCD.Value = "COMM"
                    ElseIf dr("FKClasse") = CInt(e_Classes.Habitation) Then
                        ld_5OIC.LOBCD.Value = "HABL"
                    End If
                    ' CDate is applied directly to DateEffective and DateEcheance, so every
                    ' returned row must hold real dates in both columns.
                    ld_5OIC.EFFDT.Value = CDate(dr("DateEffective"))
                    ld_5OIC.EXPDT.Value = CDate(dr("DateEcheance"))
                    cContenu.lstTrans.Add(ld_5OIC)
                Next

            End Using
        End If
    End Sub


#End Region

#Region "AUTO"

    ''' <summary>
    ''' Builds an AUTO upload for one client, policy and download sequence from the AutoProp row and
    ''' the AutoConducteurs, AutoVehicules, Sinistres, AutoConducteurCondamnation, AutoCreanciers
    ''' and AutoAvenants tables. It returns an empty string unless exactly one AutoProp row matches.
    ''' Up to 5VELVOVO it follows GenererUploadHabi, with AUTO lines, a 6SAP for N and RSA, and an
    ''' RSA premium taken from Polices. A single 5LAG then parents the vehicles, while drivers and
    ''' their claims hang from 5BPI and convictions from each 6SAD.
    ''' </summary>
    Public Function GenererUploadAuto(noFicheClient As Long, noPolice As Integer, noSeq As Integer, TypeTransaction As TypeTransaction, Avec1MHG As Boolean, Optional CodeAgenceCourtier As String = "",
                                            Optional InformalTransactionAddressSender As String = "", Optional InformalTransactionAddressReceve As String = "",
                                      Optional lRec1MHG_MSADD_Ori As String = "", Optional lRec1MHG_MSADD_Des As String = "") As String
        Dim ContenueDownload = ""

        Dim vCDownload As New cDownload("")

        Dim dt2 As DataTable = G_DBConnection.GetDataTable("SELECT DateMAJ, DateEff, DateEch, AssNom, Rue, App, Ville, Province, CPostal, TelR, TelT, FAX, Reel, Polid," _
                                                               & " FKCieDetail, FA, FD, le, FKLangue, FKCieDetail, Naissance1, OldDteEch, OldAssCie, oldPolid," _
                                                               & " DteCond, DteProp, DateSign" _
                                                               & " FROM AutoProp" _
                                                               & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", False)
        ' As in the Habi builder, anything other than exactly one proposal row returns an empty
        ' string.
        If dt2.Rows.Count <> 1 Then Return ""

        Dim ld_2TRG As New cDownload.ld_2TRG(True)
        ld_2TRG.VERNO.CSIOValue = "98"
        ld_2TRG.SFTLV.CSIOValue = "EVROREN "
        ld_2TRG.TRIMG.CSIOValue = ""
        ld_2TRG.ATMLV.CSIOValue = "3"
        ld_2TRG.TRCAT.CSIOValue = "P "
        ld_2TRG.RTGCD.CSIOValue = "P"
        ld_2TRG.LOBRC.CSIOValue = "AUTO "
        ld_2TRG.TRFNC.CSIOValue = "NBQ"
        ld_2TRG.PCYCL.CSIOValue = "B"
        ld_2TRG.IMODE.CSIOValue = "N"
        ld_2TRG.SPLRO.CSIOValue = ""
        ld_2TRG.ERPOP.CSIOValue = ""
        ld_2TRG.FTADD.CSIOValue = ""
        ld_2TRG.ITADD.CSIOValue = ""
        ld_2TRG.FTADD.CSIOValue = ""
        ld_2TRG.ITADD_1.CSIOValue = ""
        ld_2TRG.SPHDL.CSIOValue = ""
        ld_2TRG.ORGRF.CSIOValue = ""
        ld_2TRG.TRSEQ.Value = 1
        ' TRDTE and EFFDT rely on CSIODate's default AYMMDD format, which gives the same result as
        ' the explicit format used in GenererUploadHabi.
        ld_2TRG.TRDTE.CSIOValue = CSIODate(dt2.Rows(0)("DateMAJ"))


        ld_2TRG.TRSEQ_1.Value = 1
        ld_2TRG.ZZDEL.CSIOValue = ""
        ld_2TRG.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
        ld_2TRG.RESAL.CSIOValue = "3"
        ld_2TRG.CBPUR.CSIOValue = "NBQ"
        ld_2TRG.TSYNC.CSIOValue = ""
        ld_2TRG.FTADS.CSIOValue = ""
        ld_2TRG.FTADS_1.CSIOValue = ""
        ld_2TRG.PROV.CSIOValue = QC
        ld_2TRG.RAMCD.CSIOValue = ""
        ld_2TRG.IBFLG.CSIOValue = "Y"

        ' These RSA header overrides are the same as in GenererUploadHabi, including the extra
        ' Svar entry appended to the 2TRG field list.
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ld_2TRG.VERNO.CSIOValue = "A4"
            ld_2TRG.RESAL.CSIOValue = "3"
            ld_2TRG.FTADD.CSIOValue = CodeAgenceCourtier
            ld_2TRG.RTGCD.CSIOValue = "P"
            ld_2TRG.CBPUR.CSIOValue = "NBQ"
            ld_2TRG.TRFNC.CSIOValue = "NBQ"
            ld_2TRG.PCYCL.CSIOValue = "B"
            ld_2TRG.IMODE.CSIOValue = "R"
            ld_2TRG.SPLRO.Value = 0
            ld_2TRG.SFTLV.Value = "CQ"
            ld_2TRG.ITADD.Value = InformalTransactionAddressSender
            ld_2TRG.FTADD_1.Value = ""
            ld_2TRG.ITADD_1.Value = InformalTransactionAddressReceve
            ld_2TRG.SPHDL.Value = ""
            ld_2TRG.ORGRF.Value = "EVROREN"
            ld_2TRG.PROV.CSIOValue = ""
            ld_2TRG.RAMCD.CSIOValue = ""
            ld_2TRG.IBFLG.CSIOValue = " "
            ld_2TRG.m_lstChamp.Add(New cDownload.Svar(" ", 44))
        End If
        vCDownload.lstTrans.Add(ld_2TRG)


        Dim ld_2TCG = New cDownload.ld_2TCG(True)
        ld_2TCG.STVNO.CSIOValue = "020"
        ld_2TCG.VERNO.CSIOValue = "98"
        ld_2TCG.TCG03.CSIOValue = "301"
        ld_2TCG.TCG04.CSIOValue = "98"
        ld_2TCG.TCG05.CSIOValue = "302"
        ld_2TCG.TCG06.CSIOValue = "98"
        ld_2TCG.TCG07.CSIOValue = "900"
        ld_2TCG.TCG08.CSIOValue = "98"
        ld_2TCG.TCG09.CSIOValue = "920"
        ld_2TCG.TCG10.CSIOValue = "98"
        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ' Same 2TCG rebuild as in the Habi builder: the first ten characters are kept and the
            ' fixed literal replaces the rest before SetData re-parses it.
            Dim Str = ld_2TCG.GetCSIOValues.Substring(0, 10) + "020A41109521095301953029540195900959109591795920A49219592595932959339593795   00   00   00   00   00                         "
            ld_2TCG.m_lstChamp.Clear()
            ld_2TCG.SetData(Str)
            ld_2TCG.m_lstChamp.Add(New cDownload.Svar(" ", 25))
        End If

        vCDownload.lstTrans.Add(ld_2TCG)

        Dim ld_5BIS = New cDownload.ld_5BIS(True)
        ld_5BIS.SousEntete.GroupLevel = "B1"
        ld_5BIS.SousEntete.Iteration = "0001"
        ld_5BIS.INAME.CSIOValue = "I        " & dt2.Rows(0)("AssNom").ToString

        ' Same name split as in GenererUploadHabi. With a comma, the text after the first space
        ' fills the 16-wide slot; without one, the text before it does.
        If InStr(1, dt2.Rows(0)("AssNom").ToString, ",") > 0 Then
            ld_5BIS.INAME.CSIOValue = "I        " & CSIOPadStr("Right", Right(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), Len(dt2.Rows(0)("AssNom").ToString) - InStr(1, dt2.Rows(0)("AssNom").ToString, " ")), " ", 16) _
                                                       & CSIOPadStr("Right", " ", " ", 11) _
                                                       & CSIOPadStr("Right", Trim(Left(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), InStr(1, dt2.Rows(0)("AssNom").ToString, " "))), " ", 20)
        Else
            ld_5BIS.INAME.CSIOValue = "I        " & CSIOPadStr("Right", Trim(Left(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), InStr(1, dt2.Rows(0)("AssNom").ToString, " "))), " ", 16) _
                                                        & CSIOPadStr("Right", " ", " ", 11) _
                                                        & CSIOPadStr("Right", Right(Replace(dt2.Rows(0)("AssNom").ToString, ",", " "), Len(dt2.Rows(0)("AssNom").ToString) - InStr(1, dt2.Rows(0)("AssNom").ToString, " ")), " ", 20)

        End If
        ld_5BIS.INAME.CSIOValue = ld_5BIS.INAME.CSIOValue.Replace("?", " ")


        ld_5BIS.IIDCO.CSIOValue = ""
        ld_5BIS.IIDAG.CSIOValue = "C" & Trim(Str(noFicheClient)) & "P" & noPolice & ""
        ld_5BIS.LECD.CSIOValue = "OT"
        If G_DBConnection.GetDataScalar("SELECT ID FROM Licences;", "-1") = 2 Then
            ld_5BIS.INAME.CSIOValue = " ".PadRight(60, " ")
            ld_5BIS.INAME.CSIOValue = "T" + dt2.Rows(0)("AssNom").ToString().PadRight(59, " ")
        End If
        If TypeTransaction = Libs.TypeTransaction.RSA Then ld_5BIS.LECD.CSIOValue = "IN"
        vCDownload.lstTrans.Add(ld_5BIS)

        Dim ld_9BIS = New cDownload.ld_9BIS(True)
        ld_9BIS.SousEntete.GroupLevel = "B1"
        ld_9BIS.SousEntete.Iteration = "0001"
        ld_9BIS.ADLN1.CSIOValue = dt2.Rows(0)("Rue").ToString
        ld_9BIS.ADLN2.CSIOValue = dt2.Rows(0)("App").ToString.Trim
        ld_9BIS.CITY.CSIOValue = extraireVille(dt2.Rows(0)("Ville").ToString)
        ld_9BIS.PROV.CSIOValue = DetectProvince(dt2.Rows(0)("Province").ToString)
        ld_9BIS.POSCD.CSIOValue = dt2.Rows(0)("CPostal").ToString.Replace(" ", "")
        ld_9BIS.PHONE.CSIOValue = CSIOEpurerNombre(dt2.Rows(0)("TelR").ToString)
        ld_9BIS.PHONE_1.CSIOValue = CSIOEpurerNombre(dt2.Rows(0)("TelT").ToString)
        ld_9BIS.TWNCD.CSIOValue = ""
        ld_9BIS.FAX.CSIOValue = CSIOEpurerNombre(dt2.Rows(0)("FAX").ToString)
        ld_9BIS.TYPBS.CSIOValue = ""

        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ld_9BIS.CNTRY.Value = "CA"
        End If


        vCDownload.lstTrans.Add(ld_9BIS)

        ' Unlike the Habi builder, 6SAP is added for RSA as well as for N.
        If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
            Dim ld_6SAP As New cDownload.ld_6SAP(True)
            ld_6SAP.SousEntete.GroupLevel = "B2"
            ld_6SAP.SousEntete.Iteration = "0001"
            ld_6SAP.SousEntete.SetParent(ld_5BIS)
            If dt2.Rows(0)("Reel").ToString.ToUpper = "OUI" Or dt2.Rows(0)("Reel").ToString.ToUpper = "YES" Or dt2.Rows(0)("Reel").ToString.ToUpper = "1" Or dt2.Rows(0)("Reel").ToString.ToUpper = "-1" Then
                ld_6SAP.ROIND.CSIOValue = "Y"
            ElseIf dt2.Rows(0)("Reel").ToString.ToUpper = "NON" Or dt2.Rows(0)("Reel").ToString.ToUpper = "NO" Or dt2.Rows(0)("Reel").ToString.ToUpper = "0" Then
                ld_6SAP.ROIND.CSIOValue = "N"
            Else
                ld_6SAP.ROIND.CSIOValue = "?"
            End If
            vCDownload.lstTrans.Add(ld_6SAP)
        End If


        Dim ld_5BPI = New cDownload.ld_5BPI(True)
        ld_5BPI.SousEntete.GroupLevel = "F1"
        ld_5BPI.SousEntete.Iteration = "0001"
        ld_5BPI.SousEntete.SetParent(ld_5BIS)

        ld_5BPI.POLNO.CSIOValue = dt2.Rows(0)("Polid").ToString
        ld_5BPI.BACNO.CSIOValue = ""
        ld_5BPI.COCD.CSIOValue = "OT3"
        ld_5BPI.LOBCD.CSIOValue = "AUTO"
        ld_5BPI.LOBSC.CSIOValue = ""
        ld_5BPI.EFFDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEff"))
        ld_5BPI.EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("DateEch"))


        ld_5BPI.PRDSC.CSIOValue = ""
        ld_5BPI.OPIDT.CSIOValue = ""
        ld_5BPI.RTERM.CSIOValue = ""
        ld_5BPI.FPREM.CSIOValue = ""
        ld_5BPI.CPREM.CSIOValue = ""

        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ' For RSA, FPREM takes the policy's PrimeAnnuel from Polices and CPREM is copied from
            ' it.
            ld_5BPI.FPREM.Value = G_DBConnection.GetDataScalar("SELECT PrimeAnnuel FROM Polices AS P WHERE P.FKFicheCLient=" & noFicheClient & " AND P.PoliceNum=" & noPolice & ";")
            ld_5BPI.CPREM.Value = ld_5BPI.FPREM.Value

        End If
        ' Same OTINS lookup as in the Habi builder, but for class P policies of the same client
        ' and company. The result is -1 when none is found.
        Dim QtitSem As Integer = G_DBConnection.GetDataScalar("SELECT PoliceNum FROM (Polices LEFT JOIN Classes ON Polices.FKClasse = Classes.PKClasse) LEFT JOIN lstStatusPolice ON Polices.FKStatusPolice = lstStatusPolice.PKStatusPolice WHERE Polices.FKFicheClient=" & noFicheClient & " AND Polices.FKCie='" & dt2.Rows(0)("FKCieDetail").ToString & "' AND Classes.Classe='P' AND lstStatusPolice.Code='N'", -1)
        If QtitSem < 1 Then ld_5BPI.OTINS.CSIOValue = "N" Else ld_5BPI.OTINS.CSIOValue = "Y"

        ld_5BPI.SGNBY.CSIOValue = ""
        ld_5BPI.STERM.CSIOValue = ""
        ld_5BPI.BLMCD.CSIOValue = ""
        If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
            If CBool(dt2.Rows(0)("FA")) Then
                ld_5BPI.BLMCD.CSIOValue = "A"
            ElseIf CBool(dt2.Rows(0)("FD")) Then
                ld_5BPI.BLMCD.CSIOValue = "P"
            Else
                ld_5BPI.BLMCD.CSIOValue = "?"
            End If
        End If
        ld_5BPI.PAYOR.CSIOValue = ""
        ld_5BPI.LANCD.CSIOValue = CType(IIf(dt2.Rows(0)("FKLangue").ToString = "", 0, dt2.Rows(0)("FKLangue").ToString), e_LangueCode).ToString.Substring(0, 1)
        ld_5BPI.RSBND.CSIOValue = ""
        ld_5BPI.DHCD.CSIOValue = ""
        ld_5BPI.MULIN.CSIOValue = "0"
        ld_5BPI.GRPNO.CSIOValue = ""
        ld_5BPI.COCD_1.CSIOValue = "OT3"
        ld_5BPI.INSCA.CSIOValue = ""
        ld_5BPI.PRINS.CSIOValue = ""
        If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
            Dim vCode As String = G_DBConnection.GetDataScalar("SELECT Cies.Code FROM CieDetails LEFT JOIN Cies ON CieDetails.FKCie = Cies.PKCie WHERE PKCieDetail=" & dt2.Rows(0)("FKCieDetail").ToString & ";", "?")

            If vCode <> "?" Then
                ld_5BPI.COCD.CSIOValue = vCode.PadRight(6, " ")
                ld_5BPI.COCD_1.CSIOValue = vCode.PadRight(6, " ")
            End If
        End If

        If TypeTransaction = Libs.TypeTransaction.RSA Then
            ld_5BPI.BACNO.Value = CodeAgenceCourtier
            ld_5BPI.BLMCD.Value = "P"
            ld_5BPI.PAYOR.Value = "IN"
            ld_5BPI.LANCD.Value = "F"
            ld_5BPI.RSBND.Value = "?"
            ld_5BPI.DHCD.Value = "C"
            ld_5BPI.MULIN.Value = "?"
            ld_5BPI.POLNO.Value = ""
            ld_5BPI.OPIDT.Value = ld_5BPI.EFFDT.Value
        End If

        vCDownload.lstTrans.Add(ld_5BPI)
        Ajout5OIC(TypeTransaction, noFicheClient, noPolice, vCDownload)

        Dim ld_5VELVOVO = New cDownload.ld_5VELVOVO(True)
        ld_5VELVOVO.SousEntete.GroupLevel = "B2"
        ld_5VELVOVO.SousEntete.Iteration = "0001"
        ld_5VELVOVO.SousEntete.SetParent(ld_5BIS)

        ld_5VELVOVO.BIRDT.SetValue = dt2.Rows(0)("Naissance1")
        ' Here the RSA fallback to the client's DateNaissance applies only when Naissance1 is not
        ' a date. Unlike GenererUploadHabi, a stored g_DateNull is kept.
        If TypeTransaction = Libs.TypeTransaction.RSA AndAlso Not (IsDate(dt2.Rows(0)("Naissance1").ToString)) Then
            ld_5VELVOVO.BIRDT.SetValue = G_DBConnection.GetDataScalar("SELECT C.DateNaissance FROM Clients AS C JOIN Polices AS P ON P.FKAssure = C.PKClient WHERE P.FKFicheCLient=" & noFicheClient & " AND P.PoliceNum=" & noPolice & ";")
        End If
        vCDownload.lstTrans.Add(ld_5VELVOVO)


        ' Auto has exactly one location. Its address fields are copied from the 9BIS built above,
        ' so 9BIS must be filled before this point. Every 6SAV and 9SAV vehicle record is parented
        ' to this 5LAG.
        Dim ld_5LAG = New cDownload.ld_5LAG(True)
            ld_5LAG.SousEntete.GroupLevel = "L1"
            ld_5LAG.SousEntete.Iteration = "0001"
            ld_5LAG.SousEntete.SetParent(ld_5BPI)
            ld_5LAG.ADLN1.CSIOValue = ld_9BIS.ADLN1.CSIOValue
            ld_5LAG.ADLN2.CSIOValue = ld_9BIS.ADLN2.CSIOValue
            ld_5LAG.CITY.CSIOValue = ld_9BIS.CITY.CSIOValue
            ld_5LAG.PROV.CSIOValue = ld_9BIS.PROV.CSIOValue
            ld_5LAG.POSCD.CSIOValue = ld_9BIS.POSCD.CSIOValue
        vCDownload.lstTrans.Add(ld_5LAG)

        If (TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA) AndAlso dt2.Rows(0)("OldDteEch") > g_DateNull Then
            Dim ld_5PPH As New cDownload.ld_5PPH(True)

            With ld_5PPH
                .SousEntete.GroupLevel = "F2"
                .SousEntete.Iteration = "0001"
                .SousEntete.SetParent(ld_5BPI)
                .COCD.CSIOValue = " "
                .CONME.CSIOValue = dt2.Rows(0)("OldAssCie").ToString
                .POLNO.CSIOValue = dt2.Rows(0)("oldPolid").ToString
                .PPCD.CSIOValue = ""
                .PTIND.CSIOValue = ""
                .EXPDT.CSIOValue = CSIODate(dt2.Rows(0)("OldDteEch"))
                .CLMRT.CSIOValue = ""
                .ZZDEL.CSIOValue = ""
                .LOBCD.CSIOValue = ""
                .PPTCD.CSIOValue = ""
                .INSD2.CSIOValue = ""
            End With

            vCDownload.lstTrans.Add(ld_5PPH)
        End If

        '5 - Conducteur Principal - OK
        Dim dt4 As DataTable = G_DBConnection.GetDataTable("SELECT * FROM AutoConducteurs" _
                                                               & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", False)

        ' noSAH counts claims across all drivers, and noSD2 and noSAD2 count drivers, so the 6ACH,
        ' 9ACH, 6SAD and 9SAD Iterations keep rising from one driver to the next. noCondam
        ' restarts for each driver.
        Dim noSAH As Integer = 0
        Dim noSAD2 As Integer = 0
        Dim noSD2 As Integer = 0
        Dim noCondam As Integer = 0
        Dim P1 As String = ","
        Dim NAME As String
        'SUR LES NOMS ON A 2 MANIERES, POUR GENERER LE NOM / ET LE PRENOM DANS LE BON ORDRE
        For Each ld_5PPH As DataRow In dt4.Rows
            ' Each AutoConducteurs row produces a 6SAD and a 9SAD with the same driver index,
            ' followed by that driver's 6ACH and 9ACH claims and 6SAH convictions. The loop
            ' variable is a DataRow despite its name.
            noSD2 = noSD2 + 1
            Dim ld_6SAD = New cDownload.ld_6SAD(True)
            ld_6SAD.SousEntete.GroupLevel = "F2"
            ld_6SAD.SousEntete.Iteration = noSD2.ToString("0000")
            ld_6SAD.SousEntete.SetParent(ld_5BPI)

            ' FXID4 and DRVNO both take noCond, the number that Sinistres.NoCond,
            ' AutoConducteurCondamnation.NoCond and AutoVehicules.NoCondPrinc use to refer to this
            ' driver.
            ld_6SAD.FXID4.Value = CDbl(ld_5PPH("noCond"))
            ld_6SAD.DRVNO.Value = CDbl(ld_5PPH("noCond"))
            NAME = String.Empty
            If ld_5PPH("CondNom").ToString <> "" Then
                ' A period followed by a space becomes a hyphen before the split, so J. ABC
                ' becomes J-ABC and stays one word.
                NAME = Replace(ld_5PPH("CondNom").ToString, ". ", "-")
            End If
            ld_6SAD.DRVNM.NameTypeIndicator = "I"
            ' With a comma, the text after the first space is the Prenom and the trimmed text
            ' before it is the Nom. Without a comma the roles swap. So ABC, DEF gives Nom ABC and
            ' Prenom DEF, while DEF ABC gives Prenom DEF and Nom ABC.
            If NAME.Contains(",") Then
                ld_6SAD.DRVNM.Prenom = (Right(Replace(NAME, ",", " "), Len(NAME) - InStr(1, NAME, " ")))
                ld_6SAD.DRVNM.Nom = (Trim(Left(Replace(NAME, ",", " "), InStr(1, NAME, " "))))

            Else
                ld_6SAD.DRVNM.Nom = (Right(Replace(NAME, ",", " "), Len(NAME) - InStr(1, NAME, " ")))
                ld_6SAD.DRVNM.Prenom = (Trim(Left(Replace(NAME, ",", " "), InStr(1, NAME, " "))))

            End If


            ' As with INAME, ? characters in the assembled DRVNM value are replaced by spaces.
            ld_6SAD.DRVNM.CSIOValue = ld_6SAD.DRVNM.CSIOValue.Replace("?", " ")
            ' Dashes are removed from the licence number, and the licence province is always QC.
            ld_6SAD.LICNO.CSIOValue = ld_5PPH("Permis").ToString.Replace("-", "")
            ld_6SAD.PROV.CSIOValue = QC
            ld_6SAD.BIRDT.SetValue = ld_5PPH("CondNaissance")
            ld_6SAD.SEXCD.CSIOValue = ld_5PPH("Sexe").ToString
            ld_6SAD.NOLIC.CSIOValue = ""
            ' LICDT is DateDiff in years between DatePermCan and now, written as two digits.
            ' DateDiff counts calendar-year boundaries, so a licence from nine calendar years
            ' earlier gives 09 even if the anniversary has not yet passed. A missing or too-early
            ' date leaves LICDT at its default.
            If IsDate(ld_5PPH("DatePermCan")) AndAlso ld_5PPH("DatePermCan") > DateSerial(1753, 1, 1) Then ld_6SAD.LICDT.CSIOValue = Format(DateDiff("yyyy", ld_5PPH("DatePermCan"), Now), "00")
            ld_6SAD.ZZDEL.CSIOValue = ""
            ld_6SAD.ZZDEL_1.CSIOValue = ""
            ld_6SAD.LICDT_1.CSIOValue = ""
            ld_6SAD.ZZDEL_2.CSIOValue = ""
            ld_6SAD.REIND.CSIOValue = "N"
            ld_6SAD.MARST.CSIOValue = ld_5PPH("EtCivil").ToString
            ld_6SAD.DRACD.CSIOValue = ld_5PPH("LienAss").ToString
            ld_6SAD.NONDR.CSIOValue = "Y"
            ld_6SAD.DTIND.CSIOValue = ld_5PPH("CoursConduite").ToString
            ld_6SAD.GSIND.CSIOValue = ""
            ld_6SAD.GSGRA.CSIOValue = ""
            ld_6SAD.DSDIN.CSIOValue = ""
            ld_6SAD.DISIN.CSIOValue = ld_5PPH("Infirm").ToString
            ' RSA maps Infirm as follows: blank gives ?, 0 gives N and 1 gives Y. Any other value
            ' stays as copied above.
            If TypeTransaction = Libs.TypeTransaction.RSA Then
                If Trim(ld_5PPH("Infirm").ToString) = "" Then
                    ld_6SAD.DISIN.CSIOValue = "?"
                ElseIf Trim(ld_5PPH("Infirm").ToString) = "0" Then
                    ld_6SAD.DISIN.CSIOValue = "N"
                ElseIf Trim(ld_5PPH("Infirm").ToString) = "1" Then
                    ld_6SAD.DISIN.CSIOValue = "Y"
                End If
            End If
            ' For N and RSA, the Infirm of the first vehicle whose NoCondPrinc is this driver
            ' overrides DISIN: OUI, YES, 1 or -1 give Y, and anything else gives N. A driver who
            ' is principal on no vehicle keeps the value set above.
            If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
                Dim dtVH As DataTable = G_DBConnection.GetDataTable("SELECT Infirm FROM AutoVehicules WHERE NoCondPrinc=" & CInt(ld_5PPH("noCond")) & " AND (((FKFicheClient)=" & noFicheClient & ") AND ((NoPolice)=" & noPolice & ") AND ((DlSequence)=" & noSeq & ") );", False)
                If dtVH.Rows.Count > 0 Then
                    If UCase(dtVH.Rows(0)("Infirm").ToString.Trim) = "OUI" Or UCase(dtVH.Rows(0)("Infirm").ToString.Trim) = "YES" Or UCase(dtVH.Rows(0)("Infirm").ToString.Trim) = "1" Or UCase(dtVH.Rows(0)("Infirm").ToString.Trim) = "-1" Then
                        ld_6SAD.DISIN.CSIOValue = "Y"
                    Else
                        ld_6SAD.DISIN.CSIOValue = "N"
                    End If
                End If
                dtVH = Nothing
            End If
            ld_6SAD.ZZDEL_3.CSIOValue = ""
            ld_6SAD.ZZDEL_4.CSIOValue = ""
            ld_6SAD.SENCI.CSIOValue = ""
            ld_6SAD.LICSV.CSIOValue = ""
            ld_6SAD.RSVP.CSIOValue = ""
            ld_6SAD.INSCA.CSIOValue = ""
            ' A non-empty CodeProf is copied to EMPCD whether or not it starts with a digit. An
            ' empty one gives an empty EMPCD.
            If Len(ld_5PPH("CodeProf").ToString) > 0 Then
                If IsNumeric(Left(ld_5PPH("CodeProf").ToString, 1)) Then
                    If String.IsNullOrEmpty(ld_5PPH("CodeProf").ToString) Then
                        ld_6SAD.EMPCD.CSIOValue = ""
                    Else
                        ld_6SAD.EMPCD.CSIOValue = ld_5PPH("CodeProf").ToString
                    End If
                Else
                    ld_6SAD.EMPCD.CSIOValue = ld_5PPH("CodeProf").ToString
                End If
            Else
                ld_6SAD.EMPCD.CSIOValue = ""
            End If

            ' RSA sends the profession code trimmed.
            If TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_6SAD.EMPCD.CSIOValue = ld_5PPH("CodeProf").ToString.Trim
                ' The insured's Prenom and Nom come from Clients through Polices.FKAssure. The
                ' Using block disposes the table once the comparison is done.
                Using dtPrNom As DataTable = G_DBConnection.GetDataTable("SELECT C.Prenom,C.Nom FROM Clients AS C JOIN Polices AS P ON P.FKAssure = C.PKClient WHERE P.FKFicheCLient=" & noFicheClient & " AND P.PoliceNum=" & noPolice & ";", False)
                    ' When the driver's name contains both the insured's first and last name, the
                    ' same code is also written to the 5VELVOVO record already in the list.
                    If dtPrNom.Rows.Count > 0 AndAlso (ld_5PPH("CondNom").ToString.ToUpper.Contains(dtPrNom.Rows(0)("Prenom").ToString.ToUpper.Trim) And ld_5PPH("CondNom").ToString.ToUpper.Contains(dtPrNom.Rows(0)("Nom").ToString.ToUpper.Trim)) Then
                        ld_5VELVOVO.EMPCD.CSIOValue = ld_5PPH("CodeProf").ToString.Trim
                    End If
                End Using
            End If
            ld_6SAD.SAD30A.CSIOValue = ""
            ld_6SAD.SAD30B.CSIOValue = ""
            ld_6SAD.SAD30C.CSIOValue = ""
            ld_6SAD.SAD30D.CSIOValue = ""
            ld_6SAD.HIRDT.CSIOValue = CSIODate(ld_5PPH("DateEmb"))
            ' The years from CDAvecDepuis to now, as the download counts them back. A missing date
            ' gives two spaces.
            ld_6SAD.YRSKN.CSIOValue = If(CSIODate(ld_5PPH("CDAvecDepuis")).Trim = "", "  ", DateDiff(DateInterval.Year, CDate(ld_5PPH("CDAvecDepuis")), Now).ToString("00"))
            ld_6SAD.FINRI.CSIOValue = ""
            ld_6SAD.FILPR.CSIOValue = ""
            ' DTLIC carries the full licence date as YYYYMMDD, while LICDT above holds only the
            ' year count.
            ld_6SAD.DTLIC.CSIOValue = CSIODate(ld_5PPH("DatePermCan"), "YYYYMMDD")
            ld_6SAD.DTLIC_1.CSIOValue = ""
            ' LICCD defaults to G, but N and RSA send a single space.
            ld_6SAD.LICCD.CSIOValue = "G"
            If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_6SAD.LICCD.CSIOValue = " "
            End If
            ld_6SAD.LICCD_1.CSIOValue = ""
            ld_6SAD.MVRDT.CSIOValue = ""
            ld_6SAD.NONSK.CSIOValue = ""
            ld_6SAD.PDPRF.CSIOValue = ""
            ' VEHD1 is the proposal's DteCond, the same value for every driver.
            ld_6SAD.VEHD1.CSIOValue = CSIODate(dt2.Rows(0)("DteCond"), "YYYYMMDD")
            ld_6SAD.EMPL.CSIOValue = ld_5PPH("EmplNom").ToString
            vCDownload.lstTrans.Add(ld_6SAD)

            ' The 9SAD gets the same driver index as its 6SAD through noSAD2 and is parented to
            ' 5BPI.
            noSAD2 = noSAD2 + 1
            Dim ld_9SAD = New cDownload.ld_9SAD(True)
            ld_9SAD.SousEntete.GroupLevel = "F2"
            ld_9SAD.SousEntete.Iteration = noSAD2.ToString("0000")
            ld_9SAD.SousEntete.SetParent(ld_5BPI)
            ld_9SAD.ADLN1.CSIOValue = ""
            ld_9SAD.ADLN2.CSIOValue = ""
            ld_9SAD.CITY.CSIOValue = ""
            ld_9SAD.PROV.CSIOValue = ""
            ld_9SAD.POSCD.CSIOValue = ""
            ld_9SAD.PHONE.CSIOValue = ""
            ld_9SAD.DTLIC.CSIOValue = ""
            ld_9SAD.LICCD.CSIOValue = ""
            ld_9SAD.SAD59A.CSIOValue = ""
            ld_9SAD.SAD59B.CSIOValue = ""
            ld_9SAD.SAD59C.CSIOValue = ""
            ld_9SAD.SAD59D.CSIOValue = ""
            ld_9SAD.SAD59E.CSIOValue = ""
            ld_9SAD.SAD60.CSIOValue = ""
            ld_9SAD.SAD60A.CSIOValue = ""
            ld_9SAD.SAAQI.CSIOValue = ""
            ' By default INSD1 and INSD2 take the proposal's DteProp and DteCond, or eight spaces
            ' when missing. RSA replaces them with the driver's own CDAssDepuis and CDPrincDepuis.
            ld_9SAD.INSD1.CSIOValue = CSIODate(dt2.Rows(0)("DteProp"), "YYYYMMDD", "        ")
            ld_9SAD.INSD2.CSIOValue = CSIODate(dt2.Rows(0)("DteCond"), "YYYYMMDD", "        ")
            If TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_9SAD.INSD1.CSIOValue = CSIODate(ld_5PPH("CDAssDepuis"), "YYYYMMDD")
                ld_9SAD.INSD2.CSIOValue = CSIODate(ld_5PPH("CDPrincDepuis"), "YYYYMMDD")
            End If
            ld_9SAD.RSTCD.CSIOValue = ""
            ld_9SAD.RETIR.CSIOValue = ""
            ' PCRDT is the proposal's DateSign written as YYYYMMDD, or eight spaces when missing.
            ld_9SAD.PCRDT.CSIOValue = CSIODate(dt2.Rows(0)("DateSign"), "YYYYMMDD", "        ")
            vCDownload.lstTrans.Add(ld_9SAD)

            'Sinistres lorsque le sinsitre est ouvert , afin d'ajuster l'experience du conducteur

            Dim dt9 As DataTable = G_DBConnection.GetDataTable("SELECT * FROM Sinistres WHERE NoCond=" & CInt(ld_5PPH("noCond")) & " AND (((FKFicheClient)=" & noFicheClient & ") AND ((NoPolice)=" & noPolice & ") AND ((DlSequence)=" & noSeq & ") );", False)
            ' Every Sinistres row for this driver becomes a 6ACH parented to 5BPI, with no filter
            ' on apcv. FXID4 holds the VH value, and DRVNM is copied from the driver's 6SAD.
            For Each ld_6SAH As DataRow In dt9.Rows
                noSAH = noSAH + 1
                Dim ld_6ACH = New cDownload.ld_6ACH(True)
                ld_6ACH.SousEntete.GroupLevel = "F2"
                ld_6ACH.SousEntete.Iteration = noSAH.ToString("0000")
                ld_6ACH.SousEntete.SetParent(ld_5BPI)
                ld_6ACH.FXID4.SetValue = ld_6SAH("VH")
                ld_6ACH.RESPC.CSIOValue = ""
                ld_6ACH.FXID4_1.Value = CDbl(ld_6SAH("noCond"))
                ld_6ACH.DRVNM.CSIOValue = ld_6SAD.DRVNM.CSIOValue

                If ld_6SAH("Details").ToString > "" Then
                    ld_6ACH.ACDES.CSIOValue = ld_6SAH("Details").ToString
                Else
                    ld_6ACH.ACDES.CSIOValue = "N.C."
                End If
                ' Each of the five YN flags becomes Y only when the stored value is exactly T.
                If ld_6SAH("BIYN").ToString = "T" Then
                    ld_6ACH.CAGCD.CSIOValue = "Y"
                Else
                    ld_6ACH.CAGCD.CSIOValue = "N"
                End If
                If ld_6SAH("PDYN").ToString = "T" Then
                    ld_6ACH.CAGCD_1.CSIOValue = "Y"
                Else
                    ld_6ACH.CAGCD_1.CSIOValue = "N"
                End If
                If ld_6SAH("AccYN").ToString = "T" Then
                    ld_6ACH.CAGCD_2.CSIOValue = "Y"
                Else
                    ld_6ACH.CAGCD_2.CSIOValue = "N"
                End If
                If ld_6SAH("ColYN").ToString = "T" Then
                    ld_6ACH.CAGCD_3.CSIOValue = "Y"
                Else
                    ld_6ACH.CAGCD_3.CSIOValue = "N"
                End If
                If ld_6SAH("OPDYN").ToString = "T" Then
                    ld_6ACH.CAGCD_4.CSIOValue = "Y"
                Else
                    ld_6ACH.CAGCD_4.CSIOValue = "N"
                End If
                ' A blank amount is sent as eight "?" characters. A filled one is converted
                ' through EvrorenCDec.
                If ld_6SAH("BI").ToString > "" Then
                    ld_6ACH.BIAMT.Value = Convert.ToDouble(EvrorenCDec(ld_6SAH("BI")))
                Else
                    ld_6ACH.BIAMT.CSIOValue = "????????"
                End If
                If ld_6SAH("PD").ToString > "" Then
                    ld_6ACH.PDAMT.Value = Convert.ToDouble(EvrorenCDec(ld_6SAH("PD")))
                Else
                    ld_6ACH.PDAMT.CSIOValue = "????????"
                End If
                If ld_6SAH("Acc").ToString > "" Then
                    ld_6ACH.ACCAP.Value = Convert.ToDouble(EvrorenCDec(ld_6SAH("Acc")))
                Else
                    ld_6ACH.ACCAP.CSIOValue = "????????"
                End If
                If ld_6SAH("Col").ToString > "" Then
                    ld_6ACH.COLAT.Value = Convert.ToDouble(EvrorenCDec(ld_6SAH("Col")))
                Else
                    ld_6ACH.COLAT.CSIOValue = "????????"
                End If
                If ld_6SAH("OPD").ToString > "" Then
                    ld_6ACH.OPDAT.Value = Convert.ToDouble(EvrorenCDec(ld_6SAH("OPD")))
                Else
                    ld_6ACH.OPDAT.CSIOValue = "????????"
                End If
                ' RespPourc is written as three digits, so 50 gives 050. A non-numeric value gives
                ' ???.
                If IsNumeric(ld_6SAH("RespPourc").ToString) Then
                    ld_6ACH.RESPC.CSIOValue = CInt(ld_6SAH("RespPourc")).ToString("000")
                Else
                    ld_6ACH.RESPC.CSIOValue = "???"
                End If
                ld_6ACH.ZZZZZ_1.CSIOValue = ""
                ld_6ACH.DTLOS.CSIOValue = CSIODate(ld_6SAH("SDateEff"))
                ' FXID4_2 repeats the running claim number that is also used as the Iteration.
                ld_6ACH.FXID4_2.CSIOValue = noSAH.ToString("0000")
                ld_6ACH.ZZZZZ_2.CSIOValue = ""
                ld_6ACH.COCD.CSIOValue = ""
                If TypeTransaction = Libs.TypeTransaction.N Then
                    Debug.Print("Finir BROVADA")
                End If
                vCDownload.lstTrans.Add(ld_6ACH)


                'Les sinistres "Reel" sont envoyés à nouveau ACORD
                If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
                    ' For N and RSA, ZZZZZ_2 is set from CodeDetails after the 6ACH is already in
                    ' the list. A 9ACH with the same Iteration then carries the company reference,
                    ' the Ferme flag as Y or N, and TypeSin.
                    ld_6ACH.ZZZZZ_2.CSIOValue = ld_6SAH("CodeDetails").ToString

                    Dim ld_9ACH = New cDownload.ld_9ACH(True)
                    ld_9ACH.SousEntete.GroupLevel = "F2"
                    ld_9ACH.SousEntete.Iteration = noSAH.ToString("0000")
                    ld_9ACH.SousEntete.SetParent(ld_5BPI)
                    ld_9ACH.FILNO.CSIOValue = ld_6SAH("CieRef").ToString
                    ld_9ACH.CLSET.CSIOValue = IIf(CBool(ld_6SAH("Ferme")), "Y", "N")
                    ld_9ACH.NLSCD.CSIOValue = ld_6SAH("TypeSin").ToString
                    vCDownload.lstTrans.Add(ld_9ACH)

                End If
            Next

            ' noCondam restarts for each driver because the 6SAH convictions are parented to that
            ' driver's 6SAD, not to 5BPI.
            noCondam = 0
            Dim dt10 As DataTable = G_DBConnection.GetDataTable("SELECT * FROM AutoConducteurCondamnation WHERE NoCond=" & CInt(ld_5PPH("noCond")) & " AND (((FKFicheClient)=" & noFicheClient & ") AND ((NoPolice)=" & noPolice & ") AND ((DlSequence)=" & noSeq & ") );", False)

            For Each ld_6SAH As DataRow In dt10.Rows
                ' A conviction without a valid date later than the DateSerial floor is skipped and
                ' does not use up a number.
                If IsDate(ld_6SAH("DateCondam")) AndAlso ld_6SAH("DateCondam") > DateSerial(1753, 1, 1) Then
                    noCondam = noCondam + 1
                    Dim ld_6SAH2 = New cDownload.ld_6SAH(True)
                    ld_6SAH2.SousEntete.GroupLevel = "F3"
                    ld_6SAH2.SousEntete.Iteration = noCondam.ToString("0000")
                    ld_6SAH2.SousEntete.SetParent(ld_6SAD)
                    ld_6SAH2.CACCD.CSIOValue = CSIODate(ld_6SAH("DateCondam"))
                    ld_6SAH2.CONCD.CSIOValue = ld_6SAH("Code").ToString
                    ld_6SAH2.NUMOF.CSIOValue = ""
                    ld_6SAH2.ITRNO.CSIOValue = ""
                    ld_6SAH2.ZZDEL.CSIOValue = ""
                    ld_6SAH2.RSVP.CSIOValue = ""
                    vCDownload.lstTrans.Add(ld_6SAH2)
                End If
            Next

        Next

        ' noSAV1 and noSAV number the 6SAV and 9SAV of each vehicle. noSAV2 numbers the 6SAC
        ' coverages and is not reset between vehicles, so the second vehicle's first coverage
        ' continues after the first vehicle's last one.
        Dim noSAV1 As Integer = 0
        Dim noSAV As Integer = 0
        Dim noSAV2 As Integer = 0
        Dim dt5 As DataTable = G_DBConnection.GetDataTable("SELECT * FROM AutoVehicules" _
                                                              & " WHERE FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", False)

        Dim P2 As String = ","
        Dim NAME1 As String
        For Each ld_7SAV As DataRow In dt5.Rows
            noSAV1 = noSAV1 + 1
            Dim ld_6SAV = New cDownload.ld_6SAV(True)
            ld_6SAV.SousEntete.GroupLevel = "R1"
            ld_6SAV.SousEntete.Iteration = noSAV1.ToString("0000")
            ld_6SAV.SousEntete.SetParent(ld_5LAG)
            ' VEHNO fills both VEHNO and FXID4. When it is numeric, FXID4 is rewritten as four
            ' digits, so 3 becomes 0003.
            ld_6SAV.VEHNO.Value = CDbl(ld_7SAV("VEHNO"))
            ld_6SAV.FXID4.Value = CDbl(ld_7SAV("VEHNO"))
            If IsNumeric(ld_7SAV("VEHNO")) Then _
                 ld_6SAV.FXID4.CSIOValue = CInt(ld_7SAV("VEHNO")).ToString("0000")
            ' CarCode is left-padded with zeros and cut to four characters: 123 gives 0123 and
            ' 12345 gives 1234.
            ld_6SAV.VEHCO.CSIOValue = Left(ld_7SAV("CarCode").ToString.PadLeft(4, "0"), 4)
            ld_6SAV.VEHYR.CSIOValue = ld_7SAV("Annee").ToString
            ' After slashes become spaces, Marque is split into make and model at its first space,
            ' but only when that space is past position 3. So ABCD EFG gives make ABCD and model
            ' EFG, while AB CD stays whole as the make.
            NAME1 = Replace(ld_7SAV("Marque").ToString, "/", " ")
            Dim ESP As Integer = InStr(NAME1, " ")
            If ESP > 3 Then
                ld_6SAV.VEHMK.CSIOValue = Left(NAME1, ESP).Trim
                ld_6SAV.VEHMD.CSIOValue = Mid(NAME1, ESP + 1).Trim
            Else
                ld_6SAV.VEHMK.CSIOValue = NAME1
                ld_6SAV.VEHMD.CSIOValue = ""
            End If
            ld_6SAV.BODCT.CSIOValue = ld_7SAV("Type").ToString
            ' When Type is blank but a serial number exists, the body type is taken from any
            ' AutoVehicules row with the same trimmed Serie and a non-blank Type, and upper-cased.
            ' The result is two spaces when no such row is found. Backslashes and single quotes in
            ' the serial are escaped for the SQL literal.
            If ld_7SAV("Type").ToString.Trim = "" And ld_7SAV("Serie").ToString.Trim <> "" Then
                ld_6SAV.BODCT.CSIOValue = G_DBConnection.GetDataScalar("SELECT `Type` FROM `AutoVehicules` WHERE Trim(Serie)='" & ld_7SAV("Serie").ToString.Trim.Replace("\", "\\").Replace("'", "''") & "' AND TRIM(`Type`)<>'' LIMIT 1;", "  ").ToString.ToUpper
            End If

            ld_6SAV.VIN.CSIOValue = ld_7SAV("Serie").ToString
            ld_6SAV.NOCYL.CSIOValue = ld_7SAV("Cyl").ToString
            ld_6SAV.DISPL.CSIOValue = " "
            ' For N and RSA, a numeric Cyl is sent as two digits, so 6 gives 06. For body types MC
            ' and AT the value is sent instead as a four-digit DISPL, so 650 gives 0650, and NOCYL
            ' is blanked.
            If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
                If IsNumeric(ld_7SAV("Cyl")) Then
                    ld_6SAV.NOCYL.CSIOValue = CInt(ld_7SAV("Cyl")).ToString("00")
                    Select Case UCase(ld_6SAV.BODCT.Value)
                        Case "MC", "AT"
                            ld_6SAV.NOCYL.CSIOValue = "  "
                            ld_6SAV.DISPL.CSIOValue = CInt(ld_7SAV("Cyl")).ToString("0000")
                    End Select
                End If
            End If
            ' The purchase date keeps the first four characters of CSIODate's AYMMDD output, which
            ' are the decade-coded year and the month. Year 2019, month 7 gives B907. AchAn and
            ' AchMois must both be numeric.
            If ld_7SAV("AchAn").ToString.Length > 0 And ld_7SAV("AchMois").ToString.Length > 0 Then
                If IsNumeric(ld_7SAV("AchAn").ToString) And IsNumeric(ld_7SAV("AchMois").ToString) _
                       Then ld_6SAV.DTPUR.CSIOValue = Left(CSIODate(DateSerial(ld_7SAV("AchAn"), ld_7SAV("AchMois"), 1)), 4)
            End If
            ld_6SAV.NEWUS.CSIOValue = ld_7SAV("NU").ToString
            ld_6SAV.PURPR.SetValue = ld_7SAV("Vach")
            ld_6SAV.LIST.SetValue = ld_7SAV("VN")
            ld_6SAV.TRUCK.CSIOValue = ""
            ld_6SAV.PROV.CSIOValue = QC
            ld_6SAV.GARCD.CSIOValue = ""

            ' RSA marks GARCD as U.
            If TypeTransaction = Libs.TypeTransaction.RSA Then ld_6SAV.GARCD.CSIOValue = "U"
            ld_6SAV.RATER.CSIOValue = ld_7SAV("Terr").ToString
            ld_6SAV.TWNCD.CSIOValue = ld_7SAV("CVil").ToString
            ld_6SAV.LOCAT.CSIOValue = ld_7SAV("Loue").ToString
            ld_6SAV.DRICL.CSIOValue = ld_7SAV("classe").ToString
            ld_6SAV.SUBCL.CSIOValue = "1"
            ld_6SAV.DRTPL.CSIOValue = ld_7SAV("tpl").ToString
            ld_6SAV.DRCOL.CSIOValue = ld_7SAV("DCCL").ToString
            ld_6SAV.VEHRG.CSIOValue = ld_7SAV("GT").ToString
            ld_6SAV.COASV.CSIOValue = ""
            ld_6SAV.FACIN.CSIOValue = "N"

            ' FXID4_1 to FXID4_3 start from CD1 to CD3 and are later replaced by NoCondPrinc and
            ' NoCondOcc1 to NoCondOcc3 when those are numeric. The later assignments are the ones
            ' sent.
            If IsNumeric(ld_7SAV("CD1")) Then _
                 ld_6SAV.FXID4_1.SetValue = CInt(ld_7SAV("CD1")).ToString("0000")
            ld_6SAV.DRPCT.CSIOValue = ""
            If IsNumeric(ld_7SAV("CD2")) Then _
                 ld_6SAV.FXID4_2.CSIOValue = CInt(ld_7SAV("CD2")).ToString("0000")
            ld_6SAV.DRPCT_1.CSIOValue = ""
            If IsNumeric(ld_7SAV("CD3")) Then _
                 ld_6SAV.FXID4_3.CSIOValue = CInt(ld_7SAV("CD3")).ToString("0000")
            ld_6SAV.DRPCT_2.CSIOValue = ""
            ld_6SAV.FXID4_4.CSIOValue = ""
            ld_6SAV.DRPCT_3.CSIOValue = ""
            ld_6SAV.FXID4_5.CSIOValue = ""
            ld_6SAV.DRPCT_4.CSIOValue = ""
            If IsNumeric(ld_7SAV("NoCondPrinc")) Then _
                 ld_6SAV.FXID4_1.CSIOValue = CInt(ld_7SAV("NoCondPrinc")).ToString("0000")
            If IsNumeric(ld_7SAV("NoCondOcc1")) Then _
                              ld_6SAV.FXID4_2.CSIOValue = CInt(ld_7SAV("NoCondOcc1")).ToString("0000")
            If IsNumeric(ld_7SAV("NoCondOcc2")) Then _
                             ld_6SAV.FXID4_3.CSIOValue = CInt(ld_7SAV("NoCondOcc2")).ToString("0000")
            If IsNumeric(ld_7SAV("NoCondOcc3")) Then _
                             ld_6SAV.FXID4_4.CSIOValue = CInt(ld_7SAV("NoCondOcc3")).ToString("0000")
            ' A driver reference of 0000 means no driver and is blanked to four spaces.
            If ld_6SAV.FXID4_1.CSIOValue = "0000" Then ld_6SAV.FXID4_1.CSIOValue = "    "
            If ld_6SAV.FXID4_2.CSIOValue = "0000" Then ld_6SAV.FXID4_2.CSIOValue = "    "
            If ld_6SAV.FXID4_3.CSIOValue = "0000" Then ld_6SAV.FXID4_3.CSIOValue = "    "
            If ld_6SAV.FXID4_4.CSIOValue = "0000" Then ld_6SAV.FXID4_4.CSIOValue = "    "

            ' For N, driver shares are assigned: 100 for the principal slot and 015 for each
            ' filled occasional slot. ? characters are ignored when checking whether a slot is
            ' filled. NoCondSec goes into FXID4_5, with DRPCT_4 set to 000 unless FXID4_5 equals
            ' 0000.
            If TypeTransaction = Libs.TypeTransaction.N Then
                If ld_6SAV.FXID4_1.CSIOValue.Trim.Replace("?", "") <> "" Then _
                     ld_6SAV.DRPCT.CSIOValue = "100"
                If ld_6SAV.FXID4_2.CSIOValue.Trim.Replace("?", "") <> "" Then _
                     ld_6SAV.DRPCT_1.CSIOValue = "015"
                If ld_6SAV.FXID4_3.CSIOValue.Trim.Replace("?", "") <> "" Then _
                     ld_6SAV.DRPCT_2.CSIOValue = "015"
                If ld_6SAV.FXID4_4.CSIOValue.Trim.Replace("?", "") <> "" Then _
                     ld_6SAV.DRPCT_3.CSIOValue = "015"
                If IsNumeric(ld_7SAV("NoCondSec")) Then
                    ld_6SAV.FXID4_5.CSIOValue = CInt(ld_7SAV("NoCondSec")).ToString("0000")
                End If
                If ld_6SAV.FXID4_5.CSIOValue = "0000" Then
                    ld_6SAV.FXID4_5.CSIOValue = "    "
                Else
                    ld_6SAV.DRPCT_4.CSIOValue = "000"
                End If
            End If
            ' PLEBU is P when UsageP maps to Y and B otherwise, including a missing UsageP, which
            ' GetYNInterogation turns into ?.
            ld_6SAV.PLEBU.CSIOValue = IIf(GetYNInterogation(ld_7SAV("UsageP"), "?").ToString = "Y", "P", "B")

            If IsNumeric(ld_7SAV("DisTrv")) Then
                ld_6SAV.DISCO.Value = CDbl(ld_7SAV("DisTrv"))
            End If
            If IsNumeric(ld_7SAV("DISAN")) Then
                ld_6SAV.DISAN.Value = CDbl(ld_7SAV("DISAN"))
            End If
            ' The vehicle flags go through GetYNInterogation, with ? for missing values.
            ld_6SAV.GOODS.CSIOValue = GetYNInterogation(ld_7SAV("VUtTrspOnerY"), "?")
            ld_6SAV.RENT.CSIOValue = "N"
            ld_6SAV.CARRY.CSIOValue = GetYNInterogation(ld_7SAV("CoVoitY"), "?")
            ld_6SAV.EXPLO.CSIOValue = GetYNInterogation(ld_7SAV("TrspExpl"), "?")
            ld_6SAV.CARUE.CSIOValue = GetYNInterogation(ld_7SAV("TrspPers"), "?")
            ld_6SAV.NOPAS.CSIOValue = "00"
            ld_6SAV.ZZDEL.CSIOValue = ld_7SAV("AvCode").ToString
            ld_6SAV.POWER.CSIOValue = "3"
            ld_6SAV.MODIN.CSIOValue = GetYNInterogation(ld_7SAV("Modify"), "?")
            ld_6SAV.VAMOD.CSIOValue = ""
            ld_6SAV.EXREP.CSIOValue = GetYNInterogation(ld_7SAV("TrspPers"), "?")
            ld_6SAV.MULTI.CSIOValue = ld_7SAV("Plur").ToString
            ld_6SAV.PREDE.CSIOValue = ""
            ld_6SAV.TX.CSIOValue = ""
            ld_6SAV.RAPL.CSIOValue = ""
            ld_6SAV.DRTPD.CSIOValue = ld_7SAV("tpl").ToString
            ld_6SAV.DRAB.CSIOValue = ld_7SAV("DossierFM").ToString
            ld_6SAV.VEHLN.CSIOValue = ""
            ld_6SAV.FXID4_6.CSIOValue = ""

            vCDownload.lstTrans.Add(ld_6SAV)

            'Renseignement circulation ONCOVERED(ou circulation habituelle) DAE 
            noSAV = noSAV + 1
            ' Every vehicle gets a 9SAV with DISAN fixed at 000000. Its counter noSAV runs in step
            ' with noSAV1.
            Dim ld_9SAV = New cDownload.ld_9SAV(True)
            ld_9SAV.SousEntete.GroupLevel = "R1"
            ld_9SAV.SousEntete.Iteration = noSAV.ToString("0000")
            ld_9SAV.SousEntete.SetParent(ld_5LAG)
            ld_9SAV.PROV.CSIOValue = QC
            If TypeTransaction = Libs.TypeTransaction.RSA Then ld_9SAV.PROV.Value = "" '29/03/2021 mettre à vide
            ld_9SAV.POUT1.CSIOValue = ""
            ld_9SAV.DISAN.CSIOValue = "000000"
            ld_9SAV.VSBCD.CSIOValue = ""
            ld_9SAV.DECTP.CSIOValue = ""
            ld_9SAV.ZZDEL.CSIOValue = ""
            ld_9SAV.ATMCD.CSIOValue = ""
            ld_9SAV.VEHRG.CSIOValue = ""
            ld_9SAV.VEHRG_1.CSIOValue = ""
            ld_9SAV.VEHRG_2.CSIOValue = ""
            ld_9SAV.VEHIN.CSIOValue = ""
            ld_9SAV.TLANO.CSIOValue = ""
            ld_9SAV.RPINR.CSIOValue = ""
            ld_9SAV.DRDCP.CSIOValue = ""
            ld_9SAV.WIDTH.CSIOValue = ""
            ld_9SAV.TIERS.CSIOValue = ""
            ld_9SAV.COCD.CSIOValue = ""
            ld_9SAV.TRDTM.CSIOValue = ""
            vCDownload.lstTrans.Add(ld_9SAV)

            ' For N and RSA, each AutoCreanciers row for this vehicle gives a 5AOI and 9AOI pair
            ' parented to the 6SAV, both with the same number. NombreCrancier restarts for each
            ' vehicle.
            If TypeTransaction = Libs.TypeTransaction.N Or TypeTransaction = Libs.TypeTransaction.RSA Then
                Dim NombreCrancier = 0
                Dim dtAutoCreanciers As DataTable = G_DBConnection.GetDataTable("SELECT * FROM AutoCreanciers WHERE VehNo=" & ld_7SAV("VEHNO").ToString & " AND FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", False)
                For Each drCrancier As DataRow In dtAutoCreanciers.Rows
                    Debug.Print("Premiere fois qu'on a un créancier")
                    NombreCrancier = NombreCrancier + 1
                    Dim ld_5AOI = New cDownload.ld_5AOI(True)
                    Dim ld_9AOI = New cDownload.ld_9AOI(True)
                    ld_5AOI.SousEntete.GroupLevel = "R2"
                    ld_5AOI.SousEntete.Iteration = NombreCrancier.ToString("0000")
                    ld_5AOI.SousEntete.SetParent(ld_6SAV)
                    ld_9AOI.SousEntete.GroupLevel = "R2"
                    ld_9AOI.SousEntete.Iteration = NombreCrancier.ToString("0000")
                    ld_9AOI.SousEntete.SetParent(ld_6SAV)
                    ld_5AOI.FXID3.CSIOValue = NombreCrancier.ToString("000")
                    ' TypeCre L maps to LR and C maps to LH. Any other value gives two spaces.
                    If drCrancier("TypeCre").ToString = "L" Then
                        ld_5AOI.INTCD.CSIOValue = "LR"
                    ElseIf drCrancier("TypeCre").ToString = "C" Then
                        ld_5AOI.INTCD.CSIOValue = "LH"
                    Else
                        ld_5AOI.INTCD.CSIOValue = "  "
                    End If
                    ld_5AOI.INAME.CSIOValue = "O" + drCrancier("CRNom").ToString
                    ld_5AOI.INAME.CSIOValue = ld_5AOI.INAME.CSIOValue.Replace("?", " ")
                    ' A street longer than 30 characters is split at 30, as for the Habi
                    ' locations.
                    If drCrancier("CRRue").ToString.Length > 30 Then
                        ld_9AOI.ADLN1.CSIOValue = Mid(drCrancier("CRRue").ToString, 1, 30)
                        ld_9AOI.ADLN2.CSIOValue = Mid(drCrancier("CRRue").ToString, 31)
                    Else
                        ld_9AOI.ADLN1.CSIOValue = drCrancier("CRRue").ToString
                        ld_9AOI.ADLN2.Value = ""
                    End If
                    Dim tVille = drCrancier("CRVille").ToString
                    ' A trailing period is dropped first. Then a comma within the last four
                    ' characters separates city from province: ABC, qc gives city ABC and province
                    ' QC. Without such a comma, the whole text is the city and the province is two
                    ' spaces.
                    If Right(tVille, 1) = "." Then tVille = Left(tVille, Len(tVille) - 1)
                    If InStrRev(tVille, ",") > 0 AndAlso InStrRev(tVille, ",") > Len(tVille) - 4 Then
                        ld_9AOI.CITY.CSIOValue = Left(tVille, InStrRev(tVille, ",") - 1)
                        ld_9AOI.PROV.CSIOValue = Right(tVille, 2).ToUpper
                    Else
                        ld_9AOI.CITY.CSIOValue = tVille
                        ld_9AOI.PROV.CSIOValue = "  "
                    End If
                    ld_9AOI.POSCD.CSIOValue = Replace(drCrancier("CrCPostal").ToString, " ", "")
                    vCDownload.lstTrans.Add(ld_5AOI)
                    vCDownload.lstTrans.Add(ld_9AOI)
                Next
            End If

            ' Each coverage in this block is emitted when its column's text sorts after a single
            ' space, which includes 0. AL gives TP with the amount in LMT1. B1L, B2L, B3L, B4L and
            ' CAPL give AP, COL, CMP, SP and 34, with the amount in DEAMT.
            If ld_7SAV("AL").ToString > " " Then
                noSAV2 = noSAV2 + 1

                Dim ld_6SAC = New cDownload.ld_6SAC(True)
                ld_6SAC.SousEntete.GroupLevel = "W1"
                ld_6SAC.SousEntete.Iteration = noSAV2.ToString("0000")
                ld_6SAC.SousEntete.SetParent(ld_6SAV)
                ld_6SAC.AUCOV.CSIOValue = "TP   "
                ld_6SAC.EFFDT.CSIOValue = ""
                ld_6SAC.EXPDT.CSIOValue = ""
                ld_6SAC.COINS.CSIOValue = ""
                ld_6SAC.RATE.CSIOValue = ""
                ld_6SAC.FPREM.Value = 0
                ld_6SAC.CPREM.CSIOValue = ""
                ld_6SAC.OCCUR.CSIOValue = ""
                ld_6SAC.FRMNO.CSIOValue = ""
                ld_6SAC.FEDDT.CSIOValue = ""
                ld_6SAC.LMT1.SetValue = ld_7SAV("AL")
                ld_6SAC.LMT2.CSIOValue = ""
                ld_6SAC.DEAMT.CSIOValue = ""
                ld_6SAC.NUMV.CSIOValue = ""
                ld_6SAC.AUOPT.CSIOValue = ""
                ld_6SAC.DESC.CSIOValue = ""
                ld_6SAC.YNIND.CSIOValue = ""
                vCDownload.lstTrans.Add(ld_6SAC)
            End If

            If ld_7SAV("B1L").ToString > " " Then
                noSAV2 = noSAV2 + 1

                Dim ld_6SAC = New cDownload.ld_6SAC(True)
                ld_6SAC.SousEntete.GroupLevel = "W1"
                ld_6SAC.SousEntete.Iteration = noSAV2.ToString("0000")
                ld_6SAC.SousEntete.SetParent(ld_6SAV)
                ld_6SAC.AUCOV.CSIOValue = "AP   "
                ld_6SAC.EFFDT.CSIOValue = ""
                ld_6SAC.EXPDT.CSIOValue = ""
                ld_6SAC.COINS.CSIOValue = ""
                ld_6SAC.RATE.CSIOValue = ""
                ld_6SAC.FPREM.Value = 0
                ld_6SAC.CPREM.CSIOValue = ""
                ld_6SAC.OCCUR.CSIOValue = ""
                ld_6SAC.FRMNO.CSIOValue = ""
                ld_6SAC.FEDDT.CSIOValue = ""
                ld_6SAC.LMT1.CSIOValue = ""
                ld_6SAC.LMT2.CSIOValue = ""
                ld_6SAC.DEAMT.SetValue = ld_7SAV("B1L")
                ld_6SAC.NUMV.CSIOValue = ""
                ld_6SAC.AUOPT.CSIOValue = ""
                ld_6SAC.DESC.CSIOValue = ""
                ld_6SAC.YNIND.CSIOValue = ""
                vCDownload.lstTrans.Add(ld_6SAC)
            End If

            If ld_7SAV("B2L").ToString > " " Then
                noSAV2 = noSAV2 + 1

                Dim ld_6SAC = New cDownload.ld_6SAC(True)
                ld_6SAC.SousEntete.GroupLevel = "W1"
                ld_6SAC.SousEntete.Iteration = noSAV2.ToString("0000")
                ld_6SAC.SousEntete.SetParent(ld_6SAV)
                ld_6SAC.AUCOV.CSIOValue = "COL  "
                ld_6SAC.EFFDT.CSIOValue = ""
                ld_6SAC.EXPDT.CSIOValue = ""
                ld_6SAC.COINS.CSIOValue = ""
                ld_6SAC.RATE.CSIOValue = ""
                ld_6SAC.FPREM.Value = 0
                ld_6SAC.CPREM.CSIOValue = ""
                ld_6SAC.OCCUR.CSIOValue = ""
                ld_6SAC.FRMNO.CSIOValue = ""
                ld_6SAC.FEDDT.CSIOValue = ""
                ld_6SAC.LMT1.CSIOValue = ""
                ld_6SAC.LMT2.CSIOValue = ""
                ld_6SAC.DEAMT.SetValue = ld_7SAV("B2L")
                ld_6SAC.NUMV.CSIOValue = ""
                ld_6SAC.AUOPT.CSIOValue = ""
                ld_6SAC.DESC.CSIOValue = ""
                ld_6SAC.YNIND.CSIOValue = ""
                vCDownload.lstTrans.Add(ld_6SAC)
            End If

            If ld_7SAV("B3L").ToString > " " Then
                noSAV2 = noSAV2 + 1

                Dim ld_6SAC = New cDownload.ld_6SAC(True)
                ld_6SAC.SousEntete.GroupLevel = "W1"
                ld_6SAC.SousEntete.Iteration = noSAV2.ToString("0000")
                ld_6SAC.SousEntete.SetParent(ld_6SAV)
                ld_6SAC.AUCOV.CSIOValue = "CMP  "
                ld_6SAC.EFFDT.CSIOValue = ""
                ld_6SAC.EXPDT.CSIOValue = ""
                ld_6SAC.COINS.CSIOValue = ""
                ld_6SAC.RATE.CSIOValue = ""
                ld_6SAC.FPREM.Value = 0
                ld_6SAC.CPREM.CSIOValue = ""
                ld_6SAC.OCCUR.CSIOValue = ""
                ld_6SAC.FRMNO.CSIOValue = ""
                ld_6SAC.FEDDT.CSIOValue = ""
                ld_6SAC.LMT1.CSIOValue = ""
                ld_6SAC.LMT2.CSIOValue = ""
                ld_6SAC.DEAMT.SetValue = ld_7SAV("B3L")
                ld_6SAC.NUMV.CSIOValue = ""
                ld_6SAC.AUOPT.CSIOValue = ""
                ld_6SAC.DESC.CSIOValue = ""
                ld_6SAC.YNIND.CSIOValue = ""
                vCDownload.lstTrans.Add(ld_6SAC)
            End If

            If ld_7SAV("B4L").ToString > " " Then
                noSAV2 = noSAV2 + 1

                Dim ld_6SAC = New cDownload.ld_6SAC(True)
                ld_6SAC.SousEntete.GroupLevel = "W1"
                ld_6SAC.SousEntete.Iteration = noSAV2.ToString("0000")
                ld_6SAC.SousEntete.SetParent(ld_6SAV)
                ld_6SAC.AUCOV.CSIOValue = "SP   "
                ld_6SAC.EFFDT.CSIOValue = ""
                ld_6SAC.EXPDT.CSIOValue = ""
                ld_6SAC.COINS.CSIOValue = ""
                ld_6SAC.RATE.CSIOValue = ""
                ld_6SAC.FPREM.Value = 0
                ld_6SAC.CPREM.CSIOValue = ""
                ld_6SAC.OCCUR.CSIOValue = ""
                ld_6SAC.FRMNO.CSIOValue = ""
                ld_6SAC.FEDDT.CSIOValue = ""
                ld_6SAC.LMT1.CSIOValue = ""
                ld_6SAC.LMT2.CSIOValue = ""
                ld_6SAC.DEAMT.SetValue = ld_7SAV("B4L")
                ld_6SAC.NUMV.CSIOValue = ""
                ld_6SAC.AUOPT.CSIOValue = ""
                ld_6SAC.DESC.CSIOValue = ""
                ld_6SAC.YNIND.CSIOValue = ""
                vCDownload.lstTrans.Add(ld_6SAC)
            End If


            If ld_7SAV("CAPL").ToString > " " Then
                noSAV2 = noSAV2 + 1

                Dim ld_6SAC = New cDownload.ld_6SAC(True)
                ld_6SAC.SousEntete.GroupLevel = "W1"
                ld_6SAC.SousEntete.Iteration = noSAV2.ToString("0000")
                ld_6SAC.SousEntete.SetParent(ld_6SAV)
                ld_6SAC.AUCOV.CSIOValue = "34   "
                ld_6SAC.EFFDT.CSIOValue = ""
                ld_6SAC.EXPDT.CSIOValue = ""
                ld_6SAC.COINS.CSIOValue = ""
                ld_6SAC.RATE.CSIOValue = ""
                ld_6SAC.FPREM.Value = 0
                ld_6SAC.CPREM.CSIOValue = ""
                ld_6SAC.OCCUR.CSIOValue = ""
                ld_6SAC.FRMNO.CSIOValue = ""
                ld_6SAC.FEDDT.CSIOValue = ""
                ld_6SAC.LMT1.CSIOValue = ""
                ld_6SAC.LMT2.CSIOValue = ""
                ld_6SAC.DEAMT.SetValue = ld_7SAV("CAPL")
                ld_6SAC.NUMV.CSIOValue = ""
                ld_6SAC.AUOPT.CSIOValue = ""
                ld_6SAC.DESC.CSIOValue = ""
                ld_6SAC.YNIND.CSIOValue = ""
                vCDownload.lstTrans.Add(ld_6SAC)
            End If

            ' Reads this vehicle's AutoAvenants rows whose FAQ is not null, not blank, not 43 or
            ' 43A, and does not start with Z. Each becomes a 6SAC with FAQ as its code, and with
            ' FAQL in LMT1 when FAQL is numeric.
            Dim dt60 As DataTable = G_DBConnection.GetDataTable("SELECT * FROM AutoAvenants WHERE NOT ISNULL(FAQ) AND TRIM(FAQ)<>'' AND TRIM(FAQ)<>'43' AND TRIM(FAQ)<>'43A' AND left(FAQ,1)<>'Z' AND VehNo=" & ld_7SAV("VEHNO").ToString & " AND FKFicheClient=" & noFicheClient & " AND NoPolice=" & noPolice & " AND DlSequence=" & noSeq & ";", False)

            For Each ld_6SAC1 As DataRow In dt60.Rows
                If ld_6SAC1("FAQ").ToString <> "" Then
                    noSAV2 = noSAV2 + 1

                    Dim ld_6SAC = New cDownload.ld_6SAC(True)
                    ld_6SAC.SousEntete.GroupLevel = "W1"
                    ld_6SAC.SousEntete.Iteration = noSAV2.ToString("0000")
                    ld_6SAC.SousEntete.SetParent(ld_6SAV)
                    ld_6SAC.AUCOV.CSIOValue = ld_6SAC1("FAQ").ToString
                    ld_6SAC.EFFDT.CSIOValue = ""
                    ld_6SAC.EXPDT.CSIOValue = ""
                    ld_6SAC.COINS.CSIOValue = ""
                    ld_6SAC.RATE.CSIOValue = ""
                    ld_6SAC.FPREM.Value = 0
                    ld_6SAC.CPREM.CSIOValue = ""
                    ld_6SAC.OCCUR.CSIOValue = ""
                    ld_6SAC.FRMNO.CSIOValue = ""
                    ld_6SAC.FEDDT.CSIOValue = ""
                    If IsNumeric(ld_6SAC1("FAQL")) Then ld_6SAC.LMT1.Value = CDbl(ld_6SAC1("FAQL")) Else ld_6SAC.LMT1.CSIOValue = ""
                    ld_6SAC.LMT2.CSIOValue = ""
                    ld_6SAC.DEAMT.CSIOValue = ""
                    ld_6SAC.NUMV.CSIOValue = ""
                    ld_6SAC.AUOPT.CSIOValue = ""
                    ld_6SAC.DESC.CSIOValue = ""
                    ld_6SAC.YNIND.CSIOValue = ""
                    vCDownload.lstTrans.Add(ld_6SAC)
                End If
            Next
        Next

        ' Same 1MHG header and 3MTG trailer as in GenererUploadHabi, including a count that
        ' includes the trailer itself.
        If Avec1MHG Then
            Dim ld_1MHG As New cDownload.ld_1MHG(True)
            ld_1MHG.MSADD.CSIOValue = "DLK               "
            ld_1MHG.MSADD_1.CSIOValue = "CQRS              "
            ld_1MHG.PSSWD.CSIOValue = "000000000000"
            ld_1MHG.SYSCD.CSIOValue = "CQRS  "
            ld_1MHG.MTDTM.CSIOValue = CSIODate(Now, "AYMMDD", "      ") & Now.ToString("HHmmss") & "0"
            ld_1MHG.CNTUN.CSIOValue = "1"
            ld_1MHG.MTRVL.CSIOValue = "98"
            ld_1MHG.TRXSF.CSIOValue = "0"

            If TypeTransaction = Libs.TypeTransaction.N Then
                ld_1MHG.MSADD_1.CSIOValue = "NEXISYS           "
            End If

            If TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_1MHG.CNTNO.CSIOValue = CodeAgenceCourtier
                ld_1MHG.MTRVL.Value = 92
                ld_1MHG.SYSCD.Value = "CQRS"
                ld_1MHG.MSADD.CSIOValue = lRec1MHG_MSADD_Ori
                ld_1MHG.MSADD_1.CSIOValue = lRec1MHG_MSADD_Des
                ld_1MHG.MSRLV.CSIOValue = "    "
                ld_1MHG.MSQNO.Value = Date.Now.Millisecond
                ld_1MHG.SPCHD.CSIOValue = ""
                ld_1MHG.MSGRC.CSIOValue = ""
                ld_1MHG.ERRCD.CSIOValue = ""
                ld_1MHG.NRFNO.Value = ""
                ld_1MHG.NRSVD.Value = "N"

            End If

            vCDownload.lstTrans.Insert(0, ld_1MHG)

            Dim ld_3MTG As New cDownload.ld_3MTG(True)
            ld_3MTG.TDMSG.Value = vCDownload.lstTrans.Count + 1

            If TypeTransaction = Libs.TypeTransaction.RSA Then
                ld_3MTG.ADDDF.Value = "0"
                ld_3MTG.COMTF.Value = "0"

            End If
            vCDownload.lstTrans.Add(ld_3MTG)
        End If

        ContenueDownload = vCDownload.GetDataCSIO

        Return ContenueDownload
    End Function

#End Region
    Public Function GenererUploadCaution(PKCaution As Long, Quote As Boolean) As String

    End Function
#Region "Utilitaires"
#Region "CSIO"

    ''' <summary>
    ''' Formats a date for a record field. DBNull, a non-date, Nothing and g_DateNull all return
    ''' DefVal, which is six spaces by default. AYMMDD codes the year in two characters: before 2000
    ''' its last two digits, and from 2000 on a decade letter (A for 2000–2009, B for 2010–2019)
    ''' followed by the last digit, so 2023 gives C3. Month and day follow as MM and dd. YYYYMMDD
    ''' writes the full year. Any other format shows a message box and returns DefVal.
    ''' </summary>
    Private Function CSIODate(maDate As Object, Optional FormatDT As String = "AYMMDD", Optional DefVal As String = "      ") As String
        If IsDBNull(maDate) Then Return DefVal
        If Not IsDate(maDate) Then Return DefVal
        If IsNothing(maDate) Then Return DefVal
        If maDate = g_DateNull Then Return DefVal

        Dim maDT As DateTime = CDate(maDate)
        Dim BaseC As String
        Dim lIndice As Short


        Select Case FormatDT
            Case "AYMMDD"
                BaseC = "00"
                ' Int truncates the decade fraction: for 2019, (2019−2000)/10 = 1.9 gives index 1,
                ' Chr(66) is B, and Substring(3) adds 9.
                If maDT.Year < 2000 Then BaseC = maDT.Year.ToString.Substring(2) Else lIndice = Int((maDT.Year - 2000) / 10) : BaseC = Chr(lIndice + 65) + maDT.Year.ToString.Substring(3)
                Return BaseC + maDT.ToString("MM") + maDT.ToString("dd")
            Case "YYYYMMDD"
                Dim BaseD As String
                BaseD = "00"
                BaseD = maDT.Year.ToString()
                Return BaseD + maDT.ToString("MM") + maDT.ToString("dd")
            Case Else
                MsgBox("contacter evroren format date non supporté")
                Return DefVal
        End Select


    End Function

    ''' <summary>
    ''' Pads val to lngTotal with the first character of Pad: on the right when Coter is RIGHT in
    ''' any letter case, on the left otherwise. A value already longer than lngTotal comes back at
    ''' full length, since PadRight and PadLeft never shorten.
    ''' </summary>
    Private Function CSIOPadStr(Coter As String, val As String, Pad As String, lngTotal As Short) As String

        If Coter.ToUpper = "RIGHT" Then
            Return val.PadRight(lngTotal, Pad)
        Else
            Return val.PadLeft(lngTotal, Pad)
        End If

    End Function

    ''' <summary>
    ''' Keeps the single characters that IsNumeric accepts, one at a time, and drops a leading 1
    ''' from a result longer than ten characters. So a 1 followed by ten digits comes back as those
    ''' ten digits, while a ten-digit result is left alone. An empty input returns an empty string.
    ''' </summary>
    Public Function CSIOEpurerNombre(aValue) As String 'extraire les chiffres
        Dim strRet As String = String.Empty
        If aValue.ToString = "" Then
            Return ""
        Else
            For i As Long = 1 To Len(aValue)
                If IsNumeric(Mid(aValue, i, 1)) Then strRet += Mid(aValue, i, 1)
            Next
        End If
        If strRet.Length > 10 AndAlso strRet.StartsWith("1") Then strRet = strRet.Substring(1)
        Return strRet
    End Function
    ''' <summary>
    ''' A three-character value is returned as it is. A five-character value is read as one leading
    ''' character plus a four-digit year, and the year is recoded like CSIODate's AYMMDD year: 12015
    ''' gives 1 plus B5, which is 1B5, and 31998 gives 398. Any other length, or a year that is not
    ''' numeric, is returned unchanged.
    ''' </summary>
    Private Function ConvertirRenovationUL(Val As String) As String
        If Val.Length = 3 Then Return Val
        If Val.Length = 5 Then
            Dim NoUL As String = Val.Substring(0, 1)
            Dim NoAnnee As String = Val.Substring(1, 4)
            If IsNumeric(NoAnnee) Then
                Dim Annee As String = "00"
                If NoAnnee < 2000 Then
                    Annee = NoAnnee.ToString.Substring(2)
                Else
                    Dim lIndice As Int16 = Int((NoAnnee - 2000) / 10)
                    Annee = Chr(lIndice + 65) + NoAnnee.ToString.Substring(3)
                End If

                Return NoUL + Annee
            Else
                Return Val
            End If
        End If

        Return Val
    End Function
#End Region

    ''' <summary>
    ''' Two Replace passes reduce runs of up to four spaces to a single space. Every ", QC" or ",
    ''' PQ" is then removed, so ABC,  QC becomes ABC, QC and then ABC.
    ''' </summary>
    Private Function extraireVille(ville As String) As String
        ville = ville.Replace("  ", " ").Replace("  ", " ")
        ville = ville.Replace(", QC", "").Replace(", PQ", "")
        Return ville
    End Function

    ''' <summary>
    ''' DBNull, Nothing or an empty string return NullRetValue, which is ? by default. A value
    ''' matched by Case 0, "0" or "N" returns N, and any value that reaches Case Else returns Y.
    ''' </summary>
    Private Function GetYNInterogation(val As Object, Optional NullRetValue As String = "?") As String
        If IsDBNull(val) Then Return NullRetValue
        If String.IsNullOrEmpty(CStr(val)) Then Return NullRetValue

        Dim vall As String = val.ToString

        If vall = "" OrElse vall = String.Empty Then Return NullRetValue
        Select Case vall
            Case 0, "0", "N"
                Return "N"
            Case Else
                Return "Y"
        End Select

    End Function

    ''' <summary>
    ''' Trims and upper-cases the input. It returns QC for an exact match in ListOfProvince,
    ''' including the empty string, or for any text containing QUE or QUÉ. Otherwise it returns the
    ''' first two characters, so ONTARIO gives ON, and a one-character value is returned as it is.
    ''' </summary>
    Private Function DetectProvince(province As String) As String

        province = province.ToUpper.Trim

        If ListOfProvince.Contains(province) Or province.ToUpper.Contains("QUE") Or province.ToUpper.Contains("QUÉ") Then
            Return QC
        End If

        If province.Length >= 2 Then Return province.ToString.Substring(0, 2).ToUpper

        Return province.ToString.ToUpper
    End Function
#End Region

    ''' <summary>
    ''' Returns an empty string for an empty or Nothing code, and the code unchanged otherwise.
    ''' Callers turn the empty result into three spaces or ???.
    ''' </summary>
    Private Function ConvertirCodeProf(CodeProf As String) As String
        Dim Prof = "???"

        If Len(CodeProf) > 0 Then
            If IsNumeric(Left(CodeProf, 1)) Then
                If String.IsNullOrEmpty(CodeProf) Then
                    Prof = ""
                Else
                    Prof = CodeProf
                End If
            Else
                Prof = CodeProf
            End If
        Else
            Prof = ""
        End If


        Return Prof
    End Function
End Module
