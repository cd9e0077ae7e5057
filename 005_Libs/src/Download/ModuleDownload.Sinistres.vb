Imports BelmeRen

Namespace Download
Partial Public Module ModuleDownload

    ''' <summary>
    ''' Builds one new claim row in the table at dsAuto(7) for each 6ACH record. It fills the row
    ''' from the first row of dsAuto(4), the matching vehicle and driver rows, the 6SAD and 9ACH
    ''' records for that claim, and the first earlier claim in the Sinistres database table with the
    ''' same client, policy and loss date. The row is added to the table before the circumstances,
    ''' history merge and 9ACH overrides are applied, so those later writes change a row that is
    ''' already in the table.
    ''' </summary>
    Private Sub AddSinistresAuto(ByRef dsAuto As List(Of cEvrorenDataTable), _
                                        ByRef dtPolice As cEvrorenDataTable, _
                                        ByRef InfoCie As DataRow, _
                                        ByRef trans As cDownload, _
                                        ByRef dtClient As cEvrorenDataTable, _
                                        ByRef CSIOMode As eCSIOMode)

        Dim nComplimentCond As Long = -1

        For Each ld6ACH As cDownload.ld_6ACH In trans.Get_6ACHs
            ' The value is reset for each claim, so a claim with no matching 6SAD stores -1 in
            ' NoCond rather than the previous claim's driver.
            nComplimentCond = -1

            DebugMsgBox("Ajouter un sinistre", MsgBoxStyle.OkOnly, Nothing)
            ' The claim's data block locates the 9ACH that follows it. The result may be Nothing,
            ' and later steps check for that before using it.
            Dim ld9ACH As cDownload.ld_9ACH = trans.Get_9ACH_SuiteDE(ld6ACH.SousEntete.DataBloc)

            Dim ld6SAD As cDownload.ld_6SAD
            For Each ld6SAD In trans.Get_6SADs
                ' The two fallbacks differ (-1 and -2), so a claim and a 6SAD that both lack the
                ' number never match. Only the first matching 6SAD is used.
                If ld6ACH.FXID4_1.ValueSinon(-1) = ld6SAD.FXID4.ValueSinon(-2) Then

                    nComplimentCond = ld6SAD.FXID4.ValueSinon(-2)

                    ' The download driver number is turned into NoCond through the row whose
                    ' NoCondDownload equals it. With no such row, the download number itself is
                    ' kept.
                    For Each CondRow As DataRow In dsAuto(2).Rows
                        If CondRow.Item("NoCondDownload") = nComplimentCond Then
                            nComplimentCond = CondRow.Item("NoCond")
                            Exit For
                        End If
                    Next

                    Exit For
                End If
            Next

            ' Rows(0) needs at least one row in dsAuto(4); an empty table throws here.
            Dim RowPolice As DataRow = dsAuto(4).Rows(0)
            Dim rowSinistre As DataRow = Nothing

            DebugMsgBox("Vérifier si le sinistre existe déjà et s'alligner dessus", MsgBoxStyle.OkOnly, Nothing)
            ' rowSinistre is still Nothing at this point, so a new row is created for every 6ACH.
            If rowSinistre Is Nothing Then
                rowSinistre = dsAuto(7).NewRow

                rowSinistre("FKFicheClient") = RowPolice("FKFicheClient")
                rowSinistre("FKCabinet") = RowPolice("FKCabinet")
                rowSinistre("FKSuccursales") = RowPolice("FKSucc")
                rowSinistre("NoPolice") = RowPolice("NoPolice")
                rowSinistre("DlDate") = RowPolice("DlDate")
                rowSinistre("DlSequence") = RowPolice("DlSequence")
                rowSinistre("SequenceAdded") = RowPolice("DlSequence")
                rowSinistre("actif") = 1
                rowSinistre("DlRmk") = RowPolice("DlRmk")
                rowSinistre("Ferme") = 0
                rowSinistre("Assure") = RowPolice("AssNom")

                'SINISTRES
                rowSinistre("Vh") = ld6ACH.FXID4.ValueSinon(-1)
                ' Vh first holds the download vehicle number, or -1. A vehicle row whose
                ' NoVehDownload matches replaces it with VehNo and copies make, serial number,
                ' year and type.
                For Each VehRow As DataRow In dsAuto(6).Rows
                    If VehRow.Item("NoVehDownload") = ld6ACH.FXID4.ValueSinon(-1) Then

                        rowSinistre("Vh") = VehRow.Item("VehNo")


                        rowSinistre("AutoModele") = VehRow.Item("Marque").ToString
                        rowSinistre("AutoNoSerie") = VehRow.Item("Serie").ToString
                        ' An empty year is stored as "0000".
                        If VehRow.Item("Annee").ToString = "" Then
                            rowSinistre("AutoAnnee") = "0000"
                        Else
                            rowSinistre("AutoAnnee") = VehRow.Item("Annee").ToString
                        End If

                        rowSinistre("AutoType") = VehRow.Item("Type").ToString

                        Exit For
                    End If
                Next
                rowSinistre("DRVNM") = ld6ACH.DRVNM.NomComplet.Trim
                rowSinistre("NoCond") = nComplimentCond
                rowSinistre("CondNom") = Left(ld6ACH.DRVNM.NomComplet.Trim, 50)
                ' Driver details are matched on the claim's own FXID4_1 download number, not on
                ' the NoCond found through 6SAD, so they can be filled even when no 6SAD matched.
                For Each CondRow As DataRow In dsAuto(2).Rows
                    If CondRow.Item("NoCondDownload") = ld6ACH.FXID4_1.ValueSinon(-1) Then
                        rowSinistre("CondNoPermis") = CondRow.Item("Permis").ToString
                        rowSinistre("CondCodeOccupation") = CondRow.Item("CodeProf").ToString
                        rowSinistre("CondOccupation") = CondRow.Item("CondProfession").ToString
                        rowSinistre("CondEmployeur") = CondRow.Item("EmplNom").ToString

                        Exit For
                    End If
                Next

                rowSinistre("NoIARD") = RowPolice("Polid")

                rowSinistre("APCV") = trans.Get_2TRG.LOBRC.ValueAPC

                If ld6ACH.DTLOS.AvecData Then rowSinistre("SDateEff") = ld6ACH.DTLOS.Value

                rowSinistre("Cie") = RowPolice("CieCOde")
                rowSinistre("CieName") = InfoCie("NomLongFR")


                ' The coverage flags are tested in a fixed order, and each later "Y" overwrites
                ' RespPourc. With CAGCD and CAGCD_2 both "Y" the result is 0; with CAGCD_2 and
                ' CAGCD_3 it is 100.
                rowSinistre("RespPourc") = 0

                If ld6ACH.CAGCD.Value = "Y" Then
                    rowSinistre("BIYN") = 1
                    rowSinistre("RespPourc") = 100
                End If
                If ld6ACH.CAGCD_1.Value = "Y" Then
                    rowSinistre("PDYN") = 1
                    rowSinistre("RespPourc") = 100

                    If ld6ACH.RESPC.AvecData AndAlso IsNumeric(ld6ACH.RESPC.Value) Then

                        rowSinistre("RespPourc") = ld6ACH.RESPC.Value

                        ' A numeric RESPC above 100 is divided by 100, so 5000 becomes 50.
                        If rowSinistre("RespPourc") > 100 Then
                            rowSinistre("RespPourc") /= 100
                        End If
                    End If
                End If

                If ld6ACH.CAGCD_2.Value = "Y" Then
                    rowSinistre("AccYN") = 1
                    rowSinistre("RespPourc") = 0
                End If
                If ld6ACH.CAGCD_3.Value = "Y" Then
                    rowSinistre("ColYN") = 1
                    rowSinistre("RespPourc") = 100
                End If
                If ld6ACH.CAGCD_4.Value = "Y" Then
                    rowSinistre("OPDYN") = 1
                    rowSinistre("RespPourc") = 0
                End If

                ' In CQuote mode, or when all six coverage flags are blank spaces, a numeric RESPC
                ' replaces whatever the flags produced. It gets the same division by 100 when
                ' above 100.
                If (CSIOMode = eCSIOMode.CQuote _
                    Or (ld6ACH.CAGCD.Value = " " _
                        And ld6ACH.CAGCD_1.Value = " " _
                        And ld6ACH.CAGCD_2.Value = " " _
                        And ld6ACH.CAGCD_3.Value = " " _
                        And ld6ACH.CAGCD_4.Value = " " _
                        And ld6ACH.CAGCD_5.Value = " ")) _
                    AndAlso ld6ACH.RESPC.AvecData _
                    AndAlso IsNumeric(ld6ACH.RESPC.Value) Then

                    rowSinistre("RespPourc") = ld6ACH.RESPC.Value

                    If rowSinistre("RespPourc") > 100 Then
                        rowSinistre("RespPourc") /= 100
                    End If
                End If

                ' Amounts of zero or less are not written, which leaves those columns DBNull.
                If ld6ACH.BIAMT.ValueSinon(0) > 0 Then rowSinistre("BI") = ld6ACH.BIAMT.ValueSinon(0)
                If ld6ACH.PDAMT.ValueSinon(0) > 0 Then rowSinistre("PD") = ld6ACH.PDAMT.ValueSinon(0)
                If ld6ACH.ACCAP.ValueSinon(0) > 0 Then rowSinistre("Acc") = ld6ACH.ACCAP.ValueSinon(0)
                If ld6ACH.COLAT.ValueSinon(0) > 0 Then rowSinistre("Col") = ld6ACH.COLAT.ValueSinon(0)
                If ld6ACH.OPDAT.ValueSinon(0) > 0 Then rowSinistre("OPD") = ld6ACH.OPDAT.ValueSinon(0)

                ' DBNull columns fail IsNumeric and count as 0. For example, BI 2000, PD unset and
                ' Col 500 give 2500.
                rowSinistre("Montant") = _
                    (If(IsNumeric(rowSinistre("BI")), rowSinistre("BI"), 0) _
                    + If(IsNumeric(rowSinistre("PD")), rowSinistre("PD"), 0) _
                    + If(IsNumeric(rowSinistre("Acc")), rowSinistre("Acc"), 0) _
                    + If(IsNumeric(rowSinistre("Col")), rowSinistre("Col"), 0) _
                    + If(IsNumeric(rowSinistre("OPD")), rowSinistre("OPD"), 0))
                If Not IsNumeric(rowSinistre("Montant")) Then rowSinistre("Montant") = 0

                ' When the coverage amounts add to zero, the 9ACH NLSAM amount is used, provided a
                ' 9ACH follows this claim.
                If rowSinistre("Montant") = 0 AndAlso Not IsNothing(ld9ACH) Then rowSinistre("Montant") = ld9ACH.NLSAM.ValueSinon(0)

                dsAuto(7).Rows.Add(rowSinistre)
            End If

            ' Circonstances is set to an empty string first so the append below starts from text.
            If rowSinistre("Circonstances").Equals(DBNull.Value) Then
                rowSinistre("Circonstances") = ""
            End If
            ' In Cies mode, a warning is raised when the download gives no description and the row
            ' has none either.
            If Not ld6ACH.ACDES.ValueSans.Trim = "" Then
                rowSinistre("Circonstances") += ld6ACH.ACDES.ValueSans.Trim
            ElseIf rowSinistre("Circonstances").ToString.Trim = "" Then
                If CSIOMode = eCSIOMode.Cies Then
                    trans.AjoutWarning = "Détail Sinistre: non fournie par l'assureur"
                End If
            End If

            ' Earlier claims with the same client, policy and loss date are read in DlSequence
            ' order. With no loss date, SDateEff is compared to an empty string. Only the first
            ' row that has Details or Circonstances is used, and it only fills columns that are
            ' still blank here.
            Dim dtRechercheCommentaires As DataTable = G_DBConnection.GetDataTable("SELECT * FROM Sinistres WHERE FKFicheClient=" & rowSinistre("FKFicheClient") & " AND " & "NoPolice=" & rowSinistre("NoPolice") & " AND " & "SDateEff='" & If(IsDBNull(rowSinistre("SDateEff")), "", Format(rowSinistre("SDateEff"), "yyyy-MM-dd")) & "' " & "ORDER BY DlSequence;", False)
            For Each rowPrecedent As DataRow In dtRechercheCommentaires.Rows
                If Trim(rowPrecedent("Details").ToString) <> "" Or Trim(rowPrecedent("Circonstances").ToString) <> "" Then

                    If rowSinistre("Circonstances").ToString.Trim = "" And rowPrecedent("Circonstances").ToString.Trim <> "" Then
                        rowSinistre("Circonstances") = rowPrecedent("Circonstances")
                    End If
                    If rowSinistre("Details").ToString.Trim = "" And rowPrecedent("Details").ToString.Trim <> "" Then
                        rowSinistre("Details") = rowPrecedent("Details")
                    End If
                    If rowSinistre("TypeSin").ToString.Trim = "" And rowPrecedent("TypeSin").ToString.Trim <> "" Then
                        rowSinistre("TypeSin") = rowPrecedent("TypeSin")
                    End If
                    If rowSinistre("RespPourc").ToString.Trim = "" And rowPrecedent("RespPourc").ToString.Trim <> "" Then
                        rowSinistre("RespPourc") = rowPrecedent("RespPourc")
                    End If

                    ' Montant is taken from the earlier claim only when the current one is blank
                    ' or zero. Otherwise the loop stops here.
                    If rowSinistre("Montant").ToString.Trim <> "" AndAlso Not (IsNumeric(rowSinistre("Montant")) AndAlso rowSinistre("Montant") = 0) Then Exit For

                    If rowPrecedent("Montant").ToString.Trim() <> "" Then rowSinistre("Montant") = rowPrecedent("Montant")

                    Exit For
                End If
            Next
            dtRechercheCommentaires.Dispose()
            ' The CodeDetails taken from ACH20 may be replaced below by the 9ACH CCLCD.
            rowSinistre("CodeDetails") = ld6ACH.ACH20.ValueSans.Trim


            DebugMsgBox("Vérifier les Kind of loss dans le 9ach et aussi il peut en avoir 6", MsgBoxStyle.OkOnly, Nothing)

            ' ParAgence is 1 only when the loss date falls within the policy term, with DateEff
            ' inclusive and DateEch exclusive. A loss dated on the DateEch day itself therefore
            ' gives 0.
            If Not IsDBNull(rowSinistre("SDateEff")) _
            AndAlso rowSinistre("SDateEff") >= RowPolice("DateEff") _
            AndAlso rowSinistre("SDateEff") < RowPolice("DateEch") Then rowSinistre("ParAgence") = 1 Else rowSinistre("ParAgence") = 0
            ' A following 9ACH overrides the policy number, the insurer reference, the closed
            ' flag, the detail code and the claim type, each only when it supplies a non-blank
            ' value.
            If Not ld9ACH Is Nothing Then

                If ld9ACH.POLNO.ValueSans.Trim <> "" Then
                    rowSinistre("NoIARD") = ld9ACH.POLNO.ValueSans.Trim
                End If

                ' CieRef is cleared first, so without file numbers in the 9ACH it ends up as an
                ' empty string.
                rowSinistre("CieRef") = ""
                If ld9ACH.FILNO.ValueSans.Trim <> "" Then
                    rowSinistre("CieRef") = ld9ACH.FILNO.ValueSans.Trim
                End If
                ' When both file numbers are present they are joined with " - ". FILNO_1 on its
                ' own is stored without the separator.
                If ld9ACH.FILNO_1.ValueSans.Trim <> "" Then
                    If rowSinistre("CieRef").ToString.Trim <> "" Then rowSinistre("CieRef") += " - "
                    rowSinistre("CieRef") += ld9ACH.FILNO_1.ValueSans.Trim
                End If
                ' Ferme is only ever set to 1 here; a 9ACH not marked "Y" leaves the 0 set at
                ' creation.
                If ld9ACH.CLSET.Value.Trim = "Y" Then rowSinistre("Ferme") = 1

                If ld9ACH.CCLCD.ValueSans.Trim <> "" Then rowSinistre("CodeDetails") = ld9ACH.CCLCD.ValueSans.Trim

                If ld9ACH.NLSCD.ValueSans.Trim <> "" Then rowSinistre("TypeSin") = ld9ACH.NLSCD.ValueSans.Trim

            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds one new claim row in dsHabi(8) for each 5LHG record. Policy fields come from the
    ''' first row of dsHabi(6), the address from the location rows in dsHabi(4), and overrides from
    ''' the 9LHG that follows the claim. Unlike the auto version, no earlier claims are read from
    ''' the database.
    ''' </summary>
    Private Sub AddSinistresHabi(ByRef dsHabi As List(Of cEvrorenDataTable), _
                                        ByRef dtPolice As cEvrorenDataTable, _
                                        ByRef InfoCie As DataRow, _
                                        ByRef trans As cDownload, _
                                        ByRef dtClient As cEvrorenDataTable, _
                                        ByRef CSIOMode As eCSIOMode)


        Dim nEmplacement As Long = -1
        For Each ld5LHG As cDownload.ld_5LHG In trans.Get_5LHGs
            DebugMsgBox("Ajouter un sinistre habi", MsgBoxStyle.OkOnly, Nothing)
            Dim ld9LHG As cDownload.ld_9LHG = trans.Get_9LHG_SuiteDE(ld5LHG.SousEntete.DataBloc)


            ' Only an LLCD of "N" takes the location number from LOCNO, which defaults to 1 when
            ' missing. Any other value falls back to location 1 and raises a warning.
            If ld5LHG.LLCD.ValueSans = "N" Then
                nEmplacement = ld5LHG.LOCNO.ValueSinon(1)
            Else
                nEmplacement = 1
                trans.AjoutWarning = "Sinistre: Emplacement inconnue"
            End If
            ' Rows(0) needs at least one row in dsHabi(6).
            Dim RowPolice As DataRow = dsHabi(6).Rows(0)
            Dim rowSinistre As DataRow = Nothing
            ' rowSinistre is Nothing here, so a new row is created for every 5LHG.
            If rowSinistre Is Nothing Then
                rowSinistre = dsHabi(8).NewRow

                rowSinistre("FKFicheClient") = RowPolice("FKFicheClient")
                rowSinistre("FKCabinet") = RowPolice("FKCabinet")
                rowSinistre("FKSuccursales") = RowPolice("FKSucc")
                rowSinistre("NoPolice") = RowPolice("NoPolice")
                rowSinistre("DlDate") = RowPolice("DlDate")
                rowSinistre("DlSequence") = RowPolice("DlSequence")
                rowSinistre("SequenceAdded") = RowPolice("DlSequence")
                rowSinistre("actif") = 1
                rowSinistre("DlRmk") = RowPolice("DlRmk")
                rowSinistre("Ferme") = 0
                rowSinistre("NoEmplacement") = nEmplacement
                rowSinistre("Emplacement") = ld5LHG.LHG08.ValueSans
                rowSinistre("HabiAdress") = String.Empty
                rowSinistre("HabiVille") = String.Empty
                rowSinistre("HabiProv") = String.Empty
                rowSinistre("HabiCodePostal") = String.Empty
                rowSinistre("DescEmplacement") = String.Empty
                rowSinistre("Cie") = RowPolice("CieCOde")
                rowSinistre("CieName") = InfoCie("NomLongFR")


                ' A policy with exactly one location uses it as the default address, before the
                ' loop below looks for an explicit match.
                If dsHabi(4).Rows.Count = 1 Then

                    Dim Rowlocation As DataRow = dsHabi(4).Rows(0)
                    rowSinistre("HabiAdress") = Rowlocation.Item("Rue").ToString
                    rowSinistre("HabiVille") = Rowlocation.Item("Ville").ToString
                    rowSinistre("HabiProv") = Rowlocation.Item("Province").ToString
                    rowSinistre("HabiCodePostal") = Rowlocation.Item("CPostal").ToString
                    rowSinistre("DescEmplacement") = nEmplacement.ToString() & ": " & rowSinistre("HabiAdress").ToString() & " " & rowSinistre("HabiVille").ToString() & " " & rowSinistre("HabiProv").ToString() & " " & rowSinistre("HabiCodePostal").ToString()
                End If

                ' The loop does not stop at a match, so when several rows share NoEmplDownload the
                ' last one wins. A missing LOCNO is compared as -1. DescEmplacement is prefixed
                ' with nEmplacement, not with the matched row's number.
                For Each Rowlocation As DataRow In dsHabi(4).Rows
                    If Rowlocation.Item("NoEmplDownload") = ld5LHG.LOCNO.ValueSinon(-1) Then

                        rowSinistre("HabiAdress") = Rowlocation.Item("Rue").ToString
                        rowSinistre("HabiVille") = Rowlocation.Item("Ville").ToString
                        rowSinistre("HabiProv") = Rowlocation.Item("Province").ToString
                        rowSinistre("HabiCodePostal") = Rowlocation.Item("CPostal").ToString
                        rowSinistre("DescEmplacement") = nEmplacement.ToString() & ": " & rowSinistre("HabiAdress").ToString() & " " & rowSinistre("HabiVille").ToString() & " " & rowSinistre("HabiProv").ToString() & " " & rowSinistre("HabiCodePostal").ToString()

                    End If

                Next

                rowSinistre("Assure") = RowPolice("AssNom")

                rowSinistre("NoIARD") = RowPolice("Polid")

                ' The 9LHG policy number overrides Polid only when it is non-empty.
                If Not ld9LHG Is Nothing AndAlso ld9LHG.POLNO.ValueSans <> "" Then
                    rowSinistre("NoIARD") = ld9LHG.POLNO.ValueSans.Trim
                End If

                rowSinistre("APCV") = trans.Get_2TRG.LOBRC.ValueAPC

                If ld5LHG.LSSDT.AvecData Then rowSinistre("SDateEff") = ld5LHG.LSSDT.Value

                ' Without an LDESC description, TypeSin and Details stay unset, Circonstances gets
                ' a placeholder text and a warning is raised.
                If ld5LHG.LDESC.ValueSans <> "" Then
                    rowSinistre("TypeSin") = ld5LHG.NLSCD.ValueSans
                    rowSinistre("CodeDetails") = ""
                    rowSinistre("Details") = ld5LHG.LDESC.ValueSans
                Else
                    rowSinistre("Circonstances") = "À établir"
                    trans.AjoutWarning = "Détail Sinistres à définir"
                End If

                dsHabi(8).Rows.Add(rowSinistre)
            End If

            DebugMsgBox("Verifier les details des sinistres", MsgBoxStyle.OkOnly, Nothing)

            ' After creation, ParAgence is always 0 for these claims. Ferme, Montant and CieRef
            ' are then taken from the 5LHG record.
            rowSinistre("ParAgence") = 0


            ' The loss date is stored in SDateOp as well as in SDateEff.
            If ld5LHG.LSSDT.AvecData Then rowSinistre("SDateOp") = ld5LHG.LSSDT.Value
            ' Any CSIND other than "Y" sets Ferme to 0.
            If ld5LHG.CSIND.Value = "Y" Then
                rowSinistre("Ferme") = 1
            Else
                rowSinistre("Ferme") = 0
            End If
            ' A missing LSPAD gives a Montant of 0.
            rowSinistre("Montant") = ld5LHG.LSPAD.ValueSinon(0)

            ' CieRef is written only when FILNO is non-blank; otherwise the column stays unset.
            If ld5LHG.FILNO.ValueSans.Trim <> "" Then rowSinistre("CieRef") = ld5LHG.FILNO.ValueSans.Trim
        Next

    End Sub

End Module
End Namespace
