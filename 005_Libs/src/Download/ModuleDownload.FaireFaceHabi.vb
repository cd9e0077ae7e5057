' Builds and saves a new set of Habi* rows for one policy from a parsed cDownload transaction,
' with building, contents, coverage and premium figures for each location. FaireFaceHabi takes the
' next DlSequence for the client and policy and loads every table named in eHabiTable, filtered to
' that sequence, into one list indexed by the enum. It then fills a single HabiProp header row
' through AddProp and the 5VELVOVO record, and walks the location records to build one
' HabiEmplacements row each. Creditors, rate rows, avenants and boats are attached to each
' location through the Ajouter* helpers or built inline. Header totals are then set,
' AddSinistresHabi runs, every non-empty table is written and HabiAvenants ordering is filled
' after the save; EchapperSqlHabi escapes each code placed in the CodeCSIO description queries.
Imports Libs.Admin
Imports Libs.ExceptionCustom
Imports BelmeRen
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Libs.Formulaires
Imports Libs.Admin.DocEdit
Imports Libs.Download.ModuleUpload
Imports Libs.Admin.ModuleImportationCsv
Namespace Download
Partial Public Module ModuleDownload

    ''' <summary>
    ''' Returns True whenever it reaches the end; any exception from the database layer or the
    ''' helpers propagates to the caller. The first row of dtPolice supplies FKFicheClient and
    ''' PoliceNum, so dtPolice must hold at least one row. MsgBoxDownload receives AutomatDL with
    ''' every message it shows.
    ''' </summary>
    Public Function FaireFaceHabi(ByRef dtPolice As cEvrorenDataTable, ByRef InfoCie As System.Data.DataRow, ByRef trans As cDownload, ByRef dtClient As cEvrorenDataTable,
                                     ByRef CSIOMode As eCSIOMode, AutomatDL As Boolean, ByRef userOuvert As cEmployee
                                    ) As Boolean
        ' Next download sequence for this client and policy: 0 when HabiProp has no row yet,
        ' otherwise the highest DlSequence plus one. For example, stored sequences 0 to 3 give
        ' NoDl = 4, and every row written below carries that value through the header row.
        Dim NoDl As Integer = CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT IF(ISNULL(MAX(DlSequence)),0,MAX(DlSequence)+1) FROM HabiProp WHERE FKFicheClient=" & dtPolice.Rows(0).Item("FKFicheClient") & " AND NoPolice=" & dtPolice.Rows(0).Item("PoliceNum") & ";", 0))

        Dim sqlC As String = ""
        'Add our data table for each table as a list of datatable DeclarationFederale
        Dim ListDtDeclarationFederales As New List(Of cEvrorenDataTable)
        ' One table is loaded per eHabiTable value, in value order, so the list can later be
        ' indexed by an eHabiTable value. That indexing only holds while the enum values run 0, 1,
        ' 2 and so on without gaps, and while eHabiTablePK has a member of the same value naming
        ' each table's key.
        For Each noTable As Integer In System.Enum.GetValues(GetType(eHabiTable))
            ' Filtering on the new NoDl normally returns empty tables, which then serve as schemas
            ' for the rows added below.
            sqlC = "SELECT * FROM " & CType(System.Enum.GetName(GetType(eHabiTable), noTable), String).ToString() & " WHERE FKFicheClient=" & dtPolice.Rows(0).Item("FKFicheClient") & " AND NoPolice=" & dtPolice.Rows(0).Item("PoliceNum") & " AND DlSequence=" & NoDl & ";"
            ' The eHabiTablePK name with the same numeric value as the table is passed as the key
            ' column, and the eHabiTable name as the table name, so both enums must stay aligned
            ' value for value.
            ListDtDeclarationFederales.Add(mEvroren.G_DBConnection.GetDataTableWithCommands(sqlC, CType(System.Enum.GetName(GetType(eHabiTablePK), noTable), String), CType(System.Enum.GetName(GetType(eHabiTable), noTable), String).ToString()))
        Next

        ' In-memory column holding the FXID4 value of each location record, filled at the start of
        ' every loop pass.
        ListDtDeclarationFederales(eHabiTable.HabiEmplacements).Columns.Add("NoEmplDownload", GetType(Integer))
        ' The header row is created here but only added to its table after all locations are
        ' processed, so the location loop can still append to its AssAdditionnel and TextRmk
        ' fields.
        Dim dr As DataRow = ListDtDeclarationFederales(eHabiTable.HabiProp).NewRow
        'Faire l'entête de l'habitation
        AddProp(dr, NoDl, dtPolice, InfoCie, trans, dtClient, CSIOMode, AutomatDL, userOuvert)

        ' The 1MHG record is read once; characters 7 to 10 of its MSADD field select
        ' insurer-specific rules for the fire code and for formula 05 totals.
        Dim udHabi As cDownload.ld_1MHG = trans.Get_1MHG
        ' The CBPUR field of this record decides, at the end, whether the header totals use FPREM
        ' or CPREM from the 5BPI record.
        Dim udHabiMarco As cDownload.ld_2TRG = trans.Get_2TRG
        Dim udDespecialise As cDownload.ld_5BPI = trans.Get_5BPI() 'Prime


        ' Set after AddProp, so this value replaces whatever AddProp put in the key column.
        dr("PKHabiProp") = 0

        '120808 doit l'aller chercher dans ld_5LAG ligne FXID3 et FXID4

        'ici on va chercher les profession en tenant compte du NoClient du 5BIS
        GetProfessionNaissFromClient(dr("CodeProfess1"), dr("Profess1"), dr("Naissance1"), dr("FKFicheClient"), trans.Get_5BIS.INAME.Nom.Trim(), trans.Get_5BIS.INAME.Prenom.Trim())

        '100208 Info des souscripteurs on peut les lire a 5VELVOVO
        Dim ud5VELVOVO As cDownload.ld_5VELVOVO = trans.Get_5VELVOVO
        ' The 5VELVOVO values override what GetProfessionNaissFromClient put on the row just above.
        If Not (ud5VELVOVO Is Nothing) Then
            ' A code starting with a digit is translated by GetProfessionCode and
            ' GetProfessionDesc; any other code is stored as received and described from the EMPCD
            ' group of CodeCSIO, with "---" when no description exists. For example, "A12" would
            ' be stored unchanged as CodeProfess1.
            If ud5VELVOVO.EMPCD.ValueSans.Trim <> "" Then '18/01/2010 changement du 5BIS au 5VELVOVO
                If IsNumeric(Mid(ud5VELVOVO.EMPCD.ValueSans.Trim, 1, 1)) Then
                    dr("CodeProfess1") = GetProfessionCode(ud5VELVOVO.EMPCD.ValueSans.Trim)
                    dr("Profess1") = GetProfessionDesc(ud5VELVOVO.EMPCD.ValueSans.Trim, userOuvert.CodeLangueCourrante)
                Else
                    dr("CodeProfess1") = ud5VELVOVO.EMPCD.ValueSans.Trim
                    dr("Profess1") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPCD' AND CODE='" & EchapperSqlHabi(ud5VELVOVO.EMPCD.ValueSans.Trim) & "';", "---")
                End If
                ' The raw received code is kept apart from CodeProfess1, which may have been
                ' translated just above.
                dr("CodeProf1Download") = ud5VELVOVO.EMPCD.ValueSans.Trim ' 20090320 -> pour audit
            End If

            ' Birth date and years of employment are only overwritten when the record carries
            ' data, so values set earlier on the row survive otherwise.
            If ud5VELVOVO.BIRDT.AvecData Then dr("Naissance1") = ud5VELVOVO.BIRDT.Value
            If ud5VELVOVO.YREMP.AvecData Then dr("NbAnneeEmploi1") = ud5VELVOVO.YREMP.Value
            ' Unlike the profession, the employer description is looked up even when EMPL is
            ' blank, and a single space is stored when no description matches.
            dr("Employeur1") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPL' AND CODE='" & EchapperSqlHabi(ud5VELVOVO.EMPL.ValueSans.Trim) & "';", " ")

            ' Second person on the policy, handled exactly like the first through the _1 fields of
            ' the same record.
            If ud5VELVOVO.EMPCD_1.ValueSans.Trim <> "" Then
                If IsNumeric(Mid(ud5VELVOVO.EMPCD_1.ValueSans.Trim, 1, 1)) Then
                    dr("CodeProfess2") = GetProfessionCode(ud5VELVOVO.EMPCD_1.ValueSans.Trim)
                    dr("Profess2") = GetProfessionDesc(ud5VELVOVO.EMPCD_1.ValueSans.Trim, userOuvert.CodeLangueCourrante)
                Else
                    dr("CodeProfess2") = ud5VELVOVO.EMPCD_1.ValueSans.Trim
                    dr("Profess2") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPCD' AND CODE='" & EchapperSqlHabi(ud5VELVOVO.EMPCD_1.ValueSans.Trim) & "';", "---")
                End If
                dr("CodeProf2Download") = ud5VELVOVO.EMPCD_1.ValueSans.Trim ' 20090320 -> pour audit
            End If

            If ud5VELVOVO.BIRDT_1.AvecData Then dr("Naissance2") = ud5VELVOVO.BIRDT_1.Value
            If ud5VELVOVO.YREMP_1.AvecData Then dr("NbAnneeEmploi2") = ud5VELVOVO.YREMP_1.Value
            dr("Employeur2") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPL' AND CODE='" & EchapperSqlHabi(ud5VELVOVO.EMPL_1.ValueSans.Trim) & "';", " ")
        End If


        Dim i As Short

        ' Since the tables were loaded for a brand new sequence, existing rows are unexpected;
        ' they are reported and then dropped.
        If (ListDtDeclarationFederales(eHabiTable.HabiAvenants).Rows.Count > 0) Then
            MsgBoxDownload(AutomatDL, "erreur, on a déjà des conducteurs dans la nouvelle face", MsgBoxStyle.OkOnly, Nothing)
            ' Removing index 0 once per original row empties the collection, because each removal
            ' shifts the rest down. RemoveAt takes the rows out of the table instead of marking
            ' them deleted, so the later save sends nothing for them.
            For i = 0 To (ListDtDeclarationFederales(eHabiTable.HabiAvenants).Rows.Count - 1) Step 1
                ListDtDeclarationFederales(eHabiTable.HabiAvenants).Rows.RemoveAt(0)
            Next
        End If


        Dim j As Short
        If (ListDtDeclarationFederales(eHabiTable.HabiEmplacements).Rows.Count > 0) Then
            MsgBoxDownload(AutomatDL, "erreur, on a déjà des AutoVehicules dans la nouvelle face", MsgBoxStyle.OkOnly, Nothing)
            For j = 0 To (ListDtDeclarationFederales(eHabiTable.HabiEmplacements).Rows.Count - 1) Step 1
                ListDtDeclarationFederales(eHabiTable.HabiEmplacements).Rows.RemoveAt(0)
            Next
        End If

        ' Running location number, starting at 1 on the first pass; it becomes NoEmplacement and
        ' the "EmpN" prefix in the header remarks, and several blocks below act only when it
        ' equals 1.
        Dim intsousBatiment As Integer = 0
        ' One HabiEmplacements row is built for each record returned by Get_5LAGs.
        For Each st6HRU In trans.Get_5LAGs()

            Dim st9HRU As cDownload.ld_6HRU = Nothing
            ' Only the first child returned is kept; when there is none, st9HRU stays Nothing and
            ' the whole building block below is skipped.
            For Each stx9HRU In trans.Get_6HRUs_EnfantDe(st6HRU)
                st9HRU = stx9HRU
                Exit For
            Next
            DebugMsgBox("quoi faire avec les 9HRU", MsgBoxStyle.OkOnly, Nothing)
            intsousBatiment = intsousBatiment + 1
            DebugMsgBox("Aller chercher l'info de l'emplacement de la face active", MsgBoxStyle.OkOnly, Nothing) '120210
            ' Each location row copies the identity and download fields of the header row, so it
            ' must be built after AddProp has filled those fields.
            Dim drNew As DataRow = ListDtDeclarationFederales(eHabiTable.HabiEmplacements).NewRow
            ' FXID4 is used when present; otherwise the running location number is passed as the
            ' alternative value.
            drNew("NoEmplDownload") = st6HRU.FXID4.ValueSinon(intsousBatiment)
            drNew("FKFicheClient") = dr("FKFicheClient")
            drNew("NoClient") = dr("NoClient")
            drNew("NoPolice") = dr("NoPolice")
            drNew("DlDate") = dr("DlDate")
            drNew("DlSequence") = dr("DlSequence")
            drNew("actif") = "O"
            drNew("DlRmk") = dr("DlRmk")
            drNew("Prm") = 0
            drNew("NoEmplacement") = intsousBatiment

            ' Street is the two address lines joined with one space, and is only written when at
            ' least one of them is non-blank.
            If (st6HRU.ADLN1.ValueSans.Trim & st6HRU.ADLN2.ValueSans.Trim) <> "" Then
                drNew("Rue") = st6HRU.ADLN1.ValueSans.Trim & " " & st6HRU.ADLN2.ValueSans.Trim
            End If
            If st6HRU.CITY.ValueSans.Trim <> "" Then
                drNew("Ville") = st6HRU.CITY.ValueSans.Trim
            End If
            If st6HRU.PROV.ValueSans.Trim <> "" Then
                drNew("Province") = st6HRU.PROV.ValueSans.Trim
            End If
            ' With no province, "Qc" is filled in unless the city text contains "QC" or "PQ".
            ' InStr is case-sensitive here, so a city "Laval QC" leaves Province empty while
            ' "Montreal" gets "Qc".
            If drNew("Province").ToString = "" AndAlso (InStr(drNew("Ville").ToString, "QC") = 0 And InStr(drNew("Ville").ToString, "PQ") = 0) Then drNew("Province") = "Qc"

            If st6HRU.POSCD.ValueSans.Trim <> "" Then
                drNew("CPostal") = st6HRU.POSCD.ValueFormatterSans.Trim.ToUpper
            End If

            ' In quote mode a blank street or a lone comma is replaced by the header row's street.
            If CSIOMode = eCSIOMode.CQuote AndAlso (drNew("Rue").ToString.Trim = "" Or drNew("Rue").ToString.Trim.Trim() = ",") Then
                drNew("Rue") = dr("Rue")
            End If
            DebugMsgBox("Recupérer les infos des vieilles faces", MsgBoxStyle.OkOnly, Nothing)

            drNew("NbEtage") = 1 '022048 on ne veut pas le nombre d'étage de l'immeuble mais du bâtiment
            drNew("CodeMuni") = st6HRU.TWNCD.ValueSans

            ' Everything up to the matching End If needs the first child record; locations without
            ' one keep only the address fields set above.
            If Not st9HRU Is Nothing Then ' pas d'enfants 9HRU on ne se casse pas les pieds
                drNew("CodeFormule") = st9HRU.HACFC.ValueSans.Trim
                ' Every description lookup in this block follows the same pattern: the current
                ' user's language column, the CodeCSIO group named after the field, the escaped
                ' trimmed code, and "---" when nothing matches.
                drNew("DescrFormule") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='HACFC' AND CODE='" & EchapperSqlHabi(st9HRU.HACFC.ValueSans.Trim) & "';", "---") ' 060110 correction valeur manquante

                drNew("CodeRevetement") = st9HRU.CTCD.ValueSans.Trim
                drNew("DescrRevetement") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='CTCD' AND CODE='" & EchapperSqlHabi(st9HRU.CTCD.ValueSans.Trim) & "';", "---")
                ' Only the year of the construction date is kept.
                If st9HRU.YRBLT.AvecData Then drNew("AnneeConst") = st9HRU.YRBLT.Value.Year

                ' A missing family count defaults to 1, and any value below 1 is raised to 1, so a
                ' received 0 is stored as 1.
                drNew("NbFamille") = st9HRU.NOFAM.ValueSinon(1)

                If drNew("NbFamille") < 1 Then 'si moins de 1, je met a un
                    drNew("NbFamille") = 1
                End If

                If st9HRU.RCOST.AvecData Then drNew("CoutRemplacement") = st9HRU.RCOST.Value
                drNew("CodeBatiment") = st9HRU.TTPCD.ValueSans
                drNew("DescrBatiment") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='TTPCD' AND CODE='" & EchapperSqlHabi(st9HRU.TTPCD.ValueSans.Trim) & "';", "---")
                drNew("CodeAffectation") = st9HRU.OCCC.ValueSans
                drNew("DescrAffectation") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='OCCC' AND CODE='" & EchapperSqlHabi(st9HRU.OCCC.ValueSans.Trim) & "';", "---")
                drNew("Territoire") = st9HRU.TERCD.ValueSans.ToUpper
                drNew("CodeBF") = st9HRU.HYDFT.ValueSans
                drNew("DescrBF") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='HYDFT' AND CODE='" & EchapperSqlHabi(st9HRU.HYDFT.ValueSans.Trim) & "';", "---")

                ' This insurer-code rule only applies when some Cabinets row has "BCM" in
                ' NomLongFR.
                If mEvroren.G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Cabinets WHERE NomLongFR LIKE '%BCM%';", 0) >= 1 Then

                    ' Characters 7 to 10 of the trimmed upper-case MSADD value are compared
                    ' against the listed codes.
                    Select Case Mid(udHabi.MSADD.ValueSans.Trim.ToUpper, 7, 4).Trim.ToUpper
                        Case "PROMUT", "PROV", "PROM", "PRMUTU", "PRMU", "PROA", "PROB", "PROG", "PROD"  'bon code, on sent pas de label ici
                            'si code promut route pas de pompier 5 ou moins et pas de borne a incendie
                            'ainsi si il y a du pompier on le convertie temporairement en borne a incendie
                            If st9HRU.FIRHD.ValueSans = "H" Then st9HRU.FIRHD.CSIOValue = "2"
                    End Select
                End If
                drNew("NbLogis") = st9HRU.NOAPT.ValueSinon(1)
                drNew("CodePompier") = st9HRU.FIRHD.ValueSans
                drNew("DescrPompier") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='FIRHD' AND CODE='" & EchapperSqlHabi(st9HRU.FIRHD.ValueSans.Trim) & "';", "---")
                drNew("CodeIncendie") = st9HRU.PDVCD.ValueSans
                drNew("DescrIncendie") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='PDVCD' AND CODE='" & EchapperSqlHabi(st9HRU.PDVCD.ValueSans.Trim) & "';", "---")
                drNew("CodeVoleur") = st9HRU.PDVCD_1.ValueSans
                drNew("DescrVoleur") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='PDVCD' AND CODE='" & EchapperSqlHabi(st9HRU.PDVCD_1.ValueSans.Trim) & "';", "---")

                DebugMsgBox("Le hru22 n'est pas le nbDetecteur", MsgBoxStyle.OkOnly, Nothing) ' 20080602
                ' NbDetecteur is only written when the third PDVCD field carries data.
                If st9HRU.PDVCD_2.AvecData Then
                    drNew("NbDetecteur") = st9HRU.PDVCD_2.ValueSans
                End If
                ' An extinguisher flag of "Y" sets Extincteur to 1; any other value leaves the
                ' column untouched.
                If st9HRU.PDKCD.Value = "Y" Then drNew("Extincteur") = 1
                If st9HRU.SPLD.AvecData Then drNew("ProfondeurPiscine") = st9HRU.SPLD.Value
                ' Each renovation year is stored only when the field has data and is not blank.
                If st9HRU.CDYR.AvecData AndAlso (st9HRU.CDYR.Value.Trim <> "") Then drNew("RenovElectricite") = st9HRU.CDYR.Value
                If st9HRU.CDYR_1.AvecData AndAlso (st9HRU.CDYR_1.Value.Trim <> "") Then drNew("RenovPlomberie") = st9HRU.CDYR_1.Value
                If st9HRU.CDYR_2.AvecData AndAlso (st9HRU.CDYR_2.Value.Trim <> "") Then drNew("RenovChauffage") = st9HRU.CDYR_2.Value
                If st9HRU.CDYR_3.AvecData AndAlso (st9HRU.CDYR_3.Value.Trim <> "") Then drNew("RenovToiture") = st9HRU.CDYR_3.Value
                drNew("CodeChauffPrinc") = st9HRU.HACD.ValueSans
                drNew("DescrChauffPrinc") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='HACD' AND CODE='" & EchapperSqlHabi(st9HRU.HACD.ValueSans.Trim) & "';", "---")
                drNew("CodeEnergiePrinc") = st9HRU.FTCD.ValueSans
                drNew("DescrEnergiePrinc") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='FTCD' AND CODE='" & EchapperSqlHabi(st9HRU.FTCD.ValueSans.Trim) & "';", "---")
                drNew("CodeChauffSec") = st9HRU.HACD_1.ValueSans
                drNew("DescrChauffSec") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='HACD' AND CODE='" & EchapperSqlHabi(st9HRU.HACD_1.ValueSans.Trim) & "';", "---")
                drNew("CodeEnergieSec") = st9HRU.FTCD_1.ValueSans
                drNew("DescrEnergieSec") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='FTCD' AND CODE='" & EchapperSqlHabi(st9HRU.FTCD_1.ValueSans.Trim) & "';", "---")
                drNew("CodeSecurite") = st9HRU.PRSCD.ValueSans
                drNew("DescrSecurite") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='PRSCD' AND CODE='" & EchapperSqlHabi(st9HRU.PRSCD.ValueSans.Trim) & "';", "---")

                drNew("CodeAmperage") = st9HRU.EACD.ValueSans
                drNew("DescrAmperage") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EACD' AND CODE='" & EchapperSqlHabi(st9HRU.EACD.ValueSans.Trim) & "';", "---")
                DebugMsgBox("Verifier le ECPCD est supposé avoir le code de l'évaluateur de maison utilisé", MsgBoxStyle.OkOnly, Nothing)

                ' When several inspection children carry a date, the last one read wins.
                For Each stx9IIG As cDownload.ld_6IIG In trans.Get_6IIGs_EnfantDe(st9HRU)
                    If stx9IIG.INSDT.AvecData Then drNew("DateInspection") = stx9IIG.INSDT.Value
                Next

                ' DBNull.ToString gives "", so these three lines turn a null into an empty string;
                ' the code fields are then overwritten only when the record carries a value.
                If drNew("EmperageTypeCode").ToString = "" Then drNew("EmperageTypeCode") = ""
                If drNew("FillageTypeCode").ToString = "" Then drNew("FillageTypeCode") = ""
                If drNew("DisjoncteurTypeCode").ToString = "" Then drNew("DisjoncteurTypeCode") = ""
                If st9HRU.EACD.AvecData Then drNew("EmperageTypeCode") = st9HRU.EACD.ValueSans
                If st9HRU.EWTCD.AvecData Then drNew("FillageTypeCode") = st9HRU.EWTCD.ValueSans
                If st9HRU.ESCD.AvecData Then drNew("DisjoncteurTypeCode") = st9HRU.ESCD.ValueSans
            End If

            '120210 - ajouts des cr/es 

            If intsousBatiment = 1 Then 'Seulement 1 les autres ne me concernent pas
                ' Additional insureds are read on the first location only. RemTarification gets
                ' one line per ADI entry, and AssureAdd counts all of them.
                For Each st5SNG As cDownload.ld_5SNG In trans.Get_5SNGs
                    ' Each ADI entry adds one line of the form "name (type description - LECD
                    ' description)" to RemTarification; the part after the dash is omitted when
                    ' LECD is blank, and each lookup falls back to the raw upper-case code when no
                    ' description exists.
                    Dim strCredit As String = ""
                    Select Case st5SNG.NAMTP.ValueSans.Trim.ToUpper()
                        Case "ADI" 'Desc créances aditionnels 
                            ' The column starts as DBNull on a new row, so it is set to an empty
                            ' string before text is appended.
                            If IsDBNull(drNew("RemTarification")) Then drNew("RemTarification") = ""
                            'cast LECD & NAMTP

                            Dim tmpNamtp As Object = String.Concat(st5SNG.INAME.NomComplet.Trim(), " (") & mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='NAMTP' AND CODE='" & EchapperSqlHabi(st5SNG.NAMTP.ValueSans.Trim.ToUpper()) & "';", st5SNG.NAMTP.ValueSans.Trim.ToUpper())
                            Dim tmpNamtpLecd As Object = If(st5SNG.LECD.ValueSans.Trim() = "", "", " - " & mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='LECD' AND CODE='" & EchapperSqlHabi(st5SNG.LECD.ValueSans.Trim.ToUpper()) & "';", st5SNG.LECD.ValueSans.Trim.ToUpper()))

                            strCredit = tmpNamtp & tmpNamtpLecd & ")"

                            drNew("RemTarification") += strCredit & vbNewLine

                            ' AssureAdd counts the ADI entries, so three ADI entries give 3.
                            If IsDBNull(drNew("AssureAdd")) Then drNew("AssureAdd") = 0
                            drNew("AssureAdd") += 1 ' 28/04/2009 pour mettre le nombre d'additionnel
                    End Select
                Next
            End If

            'Gestion du 5aoi avec un intcd autre qu'un rararoutier ou autre routier dont l'info est déjà dans les empl ou les creanciers
            '020309 S'assurer de ne pas ajouter à plusieurs remprise les 5AOI non rattacher comme creancier
            DebugMsgBox("S'assurer de ne pas ajouter à plusieurs remprise les 5AOI non rattacher comme creancier", MsgBoxStyle.OkOnly, Nothing)
            ' This loop runs once per location, but 5AOIs not attached to a 6HRU are appended
            ' on the first location only, with that location's number as prefix.
            For Each stAtt5AOI As cDownload.ld_5AOI In trans.Get_5AOIs
                ' Entries attached to a 6HRU are skipped here because the loop further down
                ' handles them per location.
                If stAtt5AOI.SousEntete.RefGroupDesignator <> "6HRU" AndAlso intsousBatiment = 1 Then
                    Select Case stAtt5AOI.INTCD.ValueSans.Trim.ToUpper
                        Case "RO", "AI"
                            If IsDBNull(dr("AssAdditionnel")) Then dr("AssAdditionnel") = ""
                            ' RO and AI names go to the header row's AssAdditionnel with the
                            ' location prefix, for example "Emp1: name".
                            dr("AssAdditionnel") += "Emp" & intsousBatiment & ": " & stAtt5AOI.INAME.NomComplet.Trim() & vbNewLine
                        Case Else
                            ' Any other interest code adds its INTCD description, a colon and the
                            ' name as one line of the header's TextRmk.
                            dr("TextRmk") += mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='INTCD' AND CODE='" & EchapperSqlHabi(stAtt5AOI.INTCD.ValueSans.Trim) & "';", " ") & ": " & stAtt5AOI.INAME.NomComplet.Trim() & vbNewLine
                    End Select
                End If
            Next

            ' Creditor number restarts at 0 for each location and is incremented before each
            ' creditor row, so the first creditor of every location gets 1.
            Dim intCompteurCreanBat As Integer = 0 ' 060110 
            'Si il existe des créanciers dans le 6hru faire rempTextRemarque
            If Not st9HRU Is Nothing Then ' pas d'enfants 9HRU on ne se casse pas les pieds
                '230209 ajout du creEvenantDe pour certains champs mail inondation 82.1.3 internet 
                For Each stc5AOI As cDownload.ld_5AOI In trans.Get_5AOIs_EnfantDe(st9HRU)
                    ' Interests attached to this location's building record are split three ways:
                    ' RO and AI names into the header's AssAdditionnel, the listed creditor codes
                    ' into HabiCreanciers rows tied to this location, and any other code into the
                    ' header's TextRmk.
                    Select Case stc5AOI.INTCD.ValueSans.Trim.ToUpper
                        Case "RO", "AI"
                            If IsDBNull(dr("AssAdditionnel")) Then dr("AssAdditionnel") = ""
                            dr("AssAdditionnel") += "Emp" & intsousBatiment & ": " & stc5AOI.INAME.NomComplet.Trim() & vbNewLine

                        Case "AD", "FC", "LH", "MG", "MO", "MS", "LR", "AL"
                            intCompteurCreanBat = intCompteurCreanBat + 1
                            AjouterHabiCreancier(ListDtDeclarationFederales(eHabiTable.HabiCreanciers), drNew, stc5AOI, trans, DBNull.Value, intCompteurCreanBat)
                        Case Else

                            dr("TextRmk") += mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='INTCD' AND CODE='" & EchapperSqlHabi(stc5AOI.INTCD.ValueSans.Trim) & "';", " ") & ": " & stc5AOI.INAME.NomComplet.Trim() & vbNewLine

                    End Select
                Next
            End If

            ' These accumulators restart at zero for each location and feed the formula 05 total
            ' computed after the coverage loop.
            Dim Formule05 As New FormuleGo05
            Formule05.Batiment = 0
            Formule05.Contenu = 0
            Formule05.Dependance = 0
            Formule05.Subsistance = 0
            Formule05.HSL = 0
            Formule05.tmpDWELL = 0

            Dim udCov As cDownload.ld_6CVH
            ' Coverages are gathered in a fixed order: those under the building record, then those
            ' under each 6PPS, then those under each 6WSG of the location. Later coverages
            ' overwrite earlier ones in shared fields such as Franchise, and the OS comparison
            ' only sees a DWELL limit read before it.
            Dim lstud6CVH As New List(Of cDownload.ld_6CVH) 'Recuperer les 6cvh du 6pps et du 6hru
            If Not st9HRU Is Nothing Then '
                lstud6CVH.AddRange(trans.Get_6CVHs_EnfantDe(st9HRU))
            End If
            'Si on a des covp et covg 
            For Each stud6PPS As cDownload.ld_6PPS In trans.Get_6PPSs_EnfantDe(st6HRU)
                lstud6CVH.AddRange(trans.Get_6CVHs_EnfantDe(stud6PPS))
            Next

            ' Coverages under 6WSG records count toward the location's Prime here and are summed
            ' again per boat further down.
            For Each studWSG As cDownload.ld_6WSG In trans.Get_6WSGs_EnfantDe(st6HRU)
                lstud6CVH.AddRange(trans.Get_6CVHs_EnfantDe(studWSG))
            Next

            ' Prime is cleared before the loop because it is built by adding each coverage
            ' premium.
            drNew("Prime") = 0 ' 260111 on vide le champ 
            drNew("Prm") = 0 ' 230210

            ' Select Case checks the cases top to bottom and takes the first match, so a code
            ' listed in several cases follows the earliest one. For example ZAGBA goes to the
            ' SURAA to SURZZ case with False, and ZMER goes to the line of Z codes with True even
            ' though it falls inside ZMA to ZMZZZ.
            For Each udCov In lstud6CVH
                'Trouver la prime
                If udCov.FPREM.AvecData Then drNew("Prime") += udCov.FPREM.Value
                Select Case udCov.HACOV.ValueSans.Trim.ToUpper
                    ' A string range matches by string comparison, so a code such as "DISCM" falls
                    ' between "DISAA" and "DISZZ".
                    Case "DISAA" To "DISZZ"
                        AjouterHabiRabMaj(ListDtDeclarationFederales(eHabiTable.HabiRabMaj), drNew, True, udCov, userOuvert)

                    Case "DWELL", "BLDG", "THFTX"
                        If udCov.HALMT.AvecData Then
                            '170909 le champs Batiment porte le DWELL au seul cas ci dessous ( cs 15922)
                            drNew("Batiment") = udCov.HALMT.Value
                            Formule05.tmpDWELL = drNew("Batiment")
                        End If

                        ' For formula 05 the global amount starts as twice the latest dwelling
                        ' limit, for example 200000 giving 400000, and is recomputed after the
                        ' loop. Only a DWELL coverage, not BLDG or THFTX, sets Formule05.Batiment.
                        If (drNew("CodeFormule").ToString = "05") Then
                            drNew("MontantGlobal") = Formule05.tmpDWELL * 2
                            If udCov.HACOV.ValueSans.Trim.ToUpper = "DWELL" Then Formule05.Batiment = Formule05.tmpDWELL
                        End If

                        drNew("NoFormule") = udCov.FRMNO.ValueSans.Trim
                        If udCov.HADED.ValueSans.Trim <> "" Then drNew("Franchise") = udCov.HADED.ValueSans
                    Case "PPTC"
                        If udCov.HALMT.AvecData Then drNew("Contenu") = udCov.HALMT.Value
                        If udCov.HADED.ValueSans.Trim <> "" Then drNew("Franchise") = udCov.HADED.ValueSans

                    Case "OS"
                        If udCov.HALMT.AvecData Then
                            ' An OS limit larger than the dwelling limit on a formula 05 location
                            ' is treated as the global amount; otherwise it is the outbuilding
                            ' amount. With DWELL at 200000, OS at 250000 sets MontantGlobal and OS
                            ' at 20000 sets Dependance.
                            If Formule05.tmpDWELL > 0 AndAlso udCov.HALMT.Value > Formule05.tmpDWELL AndAlso drNew("CodeFormule").ToString = "05" Then
                                drNew("MontantGlobal") = udCov.HALMT.Value
                            Else
                                drNew("Dependance") = udCov.HALMT.Value
                            End If
                        End If
                        If (drNew("CodeFormule").ToString = "05") Then Formule05.Dependance = udCov.HALMT.Value

                        ' Concatenating a space lets a DBNull column trim to "", so the OS form
                        ' number is used only when no earlier coverage set NoFormule.
                        If Trim(drNew("NoFormule") & " ") = "" Then drNew("NoFormule") = udCov.FRMNO.ValueSans
                    Case "PP", "PPOTH"
                        '20070927 met le contenu en contenu et non dans la dépendance
                        If udCov.HALMT.AvecData Then drNew("Contenu") = udCov.HALMT.Value
                        If udCov.HADED.ValueSans.Trim <> "" Then drNew("Franchise") = udCov.HADED.ValueSans.Trim
                        ' Only PP, not PPOTH, feeds the formula 05 contents total, although both
                        ' set Contenu.
                        If (drNew("CodeFormule").ToString = "05") And udCov.HACOV.ValueSans.Trim.ToUpper = "PP" Then Formule05.Contenu = udCov.HALMT.Value

                    Case "ALVE" 'frais de subsistence
                        If udCov.HALMT.AvecData Then drNew("FraisSubsistance") = udCov.HALMT.Value
                        If (drNew("CodeFormule").ToString = "05") Then Formule05.Subsistance = udCov.HALMT.Value

                    Case "PL", "CPL" 'Responsabilité civile
                        If udCov.HALMT.AvecData Then drNew("RespCivile") = udCov.HALMT.Value
                    Case "GUARR", "GRCB"
                        ' GUARR and GRCB also set ValNeufBatiment to 1; GRCE adds the avenant
                        ' without it.
                        drNew("ValNeufBatiment") = 1
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "GRCE"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "HSL"
                        If udCov.HALMT.AvecData Then drNew("MontantGlobal") = udCov.HALMT.Value
                        If (drNew("CodeFormule").ToString = "05") Then Formule05.HSL = udCov.HALMT.Value
                    Case "MEDPM"
                        If udCov.HALMT.AvecData Then drNew("FraisMedicaux") = udCov.HALMT.Value

                    Case "VLPD"
                        If udCov.HALMT.AvecData Then drNew("DommagesMateriel") = udCov.HALMT.Value
                    Case "FREEZ"
                        ' FREEZ builds its avenant row inline rather than through
                        ' AjouterHabiAvenant, storing both French and English descriptions from
                        ' the HACOV group.
                        Dim newAvenantRow As DataRow = ListDtDeclarationFederales(eHabiTable.HabiAvenants).NewRow
                        newAvenantRow("FKFicheClient") = drNew("FKFicheClient")
                        newAvenantRow("NoClient") = drNew("NoClient")
                        newAvenantRow("NoPolice") = drNew("NoPolice")
                        newAvenantRow("NoEmplacement") = drNew("NoEmplacement")
                        newAvenantRow("Groupe") = "HACOV"
                        newAvenantRow("Code") = udCov.HACOV.ValueSans.Trim
                        newAvenantRow("DescFR") = mEvroren.G_DBConnection.GetDataScalar("SELECT DescFR FROM EvrorenPublic.CodeCSIO WHERE Groupe='HACOV' AND CODE='" & EchapperSqlHabi(udCov.HACOV.ValueSans.Trim) & "';", " ")
                        newAvenantRow("DescEN") = mEvroren.G_DBConnection.GetDataScalar("SELECT DescEN FROM EvrorenPublic.CodeCSIO WHERE Groupe='HACOV' AND CODE='" & EchapperSqlHabi(udCov.HACOV.ValueSans.Trim) & "';", " ")
                        newAvenantRow("Prime") = udCov.FPREM.Value
                        newAvenantRow("GarantieTotale") = udCov.HALMT.Value
                        If udCov.HADED.AvecData Then newAvenantRow("Franchise") = udCov.HADED.ValueSans.Trim
                        newAvenantRow("DlDate") = drNew("DlDate")
                        newAvenantRow("DlSequence") = drNew("DlSequence")
                        newAvenantRow("actif") = "O"
                        newAvenantRow("DlRmk") = drNew("DlRmk")
                        ListDtDeclarationFederales(eHabiTable.HabiAvenants).Rows.Add(newAvenantRow)

                    Case "SURAA" To "SURZZ", "ZAGBA"
                        AjouterHabiRabMaj(ListDtDeclarationFederales(eHabiTable.HabiRabMaj), drNew, False, udCov, userOuvert)


                    Case "ZA" To "ZALZ", "ZBO" To "ZBZ", "ZCONS", "ZCRE" To "ZCREZ", "ZDSAA" To "ZDSZZ", "ZSPA" To "ZSTZ", "Z23L", "ZFLEX", "ZHRAL", "ZLIAI", "ZMER", _
                         "ZOCC", "ZPBON", "ZPPRO", "ZPFEU", "ZPVOL", "ZPCON", "ZPPOL", "ZPACO", "ZPRSS", "ZPER", "ZPRO", "ZPROF", "ZRPRO", "ZPSC0" To "ZPSM9", _
                         "ZSPAA" To "ZSPZZ", "ZSTAB", "ZS01", "Z23L", "ZUNI" To "ZUNI9", "ZJACO", "ZP2CR", "ZP2AH"
                        AjouterHabiRabMaj(ListDtDeclarationFederales(eHabiTable.HabiRabMaj), drNew, True, udCov, userOuvert)

                    Case "ZMA" To "ZMZZZ", "ZAGBA", "ZCNST", "Z100", "Z50", "ZHQC", "ZSURA"
                        AjouterHabiRabMaj(ListDtDeclarationFederales(eHabiTable.HabiRabMaj), drNew, False, udCov, userOuvert)

                    ' These codes produce an avenant row whose Code comes from a 6PPS record. When
                    ' the coverage sits under a 6PPS that can be found, its non-blank IDESC lines
                    ' are appended to RemFlottante and its PCCD is used.
                    Case "ARPAE", "NPPAE", "ADDRR"
                        Dim udLine6PPS As cDownload.ld_6PPS = Nothing
                        If udCov.SousEntete.RefGroupDesignator = "6PPS" Then
                            udLine6PPS = trans.Get_ParentDe(udCov)
                            If Not udLine6PPS Is Nothing Then
                                For Each udd6PPI As cDownload.ld_6PPI In trans.Get_6PPIs_EnfantDe(udLine6PPS)
                                    If udd6PPI.IDESC.ValueSans.Trim <> "" Then '160210 remprise brut
                                        If IsDBNull(drNew("RemFlottante")) Then drNew("RemFlottante") = ""
                                        drNew("RemFlottante") += udd6PPI.IDESC.ValueSans.Trim & vbNewLine
                                    End If
                                Next
                            Else
                                ' When the parent cannot be found, or the coverage is not under a
                                ' 6PPS, a new ld_6PPS is built with PCCD "OT" and TVP "000000000",
                                ' so the avenant row gets code OT.
                                udLine6PPS = New cDownload.ld_6PPS("6PPS????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????")
                                udLine6PPS.PCCD.CSIOValue = "OT" ' mod 00101 patch
                                udLine6PPS.TVP.CSIOValue = "000000000"


                            End If
                        Else
                            udLine6PPS = New cDownload.ld_6PPS("6PPS????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????")
                            udLine6PPS.PCCD.CSIOValue = "OT" ' mod 00101 patch
                            udLine6PPS.TVP.CSIOValue = "000000000"
                        End If

                        Dim newAvenantRow As DataRow = ListDtDeclarationFederales(eHabiTable.HabiAvenants).NewRow
                        newAvenantRow("FKFicheClient") = drNew("FKFicheClient")
                        newAvenantRow("NoClient") = drNew("NoClient")
                        newAvenantRow("NoPolice") = drNew("NoPolice")
                        newAvenantRow("NoEmplacement") = drNew("NoEmplacement") ' 120605 ajout du numéro d'emplacement
                        newAvenantRow("Groupe") = "PCCD" ' On converti codeCSIO en excel pour rentrer la donnée dans l'item 
                        newAvenantRow("Code") = udLine6PPS.PCCD.ValueSans.Trim
                        newAvenantRow("DescFR") = mEvroren.G_DBConnection.GetDataScalar("SELECT DescFR FROM EvrorenPublic.CodeCSIO WHERE Groupe='PCCD' AND CODE='" & EchapperSqlHabi(udLine6PPS.PCCD.ValueSans.Trim) & "';", " ")
                        newAvenantRow("DescEN") = mEvroren.G_DBConnection.GetDataScalar("SELECT DescEN FROM EvrorenPublic.CodeCSIO WHERE Groupe='PCCD' AND CODE='" & EchapperSqlHabi(udLine6PPS.PCCD.ValueSans.Trim) & "';", " ")
                        newAvenantRow("Prime") = udCov.FPREM.Value
                        newAvenantRow("GarantieTotale") = udCov.HALMT.Value '
                        If udCov.HADED.AvecData Then newAvenantRow("Franchise") = udCov.HADED.ValueSans.Trim
                        newAvenantRow("DlDate") = drNew("DlDate")
                        newAvenantRow("DlSequence") = drNew("DlSequence")
                        newAvenantRow("actif") = "O"
                        newAvenantRow("DlRmk") = drNew("DlRmk")
                        ListDtDeclarationFederales(eHabiTable.HabiAvenants).Rows.Add(newAvenantRow)

                    ' From here to the Case Else every branch calls AjouterHabiAvenant, so any
                    ' coverage code not matched by an earlier case becomes an avenant row.
                    Case "ERQK", "SEWER", "VMBC", "VMC", "LLLA", "ZFQUA", "WATER", "ERQKF"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "CCARD"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "SPDAM"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "ADDNI"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "OTH"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "RVCAA" To "RVCZZ"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case "WALI0" To "WALIZ"
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                    Case Else
                        AjouterHabiAvenant(ListDtDeclarationFederales(eHabiTable.HabiAvenants), drNew, udCov, userOuvert)
                End Select
            Next

            '103580 surchage la prime si c'est une cotation
            If CSIOMode = eCSIOMode.CQuote Then
                ' In quote mode the summed coverage premiums are replaced by the transaction-level
                ' FPREM, the same value for every location.
                drNew("Prime") = udDespecialise.FPREM.Value
            End If
            ' Prm always holds the transaction-level FPREM, in both modes.
            drNew("Prm") = udDespecialise.FPREM.Value

            If IsNumeric(drNew("Prime")) Then
                ' HabiRabMaj rows of every location sit in one table, so each is matched on
                ' NoEmplacement. Coverage premiums of 500 and 120 with one rate row of 50 for this
                ' location leave a Prime of 570.
                For Each dr6APOL As DataRow In ListDtDeclarationFederales(eHabiTable.HabiRabMaj).Rows
                    If dr6APOL("NoEmplacement") = drNew("NoEmplacement") AndAlso IsNumeric(dr6APOL("Prime")) AndAlso dr6APOL("Prime") <> 0 Then
                        drNew("Prime") -= dr6APOL("Prime")
                    End If
                Next
            End If
            ' Formula 05 totals are recomputed per insurer from characters 7 to 10 of MSADD. For
            ' example ECMU with Batiment 200000, Contenu 80000, Dependance 20000 and Subsistance
            ' 40000 gives 340000, while an unlisted code gives twice Batiment.
            If drNew("CodeFormule").ToString = "05" Then '062011 - Recalcule de garantie de bâtiment
                Select Case Mid(udHabi.MSADD.ValueSans.Trim.ToUpper, 7, 4).Trim.ToUpper
                    Case "AXAR", "AXA ", "AXA" 'Axa Auto et Habitation
                        drNew("MontantGlobal") = Formule05.Dependance
                        If Formule05.Batiment > 0 Then
                            drNew("Batiment") = Formule05.Batiment
                        End If
                        ' HSL, when present, replaces the outbuilding amount set just above.
                        If Formule05.HSL > 0 Then drNew("MontantGlobal") = Formule05.HSL

                    Case "ING", "ING ", "GC", "GC  ", "GRPC", "UNIQ"
                        drNew("MontantGlobal") = Formule05.HSL
                    Case "ECMU", "FDRC"
                        drNew("MontantGlobal") = Formule05.Batiment + Formule05.Contenu + Formule05.Dependance + Formule05.Subsistance
                    Case "CG", "TRG", "CGI0"
                        drNew("MontantGlobal") = Formule05.Batiment + Formule05.Contenu + Formule05.Dependance + Formule05.Subsistance
                        If (Formule05.HSL <> 0) Then
                            drNew("MontantGlobal") = Formule05.HSL
                        End If
                    Case "PROMUT", "PROV", "PROM", "PRMUTU", "PRMU", "PROA", "PROB", "PROG", "PROD", _
                        "BEAU", "LAUR", "FRAN", "SHER", "MONT", "LANA", "LOTB", "STPI", "LESP", "BAGO"
                        ' These insurers carry the dwelling limit in MontantGlobal and clear
                        ' Batiment whenever a DWELL limit was found.
                        drNew("MontantGlobal") = Formule05.Batiment
                        If Formule05.Batiment <> 0 Then
                            drNew("Batiment") = 0
                        End If
                    Case "LEDOR", "LEDO", "GLEDOR", "GLED"
                        drNew("MontantGlobal") = Formule05.Batiment
                        If Formule05.Batiment <> 0 Then
                            drNew("Batiment") = 0
                        End If
                    Case Else
                        drNew("MontantGlobal") = Formule05.Batiment * 2
                End Select
            End If

            ' Boat numbers run across all 6WSG records of the location, so two 6WSG with two and
            ' one 6WAI give NoBateau 1, 2 and 3; the counter restarts for the next location.
            Dim intPos As Integer = 0
            For Each st6WSG As cDownload.ld_6WSG In trans.Get_6WSGs_EnfantDe(st6HRU)

                For Each ud6WAI As cDownload.ld_6WAI In trans.Get_6WAIs_EnfantDe(st6WSG)
                    intPos = intPos + 1

                    Dim drBateau As DataRow = ListDtDeclarationFederales(eHabiTable.HabiBateaux).NewRow()
                    drBateau("FKFicheClient") = drNew("FKFicheClient")
                    drBateau("NoClient") = drNew("NoClient")
                    drBateau("NoPolice") = drNew("NoPolice")
                    drBateau("NoEmplacement") = drNew("NoEmplacement")

                    drBateau("NoBateau") = intPos
                    drBateau("TypeBateau") = ud6WAI.WTYCD.ValueSans
                    drBateau("DescrType") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='WTYCD' AND CODE='" & EchapperSqlHabi(ud6WAI.WTYCD.ValueSans.Trim) & "';", " ")
                    drBateau("Modele") = ud6WAI.ITDES.ValueSans
                    drBateau("NoSerie") = ud6WAI.SERNO.ValueSans
                    If ud6WAI.YRBLT.AvecData Then drBateau("Annee") = ud6WAI.YRBLT.Value.Year

                    If ud6WAI.HORSE.AvecData Then drBateau("Moteur") = ud6WAI.HORSE.Value
                    If ud6WAI.SPEED.AvecData Then drBateau("Vitesse") = ud6WAI.SPEED.Value
                    If ud6WAI.LENG.AvecData Then drBateau("Longueur") = ud6WAI.LENG.Value
                    drBateau("CodeEau") = ud6WAI.WNVCD.ValueSans
                    drBateau("EauNavigation") = mEvroren.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='WNVCD' AND CODE='" & EchapperSqlHabi(ud6WAI.WNVCD.ValueSans.Trim) & "';", " ")

                    If ud6WAI.ITVAL.AvecData Then drBateau("PrixAchat") = ud6WAI.ITVAL.Value
                    ' 27/04/2007 il y a potentielement plusieurs 6cvh donc prudence pour les prime et franchise
                    For Each udd6CVH As cDownload.ld_6CVH In trans.Get_6CVHs_EnfantDe(st6WSG)

                        ' ToString turns DBNull into "", so a new row's null columns start at 0
                        ' before the sums.
                        If BelmeRen.StringExtension.IsNullOrEmpty(drBateau("Prime").ToString()) Then drBateau("Prime") = 0
                        drBateau("Prime") += udd6CVH.FPREM.Value
                        If BelmeRen.StringExtension.IsNullOrEmpty(drBateau("FranchiseMnt").ToString()) Then drBateau("FranchiseMnt") = 0
                        If IsNumeric(udd6CVH.HADED.ValueSans) Then drBateau("FranchiseMnt") += udd6CVH.HADED.ValueSans
                    Next
                    drBateau("DlDate") = drNew("DlDate")
                    drBateau("DlSequence") = drNew("DlSequence")
                    drBateau("actif") = "O"
                    drBateau("DlRmk") = drNew("DlRmk")
                    ListDtDeclarationFederales(eHabiTable.HabiBateaux).Rows.Add(drBateau)
                Next
            Next

            ' The location row is added last, after its creditors, rate rows, avenants and boats
            ' were created from it.
            ListDtDeclarationFederales(eHabiTable.HabiEmplacements).Rows.Add(drNew)
        Next

        'MAJ Total de la prime pour be gain de calcul, puisque que le calcul a deja ete fais par assembleur
        dr("TotPrm") = 0
        If udDespecialise.CPREM.AvecData Then dr("TotPrm") = udDespecialise.CPREM.Value
        If (udHabiMarco.CBPUR.ValueSans = "SYN" Or udHabiMarco.CBPUR.ValueSans = "SYR") AndAlso udDespecialise.FPREM.AvecData Then dr("TotPrm") = udDespecialise.FPREM.Value

        'MAJ Total de la prime à charger
        If udHabiMarco.CBPUR.ValueSans.Trim = "SYN" Or udHabiMarco.CBPUR.ValueSans.Trim = "SYR" Then
            dr("TotPrmFacture") = udDespecialise.FPREM.Value
        Else
            dr("TotPrmFacture") = udDespecialise.CPREM.Value
        End If

        ' The header row goes in only now, after every location has appended its remarks to it.
        ListDtDeclarationFederales(eHabiTable.HabiProp).Rows.Add(dr)

        '' 100808 convertion des sinistres  ----------------------------------------------------
        AddSinistresHabi(ListDtDeclarationFederales, dtPolice, InfoCie, trans, dtClient, CSIOMode)

        ' Tables left empty are not sent to the database.
        For Each dt In ListDtDeclarationFederales
            If dt.Rows.Count > 0 Then
                mEvroren.G_DBConnection.UpdateDataTableWithCommand(dt, True)
            End If
        Next

        '090209 PAsser la remprise des avenant avec un tri par OrderBy ssi le parsing ne l'a pas fait
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE `HabiAvenants` SET `OrderBy` = `PkHabiAvenants` WHERE FKFicheClient = " & dr("FKFicheClient") & " AND NoPolice = " & dr("NoPolice") & " AND (OrderBy=0 or OrderBy IS NULL);")
        'Commander un email ssi Bouger Les codes

        If FaceEmail(dr, trans, e_TypeFace.Hab) Then
            mEvroren.G_DBConnection.UpdateDataTableWithCommand(ListDtDeclarationFederales(eHabiTable.HabiProp), True)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Escapes a code before it is placed inside single quotes in a CodeCSIO query: backslashes are
    ''' doubled, then single quotes are doubled, so O'B\X becomes O''B\\X. Nothing is returned
    ''' unchanged.
    ''' </summary>
    Private Function EchapperSqlHabi(ByVal valeur As String) As String
        If valeur Is Nothing Then Return valeur
        Return valeur.Replace("\", "\\").Replace("'", "''")
    End Function

End Module
End Namespace
