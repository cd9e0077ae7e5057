' Builds a new automobile face, meaning one download sequence of a policy, from a parsed CSIO
' download transaction and saves it. FaireFaceAuto picks the next DlSequence for the client and
' policy and loads one table per eAutoTable member. It fills one AutoProp header row, then one
' AutoConducteurs row per 6SAD driver, with its 6SAH convictions, and one AutoVehicules row per
' 6SAV vehicle. Each 6SAC coverage of a vehicle goes into limit and premium columns, endorsement
' rows or discount/surcharge rows. It then links drivers to vehicles, checks the premium breakdown
' against the total, adds claims, renumbers drivers inside vehicles and writes every non-empty
' table.
Imports BelmeRen
Imports MySql.Data.MySqlClient

Namespace Download
Partial Public Module ModuleDownload

#Region "Fonctions Reliés au face en auto FaireFaceAuto"

    ''' <summary>
    ''' Reads the client key and policy number from the first row of dtPolice, so that table must
    ''' hold at least one row. PoliceNum is placed in the SQL without quotes, so it has to be a
    ''' numeric text. The function returns True whenever it reaches its end. Database errors raised
    ''' outside the two Try blocks go straight to the caller, and nothing is saved if that happens
    ''' before the save loop.
    ''' </summary>
    Function FaireFaceAuto(ByRef dtPolice As cEvrorenDataTable, ByRef InfoCie As DataRow, ByRef trans As cDownload, ByRef dtClient As cEvrorenDataTable, ByRef CSIOMode As eCSIOMode, AutomatDL As Boolean, ByRef userOuvert As cEmployee) As Boolean

        ' The next sequence is MAX(DlSequence)+1 for this client and policy, or 0 when no AutoProp
        ' row exists yet. For example, existing sequences 0, 1 and 2 give 3, and no rows at all
        ' give 0. Every row created below is stamped with this value through
        ' RowCommande("DlSequence").
        Dim NoSeq As Integer = mDeltek.G_DBConnection.GetDataScalar("SELECT IF(ISNULL(MAX(DlSequence)),0,MAX(DlSequence)+1) FROM AutoProp WHERE FKFicheClient=" & dtPolice.Rows(0).Item("FKFicheClient") & " AND NoPolice=" & dtPolice.Rows(0).Item("PoliceNum") & ";", 0)

        Dim RowCommande As DataRow
        Dim cmdCharger As String = ""
        ' dts is filled in the order of Enum.GetValues, which sorts by value, and it is later read
        ' with dts.Item(eAutoTable.X). The integer value of each eAutoTable member must therefore
        ' equal its position in the list: 0, 1, 2 and so on with no gaps.
        Dim dts As New List(Of cEvrorenDataTable)
        For Each tableEnum As eAutoTable In System.Enum.GetValues(GetType(eAutoTable))

            ' The table name is the eAutoTable member name. The primary-key name comes from the
            ' eAutoTablePK member with the same numeric value, so the two enums have to stay
            ' aligned member by member.
            cmdCharger = "SELECT * FROM " & System.Enum.GetName(GetType(eAutoTable), tableEnum).ToString _
                                & " WHERE FKFicheClient=" & dtPolice.Rows(0).Item("FKFicheClient") _
                                & " AND NoPolice=" & dtPolice.Rows(0).Item("PoliceNum") _
                                & " AND DlSequence=" & NoSeq & ";"

            ' The WHERE clause uses the new sequence, so the tables normally come back empty but
            ' carry the schema needed for NewRow and for the later update.
            dts.Add(mDeltek.G_DBConnection.GetDataTableWithCommands(cmdCharger, System.Enum.GetName(GetType(eAutoTablePK), tableEnum), System.Enum.GetName(GetType(eAutoTable), tableEnum).ToString))
        Next

        ' This column and NoVehDownload exist only in memory. They keep the FXID4 identifier of
        ' each download record beside the local sequential NoCond and VehNo values.
        dts.Item(eAutoTable.AutoConducteurs).Columns.Add("NoCondDownload", GetType(Integer))
        dts.Item(eAutoTable.AutoVehicules).Columns.Add("NoVehDownload", GetType(Integer))

        ' The header row is created here but added to its table only near the end, after the
        ' driver and vehicle loops have set its counts, remarks and premium totals.
        RowCommande = dts.Item(eAutoTable.AutoProp).NewRow
        ' The fixed values below are set after AddProp, so they replace anything AddProp wrote to
        ' the same columns.
        AddProp(RowCommande, NoSeq, dtPolice, InfoCie, trans, dtClient, CSIOMode, AutomatDL, userOuvert)
        RowCommande.Item("PKAutoProp") = 0
        RowCommande("DteCond") = DateNull
        RowCommande("CkAutreInf") = 0
        RowCommande("CkGarY") = 0
        RowCommande("CkNBY") = 0
        RowCommande("CkCertT") = 1
        RowCommande("CkCertP") = 0
        RowCommande("CkCertA") = 0
        RowCommande("CkOrphY") = 0
        RowCommande("Poids45Kg") = 0
        RowCommande("Rayon40Km") = 0
        RowCommande("Immat") = 0
        RowCommande("Reel") = 0

        ' The 2TRG record is read once. Its CBPUR value decides below where each coverage premium
        ' is read from.
        Dim cTrg As cDownload.ld_2TRG = trans.Get_2TRG
        'V.2.13.0 suppression de l'indicateur NUP

        'Vérifier si on a déjà un conducteur de cacher dans la nouvelle face
        If dts.Item(eAutoTable.AutoConducteurs).Rows.Count > 0 Then
            ' A sequence that was just computed as MAX+1 should have no rows. Any leftovers are
            ' reported and removed. The loop reads Count once and removes row 0 that many times,
            ' which empties the table. RemoveAt only drops rows from the in-memory table and
            ' records no delete, so the database rows themselves stay as they are.
            MsgBoxDownload(AutomatDL, "erreur, on a déjà des conducteurs dans la nouvelle face", MsgBoxStyle.OkOnly, Nothing)
            For i As Short = 0 To dts.Item(eAutoTable.AutoConducteurs).Rows.Count - 1
                dts.Item(eAutoTable.AutoConducteurs).Rows.RemoveAt(0)
            Next
        End If


        'Vérifier si on a déjà un autovehicule de cacher dans la nouvelle face
        If dts.Item(eAutoTable.AutoVehicules).Rows.Count > 0 Then
            ' Same check and emptying as for drivers, applied to the vehicle table.
            MsgBoxDownload(AutomatDL, "erreur, on a déjà des AutoVehicules dans la nouvelle face", MsgBoxStyle.OkOnly, Nothing)
            For i As Short = 0 To dts.Item(eAutoTable.AutoVehicules).Rows.Count - 1
                dts.Item(eAutoTable.AutoVehicules).Rows.RemoveAt(0)
            Next
        End If

        'Vérifier si on a déjà un autoavenant de cacher dans la nouvelle face
        If dts.Item(eAutoTable.AutoAvenants).Rows.Count > 0 Then
            ' Same check and emptying, applied to the endorsement table.
            MsgBoxDownload(AutomatDL, "erreur, on a déjà des AutoAvenants dans la nouvelle face", MsgBoxStyle.OkOnly, Nothing)
            For i As Short = 0 To dts.Item(eAutoTable.AutoAvenants).Rows.Count - 1
                dts.Item(eAutoTable.AutoAvenants).Rows.RemoveAt(0)
            Next
        End If

        'Vérifier si on a déjà un autoRabMaj de cacher dans la nouvelle face
        If dts.Item(eAutoTable.AutoRabMaj).Rows.Count > 0 Then
            ' Same check and emptying, applied to the discount/surcharge table.
            MsgBoxDownload(AutomatDL, "erreur, on a déjà des AutoRabMaj dans la nouvelle face", MsgBoxStyle.OkOnly, Nothing)
            For i As Short = 0 To dts.Item(eAutoTable.AutoRabMaj).Rows.Count - 1
                dts.Item(eAutoTable.AutoRabMaj).Rows.RemoveAt(0)
            Next
        End If

        'Vérifier si on a déjà un Sinistres de cacher dans la nouvelle face
        If dts.Item(eAutoTable.Sinistres).Rows.Count > 0 Then
            ' Same check and emptying, applied to the claims table.
            MsgBoxDownload(AutomatDL, "erreur, on a déjà des Sinistres dans la nouvelle face", MsgBoxStyle.OkOnly, Nothing)
            For i As Short = 0 To dts.Item(eAutoTable.Sinistres).Rows.Count - 1
                dts.Item(eAutoTable.Sinistres).Rows.RemoveAt(0)
            Next
        End If

        ' Each 6ODI record overwrites the same header columns, so when several are present the
        ' last one wins. With none, the columns keep what AddProp set.
        For Each entete6ODI As cDownload.ld_6ODI In trans.Get_6ODIs

            'On regarde le numero de police de la nouvelle face
            If entete6ODI.FXID4.AvecData Then
                ' OccIdent is replaced only when FXID4 carries data. Otherwise the value from
                ' AddProp stays.
                RowCommande("OccIdent") = entete6ODI.FXID4.Value
            End If

            ' These four columns are copied even when blank, so an empty field in the download
            ' clears them.
            RowCommande("OccDCRC") = entete6ODI.DRTPL.ValueSans.Trim
            RowCommande("OccColl") = entete6ODI.DRCOL.ValueSans.Trim
            RowCommande("OccDosPD") = entete6ODI.DRTPD.ValueSans.Trim
            RowCommande("OccDosFM") = entete6ODI.DRAB.ValueSans.Trim

            'V.1.13.0 CodeCSIO='06' Liste des codes d'assureur
            RowCommande("OccClasse") = "06"

            'V.1.11.0 utiliser le nouveau champ DRICL pour la classe d'assurance
            If entete6ODI.DRICL.ValueSans.Trim <> "" Then
                ' OccClasse is reset to "06" in every iteration and replaced only by a non-blank
                ' DRICL. A record with DRICL "12" gives "12", and one with a blank DRICL gives
                ' "06".
                RowCommande("OccClasse") = entete6ODI.DRICL.ValueSans.Trim
            End If

        Next

        ' These three policy-level premiums start at 0 so that the TPO, APOD and COLOD coverage
        ' branches can add to them. OIHP and OPrm are not reset here, and those branches set them
        ' to 0 first when they are blank.
        RowCommande("OAP") = 0
        RowCommande("OB1P") = 0
        RowCommande("OB2P") = 0

        'V.2.12.0 si on a des conducteurs secondaires
        Dim NoConducteur As Integer = 0
        ' Drivers are numbered 1, 2, 3 in file order. The final count becomes NbreCond, and the
        ' number links each driver to its conviction rows through NoCond.
        For Each cConducteur As cDownload.ld_6SAD In trans.Get_6SADs

            'Nouvelle ligne Conducteur
            NoConducteur += 1
            ' The row receives the header's client, policy, date, sequence and remark. It is added
            ' to the table only after its convictions have been built.
            Dim dr As DataRow = dts.Item(eAutoTable.AutoConducteurs).NewRow
            dr("FKFicheClient") = RowCommande("FKFicheClient")
            dr("NoPolice") = RowCommande("NoPolice")
            dr("DlDate") = RowCommande("DlDate")
            dr("DlSequence") = RowCommande("DlSequence")
            'V.2.14.0 metre la table a jour car la colonne actif on un valueDefault a null.
            '          la réponse est que c'est 2 tables de types differents, AutoProp c'est CyreRa et AutoConducteurs c'est cDeltek
            DebugMsgBox("Verifier le type de la colonne actif des conducteurs", MsgBoxStyle.OkOnly, Nothing)
            ' Drivers get the integer 1 in actif, while vehicles get "O" further down.
            dr("actif") = 1
            dr("DlRmk") = RowCommande("DlRmk")
            ' The download identifier is read with the running driver number as the argument and
            ' kept in the memory-only column for later linking.
            dr("NoCondDownload") = cConducteur.FXID4(NoConducteur)
            dr("NoCond") = NoConducteur

            'V.2.12.0 CoursConduite = N (Normale) (1996-09-09).
            dr("CoursConduite") = IIf(cConducteur.DTIND.ValueSans.Trim = "", "N", cConducteur.DTIND.ValueSans.Trim)
            ' Infirm is set to 0 only when the new row has nothing in it, so a table default is
            ' kept when one exists.
            If dr("Infirm").ToString.IsNullOrEmpty Then dr("Infirm") = 0
            dr("VhPour1") = " "
            dr("VhPour2") = " "
            dr("VhPour3") = " "
            'V.1.13.0 Changer le numéro de permis pour des majuscules toujours
            dr("Permis") = cConducteur.LICNO.ValueSans.Trim.ToUpper
            ' The name may come out blank here. The Try block below then looks for a name in an
            ' older face with the same licence number.
            dr("CondNom") = cConducteur.DRVNM.NomComplet.Trim

            'V.2.12.0 Donnée à la source Z0100100 (0001)
            If cConducteur.DTLIC.AvecData Then
                ' When DTLIC is absent, DatePermCan stays empty and is looked up later from an
                ' older face.
                dr("DatePermCan") = cConducteur.DTLIC.Value
            End If

            ' A first address is built from the header, and Mid keeps at most 60 characters. With
            ' all four parts blank, the text is ", , ," and becomes empty once the commas are
            ' removed, which triggers the debug message. A 9SAD follow-up with address lines
            ' replaces this value further down.
            dr("CondAdr") = Mid(RowCommande("Rue") & ", " & RowCommande("Ville") & ", " & RowCommande("Province") & ", " & RowCommande("CPostal"), 1, 60).Trim
            If dr("CondAdr").ToString.Replace(",", "").Trim = "" Then
                DebugMsgBox("Voir dans les autres faces s'il y a des adresse de conducteur avec le numero de permis", MsgBoxStyle.OkOnly, Nothing)
            End If

            'V.1.12.0 Nouveau champ EtCivil 
            If cConducteur.MARST.AvecData Then
                ' When MARST is absent, EtCivil gets "-".
                dr("EtCivil") = cConducteur.MARST.ValueSans.Trim
            Else
                dr("EtCivil") = "-"
            End If

            'V.2.11.0 aller chercher le code de profession et la description de la profession et la date de naissance
            GetProfessionNaissFromClient(dr("CodeProf"), dr("CondProfession"), dr("CondNaissance"), CInt(RowCommande("FKFicheClient")), cConducteur.DRVNM.Nom.Trim, cConducteur.DRVNM.Prenom.Trim)

            'Garder la profession dans la Vieille face si elle y est
            Dim dtProf As DataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM AutoConducteurs WHERE FKFicheClient = " & RowCommande("FKFicheClient") & " AND NoPolice = " & RowCommande("NoPolice") & " AND  Permis = '" & MySqlHelper.EscapeString(cConducteur.LICNO.ValueSans.Trim.ToUpper) & "' AND (CodeProf<>'' OR CondProfession<>'') Order by DlSequence DESC limit 1;", False)
            ' The order of sources matters here. The client file gives the profession first, then
            ' the latest older face for the same licence replaces it, and a non-blank EMPCD in the
            ' download replaces both further down.
            If dtProf.Rows.Count > 0 Then
                dr("CodeProf") = dtProf.Rows(0)("CodeProf").ToString
                dr("CondProfession") = dtProf.Rows(0)("CondProfession").ToString
            End If
            ' The lookup table is cleared and disposed for every driver, so each iteration starts
            ' with a fresh query.
            dtProf.Clear()
            dtProf.Dispose()
            dtProf = Nothing

            'Garder la date de Naissance dans le Vieille face si elle y est
            Dim dt As DataTable = mDeltek.G_DBConnection.GetDataTable("SELECT * FROM AutoConducteurs WHERE FKFicheClient = " & RowCommande("FKFicheClient") & " AND NoPolice = " & RowCommande("NoPolice") & " AND  Permis = '" & MySqlHelper.EscapeString(cConducteur.LICNO.ValueSans.Trim.ToUpper) & "' AND (CondNaissance > '1753-01-01') Order by DlSequence DESC limit 1;", False)
            ' The query already keeps only birth dates after '1753-01-01', and IsDate guards
            ' against a value that still cannot be read as a date. A BIRDT in the download
            ' replaces this value a few lines below.
            If dt.Rows.Count > 0 AndAlso IsDate(dt.Rows(0)("CondNaissance")) Then
                dr("CondNaissance") = dt.Rows(0)("CondNaissance")
            End If
            dt.Clear()
            dt.Dispose()
            dt = Nothing

            ' Sexe is copied as given, blank included.
            dr("Sexe") = cConducteur.SEXCD.ValueSans.Trim

            'V.2.12.0 Données et conditions à la source Z0100800 (1021)
            If cConducteur.BIRDT.AvecData Then
                ' The download birth date wins over both the client file and the older face. It is
                ' only copied when BIRDT carries data.
                dr("CondNaissance") = cConducteur.BIRDT.Value
            End If

            'V.1.12.0 Nouveau champ LienAss au conducteur
            If cConducteur.DRACD.ValueSans.Trim = "" Then
                ' A blank DRACD gives "I".
                dr("LienAss") = "I"
            Else
                dr("LienAss") = cConducteur.DRACD.ValueSans.Trim
            End If

            'Nouveau champ pour la profession
            If cConducteur.EMPCD.ValueSans.Trim <> "" Then

                ' When the first character is a digit, the code is converted with
                ' GetProfessionCode and GetProfessionDesc. Otherwise the code is kept as is, and
                ' its description is read from CodeCSIO group EMPCD in the column named Desc
                ' followed by the user's current language code.
                If IsNumeric(Mid(cConducteur.EMPCD.ValueSans.Trim, 1, 1)) Then 'V.3.01.0 correction
                    dr("CodeProf") = GetProfessionCode(cConducteur.EMPCD.ValueSans.Trim)
                    dr("CondProfession") = GetProfessionDesc(cConducteur.EMPCD.ValueSans.Trim, userOuvert.CodeLangueCourrante)

                Else
                    dr("CodeProf") = cConducteur.EMPCD.ValueSans.Trim
                    dr("CondProfession") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPCD' AND CODE='" & MySqlHelper.EscapeString(cConducteur.EMPCD.ValueSans.Trim) & "';", "---")
                End If
                ' The raw download code is always kept here, whichever branch ran.
                dr("CodeProfDownload") = cConducteur.EMPCD.ValueSans.Trim
            End If

            ' EmplNom starts as a single space and is replaced by the CodeCSIO EMPL description
            ' only when EMPL is non-blank. EmplAdr is always a single space.
            dr("EmplNom") = " "
            If cConducteur.EMPL.ValueSans.Trim <> "" Then
                dr("EmplNom") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='EMPL' AND CODE='" & MySqlHelper.EscapeString(cConducteur.EMPL.ValueSans.Trim) & "';", "---")
            End If
            dr("EmplAdr") = " "

            If cConducteur.YRSKN.AvecData Then
                ' Goes back YRSKN years from the current date and time. For example, 5 gives the
                ' moment five years before the run. Nothing is set when YRSKN is absent.
                dr("CdAvecDepuis") = DateAdd(DateInterval.Year, -cConducteur.YRSKN.Value, Now)
            End If

            ' The 9SAD follow-up is found through the driver's sub-header data block. It can be
            ' Nothing, in which case all of this block is skipped.
            Dim c9SAD As cDownload.ld_9SAD = trans.Get_9SAD_SuiteDE(cConducteur.SousEntete.DataBloc)
            If c9SAD IsNot Nothing Then
                'V.2.12.0 Données à la source Z3113000 (6003)
                If c9SAD.INSD1.AvecData Then
                    ' The two insured-since dates are copied only when present.
                    dr("CdAssDepuis") = c9SAD.INSD1.Value
                End If
                'V.2.12.0 Données à la source Z3113000 (6004)
                If c9SAD.INSD2.AvecData Then
                    dr("CdPrincDepuis") = c9SAD.INSD2.Value
                End If

                'V.1.20.0 refait le chemin afin d'avoir une puvelle serie de 120 pour la citystatezip
                'autrefois c'était la ligne CondAdr du conducteur qui avait le lien depuis 80 000 minimum
                If (c9SAD.ADLN1.ValueSans.Trim & c9SAD.ADLN2.ValueSans.Trim) <> "" Then
                    ' The 9SAD address replaces the header-based one when either address line is
                    ' non-blank. This value is not cut to 60 characters.
                    dr("CondAdr") = c9SAD.ADLN1.ValueSans.Trim & ", " & c9SAD.ADLN2.ValueSans.Trim & " " & c9SAD.CITY.ValueSans.Trim & " " & c9SAD.PROV.ValueSans.Trim & " " & c9SAD.POSCD.ValueFormatterSans.Trim
                End If
            End If

            ' Fills the name, birth date and licence date that are still blank from the most
            ' recent older row with the same licence number. All three queries share one Try
            ' block, so a failure stops the remaining ones and only adds a warning to the
            ' transaction.
            Try
                If dr("CondNom").ToString.Trim = String.Empty Then
                    dr("CondNom") = mDeltek.G_DBConnection.GetDataScalar("SELECT CondNom FROM AutoConducteurs WHERE trim(CondNom)<>'' AND FKFicheClient=" & RowCommande("FKFicheClient") & " AND NoPolice=" & RowCommande("NoPolice") & " AND Permis='" & MySqlHelper.EscapeString(cConducteur.LICNO.ValueSans.Trim.ToUpper) & "' ORDER BY DlSequence DESC;", "")
                End If
                ' A DBNull birth date prints as an empty string, so this condition also catches a
                ' column that was never set.
                If dr("CondNaissance").ToString.Trim = String.Empty Then
                    dr("CondNaissance") = mDeltek.G_DBConnection.GetDataScalar("SELECT CondNaissance FROM AutoConducteurs WHERE trim(CondNaissance)<>'' AND FKFicheClient=" & RowCommande("FKFicheClient") & " AND NoPolice=" & RowCommande("NoPolice") & " AND Permis='" & MySqlHelper.EscapeString(cConducteur.LICNO.ValueSans.Trim.ToUpper) & "' ORDER BY DlSequence DESC;", DBNull.Value)
                End If
                If dr("DatePermCan").ToString.Trim = String.Empty Then
                    dr("DatePermCan") = mDeltek.G_DBConnection.GetDataScalar("SELECT DatePermCan FROM AutoConducteurs WHERE trim(DatePermCan)<>'' AND FKFicheClient=" & RowCommande("FKFicheClient") & " AND NoPolice=" & RowCommande("NoPolice") & " AND Permis='" & MySqlHelper.EscapeString(cConducteur.LICNO.ValueSans.Trim.ToUpper) & "' ORDER BY DlSequence DESC;", DBNull.Value)
                End If

            Catch ex As Exception
                ' The error itself is discarded. Only this warning text is passed to the
                ' transaction.
                trans.AjoutWarning = "Impossible de collecter les vieilles info conducteur"
            End Try

            'afectations des condemntations
            DebugMsgBox("Vérifier si je mets les condamnations a la bonne place", MsgBoxStyle.OkOnly, Nothing)

            'V.1.12.0 ajout des condammnations dans la table AutoCondam
            For Each condamnation As cDownload.ld_6SAH In trans.Get_6SAHs_EnfantDe(cConducteur)
                ' Each conviction row carries the client, policy, sequence and the local NoCond of
                ' its driver, so it follows the 1-to-n numbering and not the download identifier.
                Dim drCondamnation As DataRow = dts.Item(eAutoTable.AutoConducteurCondamnation).NewRow

                drCondamnation("FKFicheClient") = RowCommande("FKFicheClient")
                drCondamnation("NoPolice") = RowCommande("NoPolice")
                drCondamnation("DlSequence") = RowCommande("DlSequence")
                drCondamnation("NoCond") = dr("NoCond")
                drCondamnation("Code") = condamnation.CONCD.ValueSans.Trim
                If condamnation.CACCD.AvecData Then
                    ' The conviction date is stored as text in the form yyyy-MM-dd, and only when
                    ' CACCD carries data.
                    drCondamnation("DateCondam") = CDate(condamnation.CACCD.Value).ToString("yyyy-MM-dd")
                End If
                ' The note is the CodeCSIO CONCD description in the user's language.
                drCondamnation("Notes") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='CONCD' AND CODE='" & MySqlHelper.EscapeString(condamnation.CONCD.ValueSans.Trim) & "';", "---")

                dts.Item(eAutoTable.AutoConducteurCondamnation).Rows.Add(drCondamnation)
            Next

            ' The driver row is added only once every field is set, after its convictions.
            dts.Item(eAutoTable.AutoConducteurs).Rows.Add(dr)

        Next

        ' Vehicles are numbered from 1 in file order. The count becomes NbreAuto, and the value 1
        ' is used below to handle policy-level 5AOI records only once.
        Dim NoVehicule As Integer = 0
        For Each cVeh As cDownload.ld_6SAV In trans.Get_6SAVs

            NoVehicule += 1

            Dim drV As DataRow = dts.Item(eAutoTable.AutoVehicules).NewRow
            ' The 9SAV follow-up can be Nothing. Each later use checks for it.
            Dim c9SAV As cDownload.ld_9SAV = trans.Get_9SAV_SuiteDE(cVeh.SousEntete.DataBloc)

            drV("FKFicheClient") = RowCommande("FKFicheClient")
            drV("NoPolice") = RowCommande("NoPolice")
            drV("DlDate") = RowCommande("DlDate")
            drV("DlSequence") = RowCommande("DlSequence")
            ' Vehicles mark actif with "O", unlike drivers.
            drV("actif") = "O"
            drV("DlRmk") = RowCommande("DlRmk")

            'V.2.13.0 suppression de l'indicateur NUP

            drV("AffOcc") = 0
            'V.1.13.0 Changer pour mettre seulement le numero de vehicule et non tout le champ refFXID4
            drV("VehNo") = cVeh.VEHNO.Value
            ' Same pattern as drivers: the download identifier is read with the running vehicle
            ' number as the argument.
            drV("NoVehDownload") = cVeh.FXID4(NoVehicule)
            drV("Refus") = 0
            drV("CarCode") = cVeh.VEHCO.ValueSans.Trim

            If cVeh.VEHYR.AvecData Then
                ' Only the year of VEHYR is kept. When it is absent, the text "0000" is stored.
                drV("Annee") = cVeh.VEHYR.Value.Year
            Else
                drV("Annee") = "0000"
            End If

            ' Make and model are joined with " / ".
            drV("Marque") = cVeh.VEHMK.ValueSans.Trim & " / " & cVeh.VEHMD.ValueSans.Trim
            If c9SAV IsNot Nothing Then
                If c9SAV.IBCVM.ValueSans.Trim <> "" Then
                    ' The extra 9SAV text is added to the make and the result is cut to the
                    ' column's MaxLength. For example, HONDA, CIVIC and LX give "HONDA / CIVIC
                    ' LX". The full untruncated text is also added to TextRmk, so a cut value can
                    ' still be read there.
                    drV("Marque") = Mid(drV("Marque") & " " & c9SAV.IBCVM.ValueSans.Trim, 1, dts.Item(eAutoTable.AutoVehicules).Columns("Marque").MaxLength)
                    RowCommande("TextRmk") += "Marque véhicule " & cVeh.VEHNO.Value & ": " & cVeh.VEHMK.ValueSans.Trim & " / " & cVeh.VEHMD.ValueSans.Trim & " " & c9SAV.IBCVM.ValueSans.Trim & vbCrLf
                End If

                'V.3.30.0 changement de Mitsubishi et Ram par Dodge
                If c9SAV.VEHCO.ValueSans.Trim <> "" Then
                    ' A non-blank 9SAV VEHCO replaces the CarCode taken from the 6SAV record.
                    drV("CarCode") = c9SAV.VEHCO.ValueSans.Trim
                End If
            End If

            DebugMsgBox("Verifier si on devrai recupérer les infos du véhicules d'une vieille séquence", MsgBoxStyle.OkOnly, Nothing)
            ' When BODCT is missing, earlier Downloads rows of the same policy number are searched
            ' for this VIN. The two characters just before the VIN become BODCT if they are not
            ' blank once '?' is removed. For example, content "..AB" followed by the VIN gives
            ' "AB". Any error leaves BODCT unchanged.
            Try
                If Not cVeh.BODCT.AvecData Then
                    Dim sVIN As String = cVeh.VIN.ValueSans.Trim.ToUpper
                    Dim sNo As String = trans.Get_5BPI.POLNO.ValueSans.Trim.ToUpper
                    Dim sTexte As String = mDeltek.G_DBConnection.GetDataScalar("SELECT SUBSTRING(Contenue,INSTR(Contenue,'" & MySqlHelper.EscapeString(sVIN) & "')-2,2) FROM Downloads WHERE NoPolice = '" & MySqlHelper.EscapeString(sNo) & "' AND INSTR(Contenue,'" & MySqlHelper.EscapeString(sVIN) & "')>0 AND TRIM(REPLACE(SUBSTRING(Contenue,INSTR(Contenue,'" & MySqlHelper.EscapeString(sVIN) & "')-2,2),'?','')) <> '';", "")
                    If sTexte <> "" Then
                        cVeh.BODCT.Value = sTexte
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Type receives either the downloaded BODCT or the value found in the older downloads.
            drV("Type") = cVeh.BODCT.ValueSans.Trim

            ' The VIN is stored trimmed and in capitals.
            drV("Serie") = cVeh.VIN.ValueSans.Trim.ToUpper

            'V.1.15.0 Utiliser la puissance si pas de cyclindre (camions)
            If cVeh.NOCYL.AvecData Then
                ' Uses the cylinder count, else the displacement value. When neither is present,
                ' the column keeps its default.
                drV("Cyl") = cVeh.NOCYL.Value
            ElseIf cVeh.DISPL.AvecData Then
                drV("Cyl") = cVeh.DISPL.Value
            End If

            If cVeh.DTPUR.AvecData Then
                ' The purchase year and month are stored separately, and only when DTPUR carries
                ' data.
                drV("AchAn") = cVeh.DTPUR.Value.Year
                drV("AchMois") = cVeh.DTPUR.Value.Month
            End If

            ' NU is copied as given. VAch and VN are set only when their source fields carry data.
            drV("NU") = cVeh.NEWUS.ValueSans.Trim
            If cVeh.PURPR.AvecData Then
                drV("VAch") = cVeh.PURPR.Value
            End If
            If cVeh.LIST.AvecData Then
                drV("VN") = cVeh.LIST.Value
            End If

            'V.0.0.2 Territoir contient la ville d'utilisation
            drV("CVIL") = cVeh.TWNCD.ValueSans.Trim
            ' DisTrv starts at 0 and is replaced by DISCO when present. DisAn is set only from
            ' DISAN.
            drV("DisTrv") = 0

            If cVeh.DISCO.AvecData Then
                drV("DisTrv") = cVeh.DISCO.Value
            End If
            If cVeh.DISAN.AvecData Then
                drV("DisAn") = cVeh.DISAN.Value
            End If

            ' DisY and DisN form a pair: a DisTrv of 0 gives 0/1, and any other value gives 1/0.
            ' The ZC22 coverage can later force 0/1.
            If drV("DisTrv") = "0" Then
                drV("DisY") = 0
                drV("DisN") = 1
            Else
                drV("DisY") = 1
                drV("DisN") = 0
            End If

            'V.2.12.0 on fait travailler a l'occasion
            If drV("DisTrv") > 1 Then
                drV("UsageP") = 1
                drV("UsageB") = 0
            Else
                drV("UsageP") = 0
                drV("UsageB") = 1
            End If

            DebugMsgBox("Verifier avec Bernard pour mettre seulemennt SELECT * FROM EvrorenPublic.CodeCSIO WHERE Groupe='PLEBU'; à la colonne AutreUs", MsgBoxStyle.OkOnly, Nothing)
            ' AutreUs receives the CodeCSIO PLEBU description in the user's language, with an
            ' empty string passed for a missing code.
            drV("AutreUs") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='PLEBU' AND CODE='" & MySqlHelper.EscapeString(cVeh.PLEBU.ValueSans.Trim) & "';", "")

            'V.2.12.0 Donnée à la source Z3201000 (7552)
            'V.2.12.0 Donnée à la source Z3201000 (7551)
            If cVeh.PLEBU.ValueSans.Trim.ToUpper = "C" Then
                ' AffOcc is raised to 1 for PLEBU "C". Other codes keep the 0 set earlier, unless
                ' ZC22 appears among the coverages.
                drV("AffOcc") = 1
            End If
            ' Only P, B and E change the usage pair. Any other PLEBU value keeps the result worked
            ' out from DisTrv.
            Select Case cVeh.PLEBU.ValueSans.Trim.ToUpper

                Case "P"
                    drV("UsageP") = 1
                    drV("UsageB") = 0
                Case "B", "E"
                    drV("UsageP") = 0
                    drV("UsageB") = 1

            End Select

            'V.1.20.0 recherche nouvelles info
            DebugMsgBox("Revérifier si on trouve des infos d'une vieille face pour Vach, CVIL, AchAN, AchMois, DisTrv", MsgBoxStyle.OkOnly, Nothing)
            ' These rating fields are copied as given, blanks included.
            drV("Terr") = cVeh.RATER.ValueSans.Trim
            drV("Classe") = cVeh.DRICL.ValueSans.Trim
            drV("TPL") = cVeh.DRTPL.ValueSans.Trim
            drV("DossierB2") = cVeh.DRTPD.ValueSans.Trim
            drV("DossierFM") = cVeh.DRAB.ValueSans.Trim
            drV("DCCL") = cVeh.DRCOL.ValueSans.Trim
            drV("GT") = cVeh.VEHRG.ValueSans.Trim 'V.2.0.0. remplacer BL par VEHRG qui contien l'equivalent twp ou four wheel

            DebugMsgBox("Renuméroter les no cond pour en avoir qui commence a 1 aussi, vérifier le % d'utilisation", MsgBoxStyle.OkOnly, Nothing)
            'Affect Driver
            'The most recent change request from Auto CSIO was to change the codes for the driver affectations from the 
            'current DR through DR4 to D1 through D4 to indicate the most frequent driver, second most frequent driver and so on 
            'to the fourth most frequent driver listed. Splash will be making this change on February 15, 2014.

            If cVeh.FXID4_1.AvecData Then
                ' Up to four driver identifiers are taken from FXID4_1 to FXID4_4. The first fills
                ' both NoCondPrinc and CD1, the second NoCondOcc1 and CD2, the third NoCondOcc2
                ' and CD3, and the fourth only NoCondOcc3. These are download identifiers and not
                ' the local NoCond values.
                drV("NoCondPrinc") = cVeh.FXID4_1.Value
                drV("CD1") = cVeh.FXID4_1.Value
            End If
            If cVeh.FXID4_2.AvecData Then
                drV("NoCondOcc1") = cVeh.FXID4_2.Value 'V.2.12.0 correction
                drV("CD2") = cVeh.FXID4_2.Value 'V.2.12.0 correction
            End If
            If cVeh.FXID4_3.AvecData Then
                drV("NoCondOcc2") = cVeh.FXID4_3.Value 'V.2.12.0 correction
                drV("CD3") = cVeh.FXID4_3.Value
            End If
            If cVeh.FXID4_4.AvecData Then
                drV("NoCondOcc3") = cVeh.FXID4_4.Value
            End If

            ' These four flags compare Value with "Y" exactly, without trimming or case change, so
            ' anything else, blank included, gives 0.
            If cVeh.GOODS.Value = "Y" Then
                drV("TrspMds") = 1
            Else
                drV("TrspMds") = 0
            End If

            If cVeh.RENT.Value = "Y" Then
                drV("Loue") = 1
            Else
                drV("Loue") = 0
            End If

            If cVeh.CARRY.Value = "Y" Then
                drV("TrspPers") = 1
            Else
                drV("TrspPers") = 0
            End If

            If cVeh.EXPLO.Value = "Y" Then
                drV("TrspExpl") = 1
            Else
                drV("TrspExpl") = 0
            End If

            DebugMsgBox("Verifier avec Bernard pour mettre et autre SELECT * FROM EvrorenPublic.CodeCSIO WHERE Groupe='POWER'; à la colonne MoteurDesc", MsgBoxStyle.OkOnly, Nothing)
            'V.2.12.0 Données et conditions à la source Z3201000 (7650)
            Select Case cVeh.POWER.ValueSans.Trim.ToUpper

                Case "1", "2", "4", "5", "6", "7", "8", "9"
                    drV("GasY") = 1
                    drV("GasN") = 0
                    drV("MoteurDesc") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='POWER' AND CODE='" & MySqlHelper.EscapeString(cVeh.POWER.ValueSans.Trim) & "';", " ")
                Case "3", "A"
                    drV("GasY") = 0
                    drV("GasN") = 1
                    drV("MoteurDesc") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='POWER' AND CODE='" & MySqlHelper.EscapeString(cVeh.POWER.ValueSans.Trim) & "';", " ")
                Case Else
                    drV("GasY") = 0
                    drV("GasN") = 1
                    drV("MoteurDesc") = " "
            End Select

            ' The ModifY and ModifN pair follows an exact "Y" in MODIN. ModifDesc is set only when
            ' VAMOD carries data.
            If cVeh.MODIN.Value = "Y" Then
                drV("ModifY") = 1
                drV("ModifN") = 0
            Else
                drV("ModifY") = 0
                drV("ModifN") = 1
            End If

            If cVeh.VAMOD.AvecData Then
                drV("ModifDesc") = cVeh.VAMOD.Value
            End If

            ' Plur is stored as the text "Y" or "N", not as 0 or 1 like the other flags.
            If cVeh.MULTI.Value = "Y" Then
                drV("Plur") = "Y"
            Else
                drV("Plur") = "N"
            End If

            ' AVCode comes from SAV46 with its ANTD description. A non-blank 9SAV ANTD replaces
            ' both the code and the description.
            drV("AVCode") = cVeh.SAV46.ValueSans.Trim
            drV("AVCodTx") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='ANTD' AND CODE='" & MySqlHelper.EscapeString(cVeh.SAV46.ValueSans.Trim) & "';", " ")

            If c9SAV IsNot Nothing Then
                If c9SAV.ANTD.ValueSans.Trim <> "" Then
                    drV("AVCode") = c9SAV.ANTD.ValueSans.Trim
                    drV("AVCodTx") = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='ANTD' AND CODE='" & MySqlHelper.EscapeString(c9SAV.ANTD.ValueSans.Trim) & "';", " ")
                End If
            End If

            'V.2.12.0 conditons à la source Z3113200 (6708)
            DebugMsgBox("Rechercher pour des systèmes antivol dans les autres faces", MsgBoxStyle.OkOnly, Nothing)

            'V.2.12.0 on rajoute ici, premièrement les information de la paage du véhicule elle meme

            For Each c5AOI As cDownload.ld_5AOI In trans.Get_5AOIs
                'V.2.12.0 on ecarte du même coup les 5AOI lié a un 6SAV (voiture)
                If c5AOI.SousEntete.RefGroupDesignator <> "6SAV" AndAlso NoVehicule = 1 Then
                    ' Only 5AOI records whose reference group is not 6SAV are handled here, and
                    ' only while the first vehicle is processed, so each appears once. RO and AI
                    ' entries are appended to the header's additional insureds under vehicle 1's
                    ' number. Any other code adds a remark line with its INTCD description.
                    Select Case c5AOI.INTCD.ValueSans.Trim.ToUpper
                        Case "RO", "AI"
                            ' AssAdditionnel may be DBNull, so it is set to an empty string before
                            ' text is appended.
                            If IsDBNull(RowCommande("AssAdditionnel")) Then RowCommande("AssAdditionnel") = ""
                            RowCommande("AssAdditionnel") += "Veh" & cVeh.VEHNO.Value & ": " & c5AOI.INAME.NomComplet.Trim & vbCrLf
                        Case Else
                            RowCommande("TextRmk") += mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='INTCD' AND CODE='" & MySqlHelper.EscapeString(c5AOI.INTCD.ValueSans.Trim) & "';", " ") & ": " & c5AOI.INAME.NomComplet.Trim & vbCrLf
                    End Select
                End If
            Next
            'V.0.0.3 traiter les autre créancier.   XML 8922
            Dim NoCreanciers As Integer = 0
            ' The vehicle's own 5AOI children are sorted by INTCD: RO and AI go to the additional
            ' insureds; AD, FC, LH, MG, MO and MS become creditors of type "C"; LR and AL become
            ' type "L"; anything else becomes a remark. NoCreanciers is shared by both types, so
            ' AD, LR, MG are numbered 1, 2 and 3.
            For Each c5AOI As cDownload.ld_5AOI In trans.Get_5AOIs_EnfantDe(cVeh)
                Select Case c5AOI.INTCD.ValueSans.Trim.ToUpper
                    Case "RO", "AI"
                        If IsDBNull(RowCommande("AssAdditionnel")) Then RowCommande("AssAdditionnel") = ""
                        RowCommande("AssAdditionnel") += "Veh" & cVeh.VEHNO.Value & ": " & c5AOI.INAME.NomComplet.Trim & vbCrLf
                    Case "AD", "FC", "LH", "MG", "MO", "MS"
                        NoCreanciers += 1
                        AjouterAutoCreancier(dts.Item(eAutoTable.AutoCreanciers), drV, c5AOI, trans, "C", NoCreanciers)
                    Case "LR", "AL"
                        NoCreanciers += 1
                        AjouterAutoCreancier(dts.Item(eAutoTable.AutoCreanciers), drV, c5AOI, trans, "L", NoCreanciers)
                    Case Else
                        RowCommande("TextRmk") += mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='INTCD' AND CODE='" & MySqlHelper.EscapeString(c5AOI.INTCD.ValueSans.Trim) & "';", " ") & ": " & c5AOI.INAME.NomComplet.Trim & vbCrLf
                End Select
            Next

            ' Every limit and premium column is reset to DBNull. The coverage loop relies on this
            ' to detect the first use of a column and start it at 0, and the total below relies on
            ' FAQP staying DBNull when no endorsement premium was added.
            drV("AL") = DBNull.Value
            drV("B1L") = DBNull.Value
            drV("B2L") = DBNull.Value
            drV("B3L") = DBNull.Value
            drV("B4L") = DBNull.Value
            drV("CapL") = DBNull.Value
            drV("PerL") = DBNull.Value
            drV("IHL") = DBNull.Value
            drV("AP") = DBNull.Value
            drV("B1P") = DBNull.Value
            drV("B2P") = DBNull.Value
            drV("B3P") = DBNull.Value
            drV("B4P") = DBNull.Value
            drV("CapP") = DBNull.Value
            drV("PerP") = DBNull.Value
            drV("IHP") = DBNull.Value
            drV("FAQP") = DBNull.Value

            ' fPremPeril holds the premium of the current coverage. fPremVehicule adds up the
            ' premiums of the main coverages, while endorsement premiums build up in FAQP. Prm is
            ' computed from both after the loop.
            Dim fPremPeril As Double = 0
            Dim fPremVehicule As Double = 0

            For Each cCouv As cDownload.ld_6SAC In trans.Get_6SACs_EnfantDe(cVeh)

                'V.3.22.0 tant qu'a mettre les dommages au véhicule dans les assurances additionnel,
                '        faudrait pas qu'il montre la moitier de la prime
                fPremPeril = 0
                ' When CPREM is missing and MHG01 equals one of the two listed header codes, FPREM
                ' is copied into CPREM so that the non-SYN path below reads a premium.
                If Not cCouv.CPREM.AvecData Then
                    'V.2.17.0 lorsque MHG01 <> "IBM519CPUFORDU00" remetter CPREM = FPREM
                    If trans.Get_1MHG.MHG01.ValueSans.Trim.ToUpper = "IBM514JEVCOQ" Then
                        cCouv.CPREM.CSIOValue = cCouv.FPREM.CSIOValue

                    ElseIf trans.Get_1MHG.MHG01.ValueSans.Trim.ToUpper = "IBM514JEVCOQC" Then
                        'V.3.22.0 ajout de MHG01 = "IBM514JEVCOQC"
                        cCouv.CPREM.CSIOValue = cCouv.FPREM.CSIOValue
                    End If
                End If

                'V.3.00.1 si un vehicule est absent du dernier echanged du cq, on va prendre la prime FPREM
                If Not cCouv.CPREM.AvecData AndAlso
                        trans.Get_1MHG.MHG01.ValueSans.Trim.ToUpper = "IBM519ECMU01" AndAlso
                        (cTrg.CBPUR.ValueSans.Trim.ToUpper = "PCH" Or
                        cTrg.CBPUR.ValueSans.Trim.ToUpper = "XLN") Then
                    ' A third header code gets the same FPREM fallback, but only when CBPUR is PCH
                    ' or XLN.
                    cCouv.CPREM.CSIOValue = cCouv.FPREM.CSIOValue
                End If


                'V.3.12.0 nouveau moyen d'aller chercher les Valeurs, si c'est SYNTHESIS, c'est au niveau du 5AOI, autrement cela est au niveau du 6SAC
                If cTrg.CBPUR.ValueSans.Trim.ToUpper = "SYN" Then
                    ' With CBPUR "SYN" the premium is FPREM, or 0 when FPREM is absent. Otherwise
                    ' it is CPREM(0), which may now hold the copied FPREM value.
                    If cCouv.FPREM.AvecData Then
                        fPremPeril = cCouv.FPREM.Value
                    End If
                Else
                    fPremPeril = cCouv.CPREM(0)
                End If

                ' In CQuote mode, DESC is replaced by the CodeCSIO AUCOV description cut to the
                ' field size, so the avenant and remark texts below use that wording.
                If CSIOMode = eCSIOMode.CQuote Then
                    'V.1.14.0 ajout du champ desc du 5AOI
                    Dim desc As String = mDeltek.G_DBConnection.GetDataScalar("SELECT Desc" & userOuvert.CodeLangueCourrante & " FROM EvrorenPublic.CodeCSIO WHERE Groupe='AUCOV' AND CODE='" & MySqlHelper.EscapeString(cCouv.AUCOV.ValueSans.Trim) & "';", " ")
                    If desc <> String.Empty Then cCouv.DESC.CSIOValue = Mid(desc, 1, cCouv.DESC.Size)
                End If

                ' Cases are tried in order and the first match wins. The ranges compare strings
                ' character by character, so "DISOC" falls in "DISAA" To "DISZZ", and the "Is >
                ' Z00" case only receives Z codes that no earlier case matched.
                Select Case cCouv.AUCOV.ValueSans.Trim.ToUpper

                    Case "TP", "TPPD", "TPBI", "TPDC", "TPL"
                        ' The limit and premium are assigned and not accumulated, while
                        ' fPremVehicule adds the premium each time.
                        drV("AL") = cCouv.LMT1(0)
                        drV("AP") = fPremPeril
                        fPremVehicule += fPremPeril

                    Case "PS"
                        ' The limit is assigned, while the premium builds up in CapP, which starts
                        ' at 0 when blank.
                        drV("CapL") = cCouv.LMT1(0)
                        If drV("CapP").ToString.IsNullOrEmpty Then drV("CapP") = 0
                        drV("CapP") += fPremPeril
                        fPremVehicule += fPremPeril

                    Case "MED", "MRB"
                        ' The limit goes to PerL and the premium builds up in FAQP.
                        drV("PerL") = cCouv.LMT1(0)
                        If drV("FAQP").ToString.IsNullOrEmpty Then drV("FAQP") = 0
                        drV("FAQP") += fPremPeril
                        fPremVehicule += fPremPeril

                    Case "WI"
                        drV("IHL") = cCouv.LMT1(0)
                        drV("IHP") = fPremPeril
                        fPremVehicule += fPremPeril

                    Case "AP"
                        ' Each of the four physical-damage coverages stores the larger of LMT1 and
                        ' DEAMT when both exist, else whichever exists. For example, LMT1 1000 and
                        ' DEAMT 500 give 1000, and a missing LMT1 with DEAMT 500 gives 500. The
                        ' premium goes to the matching B1P to B4P column.
                        If cCouv.LMT1.AvecData And cCouv.DEAMT.AvecData Then
                            If cCouv.LMT1(0) > cCouv.DEAMT(0) Then
                                drV("B1L") = cCouv.LMT1(0)
                            Else
                                drV("B1L") = cCouv.DEAMT(0)
                            End If
                        ElseIf cCouv.DEAMT.AvecData Then
                            drV("B1L") = cCouv.DEAMT(0)
                        ElseIf cCouv.LMT1.AvecData Then
                            drV("B1L") = cCouv.LMT1(0)
                        Else
                            DebugMsgBox("Veerifier les vielles face pour le AP == B1L", MsgBoxStyle.OkOnly, Nothing)
                        End If
                        drV("B1P") = fPremPeril
                        fPremVehicule += fPremPeril

                    Case "COL"
                        If cCouv.LMT1.AvecData And cCouv.DEAMT.AvecData Then
                            If cCouv.LMT1(0) > cCouv.DEAMT(0) Then
                                drV("B2L") = cCouv.LMT1(0)
                            Else
                                drV("B2L") = cCouv.DEAMT(0)
                            End If
                        ElseIf cCouv.DEAMT.AvecData Then
                            drV("B2L") = cCouv.DEAMT(0)
                        ElseIf cCouv.LMT1.AvecData Then
                            drV("B2L") = cCouv.LMT1(0)
                        Else
                            DebugMsgBox("Veerifier les vielles face pour le COL == B2L", MsgBoxStyle.OkOnly, Nothing)
                        End If

                        drV("B2P") = fPremPeril
                        fPremVehicule += fPremPeril

                    Case "CMP"
                        If cCouv.LMT1.AvecData And cCouv.DEAMT.AvecData Then
                            If cCouv.LMT1(0) > cCouv.DEAMT(0) Then
                                drV("B3L") = cCouv.LMT1(0)
                            Else
                                drV("B3L") = cCouv.DEAMT(0)
                            End If
                        ElseIf cCouv.DEAMT.AvecData Then
                            drV("B3L") = cCouv.DEAMT(0)
                        ElseIf cCouv.LMT1.AvecData Then
                            drV("B3L") = cCouv.LMT1(0)
                        Else
                            DebugMsgBox("Veerifier les vielles face pour le CMP == B3L", MsgBoxStyle.OkOnly, Nothing)
                        End If

                        drV("B3P") = fPremPeril
                        fPremVehicule += fPremPeril

                    Case "SP"
                        If cCouv.LMT1.AvecData And cCouv.DEAMT.AvecData Then
                            If cCouv.LMT1(0) > cCouv.DEAMT(0) Then
                                drV("B4L") = cCouv.LMT1(0)
                            Else
                                drV("B4L") = cCouv.DEAMT(0)
                            End If
                        ElseIf cCouv.DEAMT.AvecData Then
                            drV("B4L") = cCouv.DEAMT(0)
                        ElseIf cCouv.LMT1.AvecData Then
                            drV("B4L") = cCouv.LMT1(0)
                        Else
                            DebugMsgBox("Veerifier les vielles face pour le SP == B4L", MsgBoxStyle.OkOnly, Nothing)
                        End If

                        drV("B4P") = fPremPeril
                        fPremVehicule += fPremPeril

                    Case "2", "3", "4A", "4B", "5A", "5C", "5D", "6A", "8A", "9", "13C", "16", "17", "19", "20", "20A", "21A", "21B", "23", "23A", "23B", "24", "25", "25A", "26", "37A", "37B"

                        ' These numbered endorsements each add an AutoAvenants row with their
                        ' premium. The premium builds up in FAQP and not in fPremVehicule.
                        AjouterAutoVehAvenant(dts.Item(eAutoTable.AutoAvenants), drV, cCouv, fPremPeril, userOuvert)

                        If drV("FAQP").ToString.IsNullOrEmpty Then drV("FAQP") = 0
                        drV("FAQP") += fPremPeril

                    Case "8", "27", "28", "29", "30", "31", "32", "33", "34", "34A", "34B", "27A"

                        ' For 34, 34A and 34B, the limit fills CapL only when CapL is null or 0.
                        ' The premium goes to CapP and the vehicle total, then fPremPeril is set
                        ' to 0, so FAQP and any avenant row below receive no premium for these
                        ' codes.
                        If cCouv.AUCOV.ValueSans.Trim = "34" Or cCouv.AUCOV.ValueSans.Trim.ToUpper = "34A" Or cCouv.AUCOV.ValueSans.Trim.ToUpper = "34B" Then
                            If drV("CapL").Equals(DBNull.Value) Then
                                drV("CapL") = cCouv.LMT1(0)
                            ElseIf drV("CapL") = 0 Then
                                drV("CapL") = cCouv.LMT1(0)
                            End If
                            If drV("CapP").Equals(DBNull.Value) Then drV("CapP") = 0
                            drV("CapP") = drV("CapP") + fPremPeril
                            fPremVehicule += fPremPeril
                            fPremPeril = 0
                        End If
                        If drV("FAQP").Equals(DBNull.Value) Then drV("FAQP") = 0
                        drV("FAQP") += fPremPeril

                        ' Not applies only to the first comparison, so an avenant row is added for
                        ' every code of this group except exactly "34". For example, "34" gives no
                        ' row, while "34B" gives a row with premium 0.
                        If Not cCouv.AUCOV.ValueSans.Trim = "34" Or cCouv.AUCOV.ValueSans.Trim.ToUpper = "34A" Then
                            Dim dr As DataRow = AjouterAutoVehAvenant(dts.Item(eAutoTable.AutoAvenants), drV, cCouv, fPremPeril, userOuvert)

                            ' FAQL is "limit / description" when LMT1 carries data, else the
                            ' description alone. For example, 1000 and "X" give "1000 / X".
                            dr("FAQL") = IIf(cCouv.LMT1.AvecData, cCouv.LMT1(0) & " / ", "") & cCouv.DESC.ValueSans.Trim
                        End If

                    Case "35", "40", "43", "43A", "43B", "43C", "43D", "43E", "44", "41", "0701", "0801", "45", "33F", "39"

                        ' These endorsements add an avenant row whose FAQL is the description, and
                        ' their premium goes to FAQP.
                        Dim Avenant As DataRow = AjouterAutoVehAvenant(dts.Item(eAutoTable.AutoAvenants), drV, cCouv, fPremPeril, userOuvert)

                        Avenant("FAQL") = cCouv.DESC.ValueSans.Trim
                        If drV("FAQP").Equals(DBNull.Value) Then drV("FAQP") = 0
                        drV("FAQP") += fPremPeril

                    Case "PAK01" To "PAK99", "FLEXE", "PLU", "AGE", "REN", "AGR", "OCC"

                        ' For PAK codes, FAQL is "limit - description". For the other listed codes
                        ' it is the limit alone. Every code in this case has at least three
                        ' characters, so Substring(0, 3) can be read.
                        Dim Avenant As DataRow = AjouterAutoVehAvenant(dts.Item(eAutoTable.AutoAvenants), drV, cCouv, fPremPeril, userOuvert)

                        'DispParil, DispColl
                        If cCouv.AUCOV.ValueSans.Trim.Substring(0, 3).ToUpper = "PAK" Then
                            Avenant("FAQL") = cCouv.LMT1(0) & " - " & cCouv.DESC.ValueSans.Trim
                        Else
                            Avenant("FAQL") = cCouv.LMT1(0)
                        End If

                        If drV("FAQP").Equals(DBNull.Value) Then drV("FAQP") = 0
                        drV("FAQP") += fPremPeril

                    Case "DISAA" To "DISZZ"
                        'V.0.0.2   XML Enfants d'un véhicule.        'autrefois Description Rabais/Majteur dans RowCommande("TextRmk")
                        Dim dr As DataRow = AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, True, cCouv, userOuvert)
                        If cCouv.AUCOV.ValueSans.Trim.ToUpper = "DISOC" Or cCouv.AUCOV.ValueSans.Trim.ToUpper = "DISMC" Or cCouv.AUCOV.ValueSans.Trim.ToUpper = "DISNC" Then
                            If cCouv.DESC.ValueSans.Trim <> "" Then
                                dr("RMType") = cCouv.DESC.ValueSans.Trim
                            End If
                        End If
                    Case "SURAA" To "SURZZ"
                        'V.0.0.2   XML Enfants d'un véhicule.        'autrefois Description Rabais/Majteur dans RowCommande("TextRmk")
                        AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, False, cCouv, userOuvert)
                    Case "ZACCA" To "ZACCZ"

                        ' The ZACC range puts its premium in CapP and the vehicle total, then sets
                        ' fPremPeril to 0. The avenant row, the FAQP addition and the second total
                        ' addition therefore all receive 0.
                        drV("CapL") = cCouv.LMT1(0)
                        If drV("CapP").Equals(DBNull.Value) Then drV("CapP") = 0
                        drV("CapP") = drV("CapP") + fPremPeril
                        fPremVehicule += fPremPeril
                        fPremPeril = 0
                        AjouterAutoVehAvenant(dts.Item(eAutoTable.AutoAvenants), drV, cCouv, fPremPeril, userOuvert)
                        If drV("FAQP").Equals(DBNull.Value) Then drV("FAQP") = 0
                        drV("FAQP") += fPremPeril

                        fPremVehicule += fPremPeril

                    Case "ZPSQ8", "ZPSQ9"
                        Dim dr As DataRow = AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, True, cCouv, userOuvert)
                        ' RMType is the code from its fourth character followed by the
                        ' description. For example, "ZPSQ8" gives "Q8 - description".
                        dr("RMType") = Mid(cCouv.AUCOV.ValueSans.Trim, 4) & " - " & cCouv.DESC.ValueSans.Trim

                    Case "ZC22"
                        ' ZC22 forces AffOcc to 1 and DisY/DisN to 0/1, overriding the values set
                        ' earlier from PLEBU and DisTrv, and also adds a row with the flag True.
                        drV("AffOcc") = 1
                        drV("DisY") = 0
                        drV("DisN") = 1
                        AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, True, cCouv, userOuvert)

                    Case "Z2" To "Z29Z", "ZANTI", "ZAG" To "ZAZ", "ZBO" To "ZBZ", "ZBON6", "ZCON6", "ZPBON", "ZPCON", "ZMOTO", "ZP2V", "ZPCBI", "ZCBI6", "ZPMAX", "ZMAX6", "ZPREC", "ZREC6",
                            "ZPSC0" To "ZPSC9", "ZR000" To "ZRZZZ", "ZUNI" To "ZUNI9", "ZV01" To "ZVZZ", "ZCAA", "ZC27", "ZC63", "ZC63", "ZCULT", "ZDRDO", "ZDRDY", "ZETU", "ZFEM", "ZFLEX", "ZFLXV",
                            "ZHVER", "ZI90" To "ZI99", "ZLIAI", "ZMC1", "ZMER", "ZMULT", "ZNEWV", "ZNV1", "ZPER", "ZPRO", "ZPROP", "ZPRV", "ZPSC3", "ZS01"
                        'V.0.0.2   XML Enfants d'un véhicule.                                    'autrefois dans RowCommande("TextRmk")
                        AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, True, cCouv, userOuvert)
                    Case "ZM000" To "ZMZZZ", "ZHQC", "ZSUR0" To "ZSURZ"
                        'V.0.0.2   XML Enfants d'un véhicule.        'autrefois Description Rabais/Majteur dans RowCommande("TextRmk")
                        AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, False, cCouv, userOuvert)

                    Case "TPOAA" To "TPOZZ"
                        ' The TPO range adds its premium to the header's OAP and to OPrm, not to
                        ' the vehicle, so it reaches the balance check through OPrm.
                        If RowCommande("OAP").ToString.IsNullOrEmpty Then RowCommande("OAP") = 0
                        RowCommande("OAP") += fPremPeril
                        If RowCommande("OPrm").ToString.IsNullOrEmpty Then RowCommande("OPrm") = 0
                        RowCommande("OPrm") += fPremPeril

                    Case "AB", "ABOD"
                        ' AB and ABOD add their premium to the header's OIHP and to OPrm.
                        If RowCommande("OIHP").ToString.IsNullOrEmpty Then RowCommande("OIHP") = 0
                        RowCommande("OIHP") += fPremPeril
                        If RowCommande("OPrm").ToString.IsNullOrEmpty Then RowCommande("OPrm") = 0
                        RowCommande("OPrm") += fPremPeril

                    Case "APOD"
                        ' APOD adds to OB1P and clears OB2P, while COLOD does the reverse. When
                        ' both appear, the one processed last decides which column stays filled.
                        ' For example, APOD then COLOD leaves OB1P as DBNull and OB2P holding the
                        ' COLOD premium.
                        If RowCommande("OB1P").ToString.IsNullOrEmpty Then RowCommande("OB1P") = 0
                        RowCommande("OB1P") += fPremPeril
                        RowCommande("OB2P") = DBNull.Value
                        If RowCommande("OPrm").ToString.IsNullOrEmpty Then RowCommande("OPrm") = 0
                        RowCommande("OPrm") += fPremPeril

                    Case "COLOD"
                        RowCommande("OB1P") = DBNull.Value
                        If RowCommande("OB2P").ToString.IsNullOrEmpty Then RowCommande("OB2P") = 0
                        RowCommande("OB2P") += fPremPeril
                        If RowCommande("OPrm").ToString.IsNullOrEmpty Then RowCommande("OPrm") = 0
                        RowCommande("OPrm") += fPremPeril

                    Case Is > "Z00"
                        'V.2.12.0 Données et conditions à la source Z3214000 (7960), si l'info est là on la prend sinon,
                        'autorement on la met en remarque
                        If fPremPeril = 0 Then
                            ' Without a premium, the sign of RATE(0) picks the flag: 0 or more
                            ' gives True, a negative value gives False. With a premium, an avenant
                            ' row is added, the premium goes to FAQP, and FAQ gets the code
                            ' without its first character, so "ZX12" gives "X12".
                            If cCouv.RATE(0) >= 0 Then
                                AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, True, cCouv, userOuvert)
                            Else
                                AjouterAutoVehRabMaj(dts.Item(eAutoTable.AutoRabMaj), drV, False, cCouv, userOuvert)
                            End If
                        Else
                            Dim Avenant As DataRow = AjouterAutoVehAvenant(dts.Item(eAutoTable.AutoAvenants), drV, cCouv, fPremPeril, userOuvert)

                            If drV("FAQP").ToString.IsNullOrEmpty Then drV("FAQP") = 0
                            drV("FAQP") += fPremPeril
                            Avenant("FAQ") = Mid(cCouv.AUCOV.ValueSans.Trim, 2) 'V.2.12.0 correction
                        End If


                    Case Else
                        ' An unknown coverage is reported and written to the header remarks as its
                        ' code and description. Its premium does not reach any column.
                        MsgBoxDownload(AutomatDL, "Couverture non prise en charge: " & cCouv.AUCOV.ValueSans, MsgBoxStyle.OkOnly, Nothing)
                        RowCommande("TextRmk") += "Couverture: " & cCouv.AUCOV.ValueSans.Trim & " - " & cCouv.DESC.ValueSans.Trim & vbCrLf
                End Select
            Next

            'V.2.12.0 mettre a jour la prime total du véhicule
            If IsNumeric(drV("FAQP")) Then
                drV("Prm") = fPremVehicule + drV("FAQP")
            Else
                drV("Prm") = fPremVehicule
            End If

            DebugMsgBox("Finir l'attibution des conducteurs au véhicules", MsgBoxStyle.OkOnly, Nothing)

            'V.2.14.0 vérfier si le véhicule est une co-voiturage
            drV("CoVoitN") = 1

            'On a enlevé le truc qui vérifiait si le véhicule Voit1, voit 2 ou voit3 est à 100% (avec la nouvelle manière d'affecter les conducteurs)
            'V.2.14.0 vérifier si le véhicule est une voiture utilitaire
            drV("VUtLivreN") = 1

            ' The vehicle row is added after its coverages, creditors and totals are set.
            dts.Item(eAutoTable.AutoVehicules).Rows.Add(drV)
        Next

        'ajouter a la table conducteur l'inforamtion du vehicule du conducteur
        AttribVehCond(dts.Item(eAutoTable.AutoVehicules), dts.Item(eAutoTable.AutoConducteurs))

        ' The two running counters hold the number of vehicles and drivers processed.
        RowCommande("NbreAuto") = NoVehicule
        RowCommande("NbreCond") = NoConducteur

        'S'assurer que tout est attribué à un vehicule et a des bour de conduites validé
        Dim OPrm As Object = RowCommande("OPrm")
        ' The filter "1=1" keeps every vehicle row. Compute returns DBNull when there is nothing
        ' to add, which the next lines turn into 0.
        Dim sumPrm As Object = dts.Item(eAutoTable.AutoVehicules).Compute(" SUM(FAQP) + SUM(Prm)", "1=1")
        If OPrm.ToString.IsNullOrEmpty Then OPrm = 0
        If sumPrm.ToString.IsNullOrEmpty Then sumPrm = 0
        ' The check only reports, and only in CQuote mode. No value is changed. For example,
        ' TotPrm 1000 with OPrm 50 and a vehicle sum of 900 reports a gap of 50.
        If RowCommande("TotPrm") <> CDbl(OPrm) + CDbl(sumPrm) Then
            If CSIOMode = eCSIOMode.CQuote Then
                MsgBoxDownload(AutomatDL, "Vérifier le montant de la prime total comparativement au prime ventilé, ca il y a un débalancement de " & RowCommande("TotPrm") - (CDbl(OPrm) + CDbl(sumPrm)) & "$", MsgBoxStyle.OkOnly, Nothing)
            End If
        End If

        ' The header is added only now, after its counts, remarks and premium columns are final.
        dts.Item(eAutoTable.AutoProp).Rows.Add(RowCommande)

        'Ajout des sinistres associé a des vehicules, conducteurs et proprietes
        AddSinistresAuto(dts, dtPolice, InfoCie, trans, dtClient, CSIOMode)

        'réatribuer les numéro de conducteurs dans le véhicule, car les donnéesd'entré sont souvent désordonnées
        ReattribNoCondDansVeh(dts.Item(eAutoTable.AutoVehicules), dts.Item(eAutoTable.AutoConducteurs))

        'On sauvegarde les données telles que sa fasse de sens pour le cadre de ce travail de session
        For Each dt As cEvrorenDataTable In dts
            ' Only non-empty tables are written, in eAutoTable order.
            If dt.Rows.Count > 0 Then mDeltek.G_DBConnection.UpdateDataTableWithCommand(dt, True)
        Next

        ' When FaceEmail returns True, the AutoProp table is written a second time, so changes
        ' made to the header row after the first save also reach the database.
        If FaceEmail(RowCommande, trans, e_TypeFace.Auto) Then
            mDeltek.G_DBConnection.UpdateDataTableWithCommand(dts.Item(eAutoTable.AutoProp), True)
        End If

        ' No result other than True is returned.
        Return True

    End Function

#End Region

End Module
End Namespace
