' Brings the database schema and stored routines up to date at startup, then applies any scheduled
' client address changes that are due. ChangementBDAll reads the last finished release from
' Licences and runs every version step above it in ascending order, handing each one the shared
' dictioRoutine. It then rewrites routine definers, passes the collected routines to
' GenerateRoutineDictio, clears the dictionary and processes due address changes. UpdateSMS runs
' the SMS step alone through the same collect, generate and clear cycle. The private helpers are
' one-off migrations: yearly tax rows, DateCondam/CodeCondam backfill, CarteRose defaults, email
' splitting, report labels, Sinistres backfill SQL, amount functions, table engines and
' Cautionnement columns.
Imports mEvroren
Public Module ChangementBD
    ''' <summary>
    ''' Routine definitions collected during one run, keyed by routine name. It lives at module
    ''' level so every version step and helper fills the same instance. Because it outlives a call,
    ''' it must be cleared after GenerateRoutineDictio. Otherwise the next call would regenerate old
    ''' entries, and the Add calls in ChangementStoredProc_Acompte would throw on keys that are
    ''' already present.
    ''' </summary>
    Dim dictioRoutine As New Dictionary(Of String, Routine)
    ''' <summary>
    ''' Entry point for the full upgrade. The order is fixed: version steps, then the SMS step, then
    ''' the definer fix, then routine generation, then address changes. Address changes run last, so
    ''' they see the schema the steps produced.
    ''' </summary>
    Sub ChangementBDAll()
        If g_Settings("CurrentIP").ToUpper().Contains("127.0.0.1;PORT=") Then
            Return
        End If
        ' 1.09 is passed as the fallback argument. Any value below 1.1, including that fallback,
        ' lets every step from Changement_1_10 onward run.
        Dim release As Decimal = G_DBConnection.GetDataScalar("SELECT FinishedUpdateFor FROM Licences LIMIT 1;", 1.09)

        ' Each test is a separate If rather than an ElseIf, so every step above the stored release
        ' runs, lowest first. For example, a stored release of 1.15 skips 1_10 through 1_15 and
        ' runs 1_16, 1_17, 1_18 and 1_19, in that order. A release of 1.19 or higher skips them
        ' all. This method never writes FinishedUpdateFor.
        If release < 1.1 Then
            Changement_1_10.Changement(dictioRoutine)
        End If
        If release < 1.11 Then
            Changement_1_11.Changement(dictioRoutine)
        End If
        If release < 1.12 Then
            Changement_1_12.Changement(dictioRoutine)
        End If
        If release < 1.13 Then
            Changement_1_13.Changement(dictioRoutine)
        End If
        If release < 1.14 Then
            Changement_1_14.Changement(dictioRoutine)
        End If
        If release < 1.15 Then
            Changement_1_15.Changement(dictioRoutine)
        End If
        If release < 1.16 Then
            Changement_1_16.Changement(dictioRoutine)
        End If
        If release < 1.17 Then
            Changement_1_17.Changement(dictioRoutine)
        End If
        If release < 1.18 Then
            Changement_1_18.Changement(dictioRoutine)
        End If
        If release < 1.19 Then
            Changement_1_19.Changement(dictioRoutine)
        End If

        ' The release check does not apply here. The SMS step runs on every full upgrade whenever
        ' the licence has SMS access, and adds its routines to the same dictionary as the version
        ' steps.
        If g_Licence.HasAccessToSMS Then
            ChangementSMS.Changement(dictioRoutine)
        End If

        ' The definer rewrite touches routines that already exist in the database. The routines
        ' collected in dictioRoutine are generated only after it.
        VerifyDefiner()
        G_DBConnection.GenerateRoutineDictio(dictioRoutine)
        ' Clearing here leaves the shared dictionary empty for UpdateSMS or for a later full run.
        dictioRoutine.Clear()
        CheckForAdressChange()
    End Sub
    ''' <summary>
    ''' Runs only the SMS step. There is no release check, no licence check, no definer fix and no
    ''' address processing. It relies on dictioRoutine being empty on entry, which holds when any
    ''' earlier run reached its Clear.
    ''' </summary>
    Public Sub UpdateSMS()
        ChangementSMS.Changement(dictioRoutine)


        G_DBConnection.GenerateRoutineDictio(dictioRoutine)
        dictioRoutine.Clear()
    End Sub

    Private Sub VerifyDefiner()
        ' An empty ConnectionName skips the fix. Otherwise every routine of the current database
        ' gets the definer GenerateRoutineDictio gives (that name at host %), and rows that already match
        ' are left alone.
        Dim USER_MYSQL_DOMAINE As String = G_DBConnection.GetDataScalar("SELECT ConnectionName FROM Licences LIMIT 1;", "").ToString()
        If Not USER_MYSQL_DOMAINE.IsNullOrEmpty() Then
            ' {0} is used twice, in both the SET and the WHERE. That is why already-matching rows
            ' are excluded and the statement changes nothing on a rerun.
            Dim QryUpDefine As String = "UPDATE `mysql`.`proc` p SET DEFINER = '{0}@%' WHERE DEFINER <> '{0}@%' AND db = '{1}';"
            G_DBConnection.ExecuteNonQueryDistant(String.Format(QryUpDefine, USER_MYSQL_DOMAINE, g_Settings("CurrentDBName")))
        End If

    End Sub


    ''' <summary>
    ''' Picks every row with Statut 'ToChange' whose DateChangement is on or before the date-time
    ''' returned by G_DBConnection.GetCurrentDateTime, not the local clock. For example, a row dated
    ''' yesterday is applied now, and a row dated tomorrow waits for a later run. Applied rows are
    ''' set to 'Applied', so they are never picked twice.
    ''' </summary>
    Private Sub CheckForAdressChange()
        Dim sSQL As String = "SELECT * FROM ClientChangementAdresseFuture WHERE Statut = 'ToChange' AND DateChangement <= '{0}'"
        Dim tableRowsAdress As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(sSQL, G_DBConnection.GetCurrentDateTime().ToMysqlDateString()), False)

        For Each RowParameter As DataRow In tableRowsAdress.Rows
            updateClientAddress(RowParameter)
        Next
    End Sub

    ''' <summary>
    ''' The steps must stay in this order: build the client list, back up the current addresses,
    ''' overwrite them, then mark the change row. Running the backup after the update would store
    ''' the new address as the old one.
    ''' </summary>
    Private Sub updateClientAddress(ByRef rowAdress As DataRow)
        ' The modifying employer is the first 'TacheAutomatique' employer. The fallback argument 1
        ' is passed for when none is found.
        Dim FKEmployerModif As Integer = G_DBConnection.GetDataScalar("SELECT PKEmployer FROM Employers WHERE TypeEmployer = 'TacheAutomatique' LIMIT 1", 1)
        ' The first half returns the target client. The second half adds the clients on the same
        ' FKFicheClient that have SameAsPrinc set, but only when the target has FKRelIndividu = 1.
        ' GROUP_CONCAT skips the NULL that the LEFT JOIN yields when nothing matches. Example:
        ' client 42 with FKRelIndividu 1 on a fiche holding 43 (SameAsPrinc) and 44 (not) gives
        ' "42,43". If 42 itself has SameAsPrinc, the list is "42,42,43", which IN treats the same
        ' way.
        Dim SSQL As String = "SELECT GROUP_CONCAT(PKClient)
FROM (SELECT C.PKClient
FROM Clients AS C
WHERE C.PKClient = {0}
UNION ALL
SELECT CO.PKClient
FROM Clients AS C
LEFT JOIN Clients AS CO
  ON CO.FKFicheClient = C.FKFicheClient
  AND CO.SameAsPrinc
  AND C.FKRelIndividu = 1
WHERE C.PKClient = {0}) AS C"

        ' INSERT ... SELECT copies the current address columns of every listed client into
        ' ClientOldAdress. Each copied row is tagged with the change row's key, so the backup
        ' links back to the change that replaced it.
        Dim QryBackUp As String = "INSERT INTO ClientOldAdress (FKClientChangementAdresseFuture, FKClient, Rue, App, Ville, Province, CodePostal)"
        Dim QryUpdateOldAdress As String = "(SELECT {0} AS FKClientChangementAdresseFuture, PKClient, Rue, App, Ville, Province, CodePostal FROM Clients WHERE PKClient IN ({1}));"
        Dim LstIDClient As String = G_DBConnection.GetDataScalar(String.Format(SSQL, rowAdress("FKClient")))
        G_DBConnection.ExecuteNonQueryDistant(String.Format(QryBackUp & QryUpdateOldAdress, rowAdress("PKClientChangementAdresseFuture"), LstIDClient))

        ' ToString turns a DBNull column from the change row into an empty string, so a missing
        ' App, for example, blanks that field on every client.
        Dim dictio As New Dictionary(Of String, String)
        dictio.Add("Rue", rowAdress("Rue").ToString())
        dictio.Add("App", rowAdress("App").ToString())
        dictio.Add("Ville", rowAdress("Ville").ToString())
        dictio.Add("Province", rowAdress("Province").ToString())
        dictio.Add("CodePostal", rowAdress("CodePostal").ToString())
        ' The same new address is written to every client in the list, including the co-clients
        ' found above.
        G_DBConnection.Update("Clients", dictio, String.Format("PKClient IN ({0})", LstIDClient), False)

        ' The placeholders are numbered out of order: {0} is the change row key and {1} is the
        ' employer, matching the argument order below.
        Dim SSQLUpdate As String = "UPDATE ClientChangementAdresseFuture SET Statut = 'Applied', FKEmployerModif = {1} WHERE PKClientChangementAdresseFuture = {0}"
        G_DBConnection.ExecuteNonQueryDistant(String.Format(SSQLUpdate, rowAdress("PKClientChangementAdresseFuture"), FKEmployerModif))
    End Sub


    ''' <summary>
    ''' Unlike dictioRoutine.Add, this replaces an existing entry instead of throwing, so the last
    ''' definition given for a name wins.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As Routine)
        If dictioRoutine.ContainsKey(KeyItem) Then
            dictioRoutine(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub


    ''' <summary>
    ''' Seeds one GLInfoImpot row per year. It does nothing unless the licence has accounting
    ''' access. A missing year gets a full row with FKEmployerCreer "1". An existing row changes
    ''' only in its three contribution maxima, and only when RRQContribMax is NULL or negative.
    ''' Other columns of an existing row are never changed.
    ''' </summary>
    Sub AddInfoImpot(Year As Integer, AEMax As Decimal, AEContribMax As Decimal, RQAPMax As Decimal, RQAPContribMax As Decimal, RQAPEmployeurs As Decimal, RRQMax As Decimal, RRQContribMax As Decimal, ImpotFedMin As Decimal, ImpotProvMin As Decimal)
        If Not g_Licence.HasAccesToComptabilite Then Return

        ' COUNT(*) is 0 when the year has no row, and 0 is also the fallback argument, so either
        ' case leads to the full insert.
        If G_DBConnection.GetDataScalar(String.Format("SELECT COUNT(*) FROM GLInfoImpot WHERE Annee = {0};", Year), 0) = 0 Then
            Dim dictio As New Dictionary(Of String, String)
            dictio.Add("Annee", Year)
            dictio.Add("AEMax", AEMax)
            dictio.Add("AEContribMax", AEContribMax)
            dictio.Add("RQAPMax", RQAPMax)
            dictio.Add("RQAPContribMax", RQAPContribMax)
            dictio.Add("RRQMax", RRQMax)
            dictio.Add("RRQContribMax", RRQContribMax)
            dictio.Add("ImpotFedMin", ImpotFedMin)
            dictio.Add("ImpotProvMin", ImpotProvMin)
            dictio.Add("FKEmployerCreer", "1")
            dictio.Add("RQAPEmployeurMax", RQAPEmployeurs)
            G_DBConnection.Insert("GLInfoImpot", dictio)
        ElseIf G_DBConnection.GetDataScalar(String.Format("SELECT IFNULL(RRQContribMax,-1) FROM GLInfoImpot WHERE Annee = {0};", Year), -1) < 0 Then
            Dim dictio As New Dictionary(Of String, String)
            dictio.Add("RRQContribMax", RRQContribMax)
            dictio.Add("AEContribMax", AEContribMax)
            dictio.Add("RQAPContribMax", RQAPContribMax)
            G_DBConnection.Update("GLInfoImpot", dictio, String.Format("Annee = {0}", Year), False)
        End If
    End Sub

    ''' <summary>
    ''' Finds drivers whose CodeCondam1 is NULL but who have at least one matching
    ''' AutoConducteurCondamnation row, joined on NoCond, FKFicheClient, NoPolice and DlSequence.
    ''' Their dates and codes arrive as comma-joined lists and are copied into the numbered
    ''' DateCondam/CodeCondam slots. Drivers whose CodeCondam1 is already set are never touched.
    ''' </summary>
    Private Sub FillMissingCondemnationInConducteur()
        Dim tableConducteur As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT AC.PKAutoConducteur, AC.FKFicheClient, AC.NoPolice, AC.DateCondam1, AC.CodeCondam1, AC.DlSequence, GROUP_CONCAT(ACC.DateCondam) AS LstDate, GROUP_CONCAT(ACC.`Code`) AS LstCode FROM `AutoConducteurs` AS AC LEFT JOIN `AutoConducteurCondamnation` AS ACC ON AC.NoCond = ACC.NoCond AND AC.FKFicheClient = ACC.FKFicheClient AND AC.NoPolice = ACC.NoPolice AND AC.DlSequence = ACC.DlSequence WHERE AC.CodeCondam1 IS NULL AND ACC.PkAcc IS NOT NULL GROUP BY AC.FKFicheClient, AC.NoPolice, AC.DlSequence, AC.NoCond;", False)
        Dim tempLstCode As String()
        Dim tempLstDate As String()
        Dim CountParam As Int16
        For Each RowParameter As DataRow In tableConducteur.Rows
            ' If every date in a group is NULL, LstDate is NULL and ToString gives "". Split then
            ' returns one empty element, so slot 1 receives an empty date.
            tempLstDate = RowParameter("LstDate").ToString().Split(","c)
            tempLstCode = RowParameter("LstCode").ToString().Split(","c)
            ' All three branches set CountParam to the length of the shorter list minus one. The
            ' lists can differ in length because GROUP_CONCAT skips NULL values. For example, 3
            ' dates and 2 codes give CountParam 1, which fills slots 1 and 2.
            If tempLstDate.Count() < tempLstCode.Count() Then
                CountParam = tempLstDate.Count() - 1
            ElseIf tempLstDate.Count() > tempLstCode.Count() Then
                CountParam = tempLstCode.Count() - 1
            Else
                CountParam = tempLstCode.Count() - 1
            End If
            ' Caps the last index at 3, so at most four slots are filled. For example, six codes
            ' still fill only DateCondam1 to DateCondam4 and CodeCondam1 to CodeCondam4.
            If CountParam >= 4 Then
                CountParam = 3
            End If

            For I As Integer = 0 To CountParam Step 1
                Dim dictio As New Dictionary(Of String, String)
                dictio.Add("DateCondam" & (I + 1).ToString(), tempLstDate(I))
                dictio.Add("CodeCondam" & (I + 1).ToString(), tempLstCode(I))
                ' One update is issued per slot, each setting only that slot's date and code.
                ' PadRight only appends spaces after the key, and SQL ignores them.
                G_DBConnection.Update("AutoConducteurs", dictio, "PKAutoConducteur = " & RowParameter("PKAutoConducteur").ToString().PadRight(5), False)
            Next

        Next

    End Sub

    ''' <summary>
    ''' When CarteRoseSize is empty, one batch inserts the size row, truncates CarteRoseModel and
    ''' inserts the default layout rows. The truncate clears any rows already holding the fixed keys
    ''' the insert reuses. When only CarteRoseModel is empty, the second block inserts the same
    ''' layout without touching CarteRoseSize.
    ''' </summary>
    Private Sub addCarteRoseModel()
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM CarteRoseSize") = 0 Then
            Dim Qry1 As String = "insert  into `CarteRoseSize`(`PKCarteRoseSize`,`NbrCarteRose`,`DescFR`,`DescEN`,`Code`,`SizeHeight`,`SizeWidth`,`TopBorder`,`LeftBorder`,`RightBorder`) values (1,5,'Evroren','Evroren',NULL,'2.16','8.50','0.00','0.00','0.00');"

            Dim QryUpdate As String = "TRUNCATE CarteRoseModel;"

            Dim qry2 As String = "insert  into `CarteRoseModel`(`PkCarteRoseModel`,`Model`,`FKModelType`,`FKSuccursale`,`NomChamp`,`Left`,`Top`,`Height`,`Width`,`FontBold`,`FontItalic`,`FontSize`,`FontName`,`FontColor`,`TextAlign`) values (1,1,1,1,'NomCie',26,26,11,269,0,0,'10.00','Arial','255,0,0,0',1),(2,1,1,1,'AddresseCie',26,35,11,269,0,0,'7.00','Arial','255,0,0,0',1),(3,1,1,1,'NomAssure1',26,54,11,269,0,0,'9.00','Arial','255,0,0,0',1),(4,1,1,1,'NomAssure2',26,68,11,269,0,0,'9.00','Arial','255,0,0,0',1),(5,1,1,1,'RueApp',26,82,11,269,0,0,'9.00','Arial','255,0,0,0',1),(6,1,1,1,'VilProvCP',26,96,11,269,0,0,'9.00','Arial','255,0,0,0',1),(11,1,1,1,'NoPolice',26,125,11,136,0,0,'9.00','Arial','255,0,0,0',1),(12,1,1,1,'DateDebut',166,125,11,62,0,0,'9.00','Arial','255,0,0,0',1),(13,1,1,1,'DateFin',232,125,11,62,0,0,'9.00','Arial','255,0,0,0',1),(14,1,1,1,'SuccursaleDisplay',320,125,11,269,0,0,'9.00','Arial','255,0,0,0',1),(15,1,1,1,'AutoAnnee1',320,54,11,25,0,0,'9.00','Arial','255,0,0,0',1),(16,1,1,1,'AutoMarque1',345,54,11,90,0,0,'9.00','Arial','255,0,0,0',1),(17,1,1,1,'AutoSerie1',436,54,11,90,0,0,'9.00','Arial','255,0,0,0',1),(18,1,1,1,'AutoVhCode1',528,54,11,30,0,0,'9.00','Arial','255,0,0,0',1),(19,1,1,1,'AutoAnnee2',320,68,11,25,0,0,'9.00','Arial','255,0,0,0',1),(20,1,1,1,'AutoMarque2',345,68,11,90,0,0,'9.00','Arial','255,0,0,0',1),(21,1,1,1,'AutoSerie2',436,68,11,90,0,0,'9.00','Arial','255,0,0,0',1),(22,1,1,1,'AutoVhCode2',528,68,11,30,0,0,'9.00','Arial','255,0,0,0',1),(23,1,1,1,'AutoAnnee3',320,82,11,25,0,0,'9.00','Arial','255,0,0,0',1),(24,1,1,1,'AutoMarque3',345,82,11,90,0,0,'9.00','Arial','255,0,0,0',1),(25,1,1,1,'AutoSerie3',436,82,11,90,0,0,'9.00','Arial','255,0,0,0',1),(26,1,1,1,'AutoVhCode3',528,82,11,30,0,0,'9.00','Arial','255,0,0,0',1),(27,1,1,1,'AutoAnnee4',320,96,11,25,0,0,'9.00','Arial','255,0,0,0',1),(28,1,1,1,'AutoMarque4',345,96,11,90,0,0,'9.00','Arial','255,0,0,0',1),(29,1,1,1,'AutoSerie4',436,96,11,90,0,0,'9.00','Arial','255,0,0,0',1),(30,1,1,1,'AutoVhCode4',528,96,11,30,0,0,'9.00','Arial','255,0,0,0',1);"
            G_DBConnection.ExecuteNonQueryDistant(Qry1 & QryUpdate & qry2)
        End If
        ' This count runs after the first block. If that block has just inserted the layout, the
        ' count is nonzero and the layout is not inserted a second time.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM CarteRoseModel") = 0 Then
            Dim qry2 As String = "insert  into `CarteRoseModel`(`PkCarteRoseModel`,`Model`,`FKModelType`,`FKSuccursale`,`NomChamp`,`Left`,`Top`,`Height`,`Width`,`FontBold`,`FontItalic`,`FontSize`,`FontName`,`FontColor`,`TextAlign`) values (1,1,1,1,'NomCie',26,26,11,269,0,0,'10.00','Arial','255,0,0,0',1),(2,1,1,1,'AddresseCie',26,35,11,269,0,0,'7.00','Arial','255,0,0,0',1),(3,1,1,1,'NomAssure1',26,54,11,269,0,0,'9.00','Arial','255,0,0,0',1),(4,1,1,1,'NomAssure2',26,68,11,269,0,0,'9.00','Arial','255,0,0,0',1),(5,1,1,1,'RueApp',26,82,11,269,0,0,'9.00','Arial','255,0,0,0',1),(6,1,1,1,'VilProvCP',26,96,11,269,0,0,'9.00','Arial','255,0,0,0',1),(11,1,1,1,'NoPolice',26,125,11,136,0,0,'9.00','Arial','255,0,0,0',1),(12,1,1,1,'DateDebut',166,125,11,62,0,0,'9.00','Arial','255,0,0,0',1),(13,1,1,1,'DateFin',232,125,11,62,0,0,'9.00','Arial','255,0,0,0',1),(14,1,1,1,'SuccursaleDisplay',320,125,11,269,0,0,'9.00','Arial','255,0,0,0',1),(15,1,1,1,'AutoAnnee1',320,54,11,25,0,0,'9.00','Arial','255,0,0,0',1),(16,1,1,1,'AutoMarque1',345,54,11,90,0,0,'9.00','Arial','255,0,0,0',1),(17,1,1,1,'AutoSerie1',436,54,11,90,0,0,'9.00','Arial','255,0,0,0',1),(18,1,1,1,'AutoVhCode1',528,54,11,30,0,0,'9.00','Arial','255,0,0,0',1),(19,1,1,1,'AutoAnnee2',320,68,11,25,0,0,'9.00','Arial','255,0,0,0',1),(20,1,1,1,'AutoMarque2',345,68,11,90,0,0,'9.00','Arial','255,0,0,0',1),(21,1,1,1,'AutoSerie2',436,68,11,90,0,0,'9.00','Arial','255,0,0,0',1),(22,1,1,1,'AutoVhCode2',528,68,11,30,0,0,'9.00','Arial','255,0,0,0',1),(23,1,1,1,'AutoAnnee3',320,82,11,25,0,0,'9.00','Arial','255,0,0,0',1),(24,1,1,1,'AutoMarque3',345,82,11,90,0,0,'9.00','Arial','255,0,0,0',1),(25,1,1,1,'AutoSerie3',436,82,11,90,0,0,'9.00','Arial','255,0,0,0',1),(26,1,1,1,'AutoVhCode3',528,82,11,30,0,0,'9.00','Arial','255,0,0,0',1),(27,1,1,1,'AutoAnnee4',320,96,11,25,0,0,'9.00','Arial','255,0,0,0',1),(28,1,1,1,'AutoMarque4',345,96,11,90,0,0,'9.00','Arial','255,0,0,0',1),(29,1,1,1,'AutoSerie4',436,96,11,90,0,0,'9.00','Arial','255,0,0,0',1),(30,1,1,1,'AutoVhCode4',528,96,11,30,0,0,'9.00','Arial','255,0,0,0',1);"
            G_DBConnection.ExecuteNonQueryDistant(qry2)
        End If
    End Sub

    ''' <summary>
    ''' Moves addresses stored as packed text in Clients.Courriel, AutoProp.Internet and
    ''' HabiProp.Internet into the eMail table. Client rows carry FKProp 0 and FaceType
    ''' e_TypeFace.Aucun. Auto and Habi rows carry their own key, a NULL NoClient mapped to 0, and
    ''' FaceType e_TypeFace.Auto or e_TypeFace.Habi. All three tables are read before
    ''' updateEmailInTables overwrites those columns with eMail keys.
    ''' </summary>
    Private Sub ConvertEmail()
        Dim tableClientEmail As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT 0 AS FKProp, " & e_TypeFace.Aucun & " AS FaceType, C.`PKClient` AS FKClient,C.`Courriel` AS Email FROM Clients AS C WHERE TRIM(C.`Courriel`) <> '';", False)
        Dim tableAutoEmail As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT AP.`PKAutoProp` AS FKProp, " & e_TypeFace.Auto & " AS FaceType, IFNULL(AP.NoClient,0) AS FKClient, AP.`Internet` AS Email FROM AutoProp AS AP WHERE TRIM(AP.`Internet`) <> '';", False)
        Dim tableHabiEmail As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT HP.`PKHabiProp` AS FKProp, " & e_TypeFace.Habi & " AS FaceType, IFNULL(HP.NoClient,0) AS FKClient, HP.`Internet` AS Email FROM HabiProp AS HP WHERE TRIM(HP.`Internet`) <> '';", False)

        ' The three eMailType keys are looked up once, by AcronymeEN, and reused for every row.
        Dim FkTypeOthers As Integer = G_DBConnection.GetDataScalar("SELECT PKeMailType FROM eMailType WHERE AcronymeEN = 'Oth'")
        Dim FkTypePersonal As Integer = G_DBConnection.GetDataScalar("SELECT PKeMailType FROM eMailType WHERE AcronymeEN = 'Per'")
        Dim FkTypeOffice As Integer = G_DBConnection.GetDataScalar("SELECT PKeMailType FROM eMailType WHERE AcronymeEN = 'Off'")

        SaveEmails(tableClientEmail, FkTypeOthers, FkTypePersonal, FkTypeOffice)
        SaveEmails(tableAutoEmail, FkTypeOthers, FkTypePersonal, FkTypeOffice)
        SaveEmails(tableHabiEmail, FkTypeOthers, FkTypePersonal, FkTypeOffice)
        updateEmailInTables()


        ' A column holding exactly "|||||" splits into two empty parts. It therefore produced no
        ' eMail row and was not replaced with a key, so it is blanked here.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Clients SET Courriel= '' WHERE Courriel='|||||';" & "UPDATE AutoProp SET Internet= '' WHERE Internet='|||||';" & "UPDATE HabiProp SET Internet= '' WHERE Internet='|||||';")
    End Sub

    ''' <summary>
    ''' Entries in a value are separated by "|||||". Each entry is either a bare address or a type
    ''' prefix, then a five-backslash separator, then the address. Example: "Per" + sep +
    ''' "addrA|||||Bur" + sep + "addrB|||||addrC" gives addrA as personal, addrB as office and addrC
    ''' as other. Every address becomes one eMail row carrying the source row's FKClient, FaceType
    ''' and FKProp.
    ''' </summary>
    Private Sub SaveEmails(ByRef tableInfo As cEvrorenDataTable, ByRef TypeAutre As Integer, ByRef TypePer As Integer, ByRef TypeBur As Integer)
        Dim Email As String
        Dim ArrEmail As String()
        Dim TypeDestin As Integer
        Dim EmailOnly As String
        Dim typeAndAddress As String()
        For Each RowParameter As DataRow In tableInfo.Rows
            Email = RowParameter("Email").ToString().Trim()
            If Email = "" Then
                Continue For
            End If

            ' This is Microsoft.VisualBasic Split, which treats the whole string as one delimiter
            ' rather than splitting on each character.
            ArrEmail = Split(Email, "|||||")
            For Each mail In ArrEmail
                If mail.Trim() = "" Then
                    Continue For
                End If

                typeAndAddress = Split(mail, "\\\\\")
                ' Only the first two parts are used, so any text after a second separator is
                ' dropped. "Per" maps to personal, "Bur" or "Off" maps to office, and any other
                ' prefix maps to others. An entry without a separator is taken as a bare address
                ' of type others.
                If typeAndAddress.Count > 1 Then
                    Select Case typeAndAddress(0)
                        Case "Per"
                            TypeDestin = TypePer
                        Case "Bur", "Off"
                            TypeDestin = TypeBur
                        Case Else
                            TypeDestin = TypeAutre
                    End Select
                    EmailOnly = typeAndAddress(1)
                Else
                    TypeDestin = TypeAutre
                    EmailOnly = typeAndAddress(0)
                End If

                G_DBConnection.Insert("eMail", New Dictionary(Of String, String) From {{"FKClient", RowParameter("FKClient")}, {"FaceType", RowParameter("FaceType")}, {"FKProp", RowParameter("FKProp")}, {"eMail", EmailOnly}, {"FKeMailType", TypeDestin}})
            Next

        Next

    End Sub

    Private Sub updateEmailInTables()
        ' The FaceType numbers 0, 1 and 2 must match the values of e_TypeFace.Aucun, Auto and
        ' Habi used when the rows were inserted. MIN(PKeMail) makes the
        ' first address inserted for each owner the main one.
        Dim tableFillFKMail As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT MIN(PKeMail) AS FKEmail, FKClient, FKProp FROM eMail WHERE FaceType = 0 AND FKProp = 0 GROUP BY FKClient, FaceType, FKProp;", False)
        ' Auto and Habi addresses are grouped per FKProp, so each AutoProp or HabiProp row gets
        ' its own main address. FKProp <> 0 keeps client-level rows out. MIN runs over the whole
        ' eMail table, not only the rows just inserted.
        Dim tableFillFKMailAuto As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT MIN(PKeMail) AS FKEmail, FKClient, FKProp FROM eMail WHERE FaceType = 1 AND FKProp <> 0 GROUP BY FKClient, FaceType, FKProp;", False)
        Dim tableFillFKMailHabi As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT MIN(PKeMail) AS FKEmail, FKClient, FKProp FROM eMail WHERE FaceType = 2 AND FKProp <> 0 GROUP BY FKClient, FaceType, FKProp;", False)

        ' The source column now receives the eMail key instead of address text. A second pass of
        ' ConvertEmail would read those keys back as addresses.
        For Each RowParameter As DataRow In tableFillFKMail.Rows
            G_DBConnection.Update("Clients", New Dictionary(Of String, String) From {{"Courriel", RowParameter("FKEmail")}}, " PKClient = " & RowParameter("FKClient"), False)
            G_DBConnection.Update("eMail", New Dictionary(Of String, String) From {{"Main", "1"}}, " PKeMail = " & RowParameter("FKEmail"), False)
        Next

        For Each RowParameter As DataRow In tableFillFKMailAuto.Rows
            G_DBConnection.Update("AutoProp", New Dictionary(Of String, String) From {{"Internet", RowParameter("FKEmail")}}, " PKAutoProp = " & RowParameter("FKProp"), False)
            G_DBConnection.Update("eMail", New Dictionary(Of String, String) From {{"Main", "1"}}, " PKeMail = " & RowParameter("FKEmail"), False)
        Next

        For Each RowParameter As DataRow In tableFillFKMailHabi.Rows
            G_DBConnection.Update("HabiProp", New Dictionary(Of String, String) From {{"Internet", RowParameter("FKEmail")}}, " PKHabiProp = " & RowParameter("FKProp"), False)
            G_DBConnection.Update("eMail", New Dictionary(Of String, String) From {{"Main", "1"}}, " PKeMail = " & RowParameter("FKEmail"), False)
        Next

    End Sub

    Private Sub UpdateTraductionRapport()
        ' The updates run only when the DescFR stored for 'payable_Ass' differs from "Payables -
        ' Assureurs". Each update overwrites the French and English labels of one report Ident.
        ' Only 'BilanReport' and 'BilanReport1' keep their DescEN.
        If G_DBConnection.GetDataScalar("SELECT DescFR FROM Rapports WHERE Ident = 'payable_Ass'") <> "Payables - Assureurs" Then
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Liste des clients en vigueur"}, {"DescEN", "Active customer's list"}}, "Ident = 'FicheEnVigueur'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Liste des polices en vigueur"}, {"DescEN", "Active policy's list"}}, "Ident = 'PoliceEnVigueur'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Opération(financement)"}, {"DescEN", "Operation(financial)"}}, "Ident = 'OperFinancier'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Payables - Assureur"}, {"DescEN", "Pay - Insurer"}}, "Ident = 'Payable_Ass'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Payables - Producteurs"}, {"DescEN", "Pay - Producer"}}, "Ident = 'payable_producteur'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Payables - Producteurs(actualisés)"}, {"DescEN", "Pay - Insurer(actualized)"}}, "Ident = 'payable_producteur_actuel'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Payables - Producteurs(agence)"}, {"DescEN", "Pay - Producer(agency)"}}, "Ident = 'payable_producteur_Agence'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Payables - Producteurs(directe)"}, {"DescEN", "Pay - Producer(direct)"}}, "Ident = 'payable_producteur_Direct'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Payables - Sous-agents"}, {"DescEN", "Pay - Sub-agent"}}, "Ident = 'payable_sous-agents'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Bilan"}}, "Ident = 'BilanReport1' OR Ident = 'BilanReport'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Sommaire de comptabilité"}, {"DescEN", "Comptability summary"}}, "Ident = 'SommaireComptab'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Sommaire de production - Assureurs"}, {"DescEN", "Production summary - Insurer"}}, "Ident = 'somprodass'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Sommaire de production - Producteurs"}, {"DescEN", "Production summary - Producer"}}, "Ident = 'somprodProducteur'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Sommaire de production - Sous-agents"}, {"DescEN", "Production summary - Sub-agent"}}, "Ident = 'somprodSouAgent'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Sommaire de production - Utilisateurs"}, {"DescEN", "Production summary - User"}}, "Ident = 'somprodUser'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Taxes encaissées"}, {"DescEN", "Received tax"}}, "Ident = 'Taxe_encais'", False)
            G_DBConnection.Update("Rapports", New Dictionary(Of String, String) From {{"DescFR", "Taxes facturées"}, {"DescEN", "Charged tax"}}, "Ident = 'Taxe_Fact'", False)
        End If
    End Sub

    ''' <summary>
    ''' Returns, without running it, one batch of six UPDATE ... JOIN statements that copy data into
    ''' Sinistres. The copied data is driver details, an occupation code, vehicle data, creditor
    ''' text and location data. The joins match on FKFicheClient, NoPolice, DlSequence and NoClient,
    ''' plus NoCond, Vh or NoEmplacement. The WHERE on the joined key leaves Sinistres rows without
    ''' a match unchanged. The caller must run the batch in this order.
    ''' </summary>
    Private Function GetUpdateSinstresString() As String
        Dim QueryToAddSinistre As String = ""

        QueryToAddSinistre &= "UPDATE Sinistres AS S " &
                              "LEFT JOIN AutoConducteurs AS AC ON AC.`FKFIcheClient` = S.FKFicheClient AND AC.`NoPolice` = S.NoPolice AND AC.`DlSequence` = S.DlSequence AND AC.NoClient = S.NoClient AND AC.NoCond = S.NoCond " &
                              "SET S.CondNoPermis = AC.Permis, S.CondOccupation = AC.CondProfession, S.CondEmployeur = AC.EmplNom " &
                              "WHERE NOT AC.NoCond IS NULL AND AC.`FKFIcheClient` = S.FKFicheClient AND AC.`NoPolice` = S.NoPolice AND AC.`DlSequence` = S.DlSequence AND AC.NoClient = S.NoClient AND AC.NoCond = S.NoCond;"
        ' This statement reads the CondOccupation filled by the previous statement, so it must
        ' come after it. The occupation text may match either DescFR or DescEN of an 'EMPCD' code.
        ' Empty or NULL occupations and codes are skipped.
        QueryToAddSinistre &= "UPDATE Sinistres AS S " &
                              "LEFT JOIN EvrorenPublic.CodeCSIO AS CC ON (CC.DescFR = S.CondOccupation OR CC.DescEN = S.CondOccupation) AND Groupe = 'EMPCD' " &
                              "SET S.CondCodeOccupation = CC.Code " &
                              "WHERE IFNULL(CC.Code,'') <> '' AND IFNULL(S.CondOccupation,'') <> '';"

        QueryToAddSinistre &= "UPDATE Sinistres AS S " &
                              "LEFT JOIN AutoVehicules AS AV ON AV.`FKFicheClient` = S.`FKFicheClient` AND AV.`NoPolice` = S.`NoPolice` AND AV.`DlSequence` = S.DlSequence AND AV.`NoClient` = S.`NoClient` AND AV.`VehNo` = S.`Vh` " &
                              "SET S.AutoModele = AV.Marque, S.AutoNoSerie = AV.Serie, S.AutoAnnee = AV.Annee, S.AutoType = AV.Type " &
                              "WHERE NOT AV.`PKAutoVehicules` IS NULL;"
        ' Creancier is built as "name, street, city, postal code", with NULL parts turned into
        ' empty text. For example, a NULL name gives ", street, city, code".
        QueryToAddSinistre &= "UPDATE Sinistres AS S " &
                              "LEFT JOIN `AutoCreanciers` AS AC ON AC.`FKFicheClient` = S.`FKFicheClient` AND AC.`NoPolice` = S.`NoPolice` AND AC.`DlSequence` = S.DlSequence AND AC.`NoClient` = S.`NoClient` AND AC.`VehNo` = S.`Vh` " &
                              "SET S.Creancier = CONCAT(TRIM(IFNULL(AC.`CrNom`,'')),', ',TRIM(IFNULL(AC.`CrRue`,'')),', ',TRIM(IFNULL(AC.`CrVille`,'')),', ',TRIM(IFNULL(AC.`CrCPostal`,''))) " &
                              "WHERE NOT AC.`PKAutoCreancier` IS NULL;"

        ' This also writes Creancier. A claim that matches both an auto and a habi creditor ends
        ' up with the habi text, because this statement runs later.
        QueryToAddSinistre &= "UPDATE Sinistres AS S " &
                              "LEFT JOIN `HabiCreanciers` AS AC ON AC.`FKFicheClient` = S.`FKFicheClient` AND AC.`NoPolice` = S.`NoPolice` AND AC.`DlSequence` = S.DlSequence AND AC.`NoClient` = S.`NoClient` AND AC.`NoEmplacement` = S.`NoEmplacement` " &
                              "SET S.Creancier = CONCAT(TRIM(IFNULL(AC.`CrNom`,'')),', ',TRIM(IFNULL(AC.`CrRue`,'')),', ',TRIM(IFNULL(AC.`CrVille`,'')),', ',TRIM(IFNULL(AC.`CrCPostal`,''))) " &
                              "WHERE NOT AC.`PKHabiCreanciers` IS NULL;"

        QueryToAddSinistre &= "UPDATE Sinistres AS S " &
                              "LEFT JOIN HabiEmplacements AS HE ON HE.`FKFicheClient` = S.`FKFicheClient` AND HE.`NoClient` = S.`NoClient` AND HE.`NoPolice` = S.`NoPolice` AND HE.`DlSequence` = S.DlSequence AND HE.`NoEmplacement` = S.`NoEmplacement` " &
                              "SET S.HabiAdress = HE.Rue, S.HabiVille = HE.Ville, S.HabiProv = HE.Province, S.HabiCodePostal = HE.CPostal, S.BATL = HE.Batiment, S.CONL = HE.Contenu " &
                              "WHERE NOT HE.`PKHabiEmplacements` IS NULL;"
        Return QueryToAddSinistre
    End Function

    ''' <summary>
    ''' Queues four routines in dictioRoutine through Dictionary.Add, which throws if a name is
    ''' already present. The variable is reset to Nothing before each new definition, so no field
    ''' from the previous routine is left set.
    ''' </summary>
    Private Sub ChangementStoredProc_Acompte()
        Dim tempRoutine_Stored As Routine
        tempRoutine_Stored.RoutineType = e_RoutineType.StoredProc
        tempRoutine_Stored.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The procedure builds a SELECT from the default field list, or from pChamps when pChamps
        ' is not blank. It then appends, in order, the Polices/Operation FROM clause, pWhere,
        ' pGroup and pOrder, and runs the result with PREPARE/EXECUTE. Nothing adds keywords, so
        ' callers pass complete clauses such as "WHERE ...". Example: operations worth 124 in full
        ' and 15 in fees only, with a Solde of 100, give OperSolde 139 and SoldeReporte 39.
        tempRoutine_Stored.RoutineDefinition = "BEGIN" & vbTab & vbTab & "DECLARE pRequete TEXT;" & vbTab & vbTab & "DECLARE pChampsDefault TEXT;" & vbTab & "  " & vbTab & "  SET pChampsDefault = ""P.`PoliceNum`, " & vbTab & "P.`FKFicheClient`," & vbTab & "SUM(" & vbTab &
                                "     IF( (O.TypePol = 'D' AND (O.Code IN ('N','A','R','X') OR (O.Code = 'DEP' AND O.SousCode IN ('X','R','Y')) OR (O.Code = 'DUP' AND O.SousCode IN ('P','N')))) OR O.`Code` = 'ACP'," & vbTab &
                                "     O.Honoraire + O.FDMontant, " & vbTab & "     IF( O.Code = 'D'," & vbTab & "                      0, " & vbTab &
                                "                      O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant))) AS OperSolde," & vbTab & "P.`Solde` AS PoliceSolde," & vbTab & "(SUM(" & vbTab &
                                "      IF( (O.TypePol = 'D' AND (O.Code IN ('N','A','R','X') OR (O.Code = 'DEP' AND O.SousCode IN ('X','R','Y')) OR (O.Code = 'DUP' AND O.SousCode IN ('P','N')))) OR O.`Code` = 'ACP'," & vbTab &
                                "      O.Honoraire + O.FDMontant, " & vbTab & "      IF( O.Code = 'D'," & vbTab & "                      0, " & vbTab &
                                "                      O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant))) - P.`Solde`) AS SoldeReporte"";" & vbTab & "  " & vbTab &
                                "SET pRequete = """ & vbTab & "FROM Polices AS P " & vbTab & " LEFT JOIN Operation AS O ON O.`FKClient` = P.`FKFicheClient` AND P.`PoliceNum` = O.`FkPolice` "";" & vbTab & vbTab &
                                "IF TRIM(pChamps) = """" THEN " & vbTab & "  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbTab &
                                "ELSE " & vbTab & "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbTab &
                                "END IF;" & vbTab & vbTab & "PREPARE stmt FROM @pRequete;" & vbTab & vbTab & "EXECUTE stmt;" & vbTab _
                                    & "END"
        tempRoutine_Stored.ChangeTab = True
        ' Add, not AddToDictio, so a second call of this method before the dictionary is cleared
        ' throws.
        dictioRoutine.Add("SP_V_DetectionSoldeReporte", tempRoutine_Stored)


        tempRoutine_Stored = Nothing
        tempRoutine_Stored.RoutineType = e_RoutineType.Fonction
        tempRoutine_Stored.RoutineVariables = "(OperType VARCHAR(2) CHARSET utf8, OperCode VARCHAR(5) CHARSET utf8, MontantPrime DECIMAL(12,2), MontantTax DECIMAL(12,2), MontantHon DECIMAL(12,2), MontantFD DECIMAL(12,2)) RETURNS DECIMAL(12,2)"
        ' Codes 'ACP' and 'D' count as 0. With OperType 'D', any other code except 'E' and 'M'
        ' counts only fees.
        ' Otherwise the full amount is used. For example, prime 100, tax 9, fee 10 and FD 5 give
        ' 15 for type 'D' and 124 otherwise.
        tempRoutine_Stored.RoutineDefinition = "BEGIN" & vbTab & vbTab & vbTab &
                                "DECLARE MontantTotal DECIMAL(12,2);" & vbTab & vbTab & "IF OperCode = 'ACP' OR OperCode  = 'D' THEN" & vbTab & vbTab & vbTab & "SET MontantTotal = 0;" & vbTab & vbTab &
                                "ELSEIF OperType = 'D' AND (OperCode <> 'E' AND OperCode <> 'M') THEN" & vbTab & vbTab & vbTab & "SET MontantTotal = (MontantHon + MontantFD);" & vbTab & vbTab &
                                "ELSE" & vbTab & vbTab & vbTab & "SET MontantTotal = (MontantPrime + MontantTax + MontantHon + MontantFD);" & vbTab & vbTab & "END IF;" & vbTab & vbTab & "RETURN MontantTotal;" & vbTab _
                                    & "END"

        tempRoutine_Stored.ChangeTab = True
        dictioRoutine.Add("CalculateAmount", tempRoutine_Stored)


        tempRoutine_Stored = Nothing
        tempRoutine_Stored.RoutineType = e_RoutineType.Fonction
        tempRoutine_Stored.RoutineVariables = "(OperType VARCHAR(2) CHARSET utf8, OperCode VARCHAR(5) CHARSET utf8, MontantPrime DECIMAL(12,2), MontantTax DECIMAL(12,2), MontantHon DECIMAL(12,2), MontantFD DECIMAL(12,2)) RETURNS DECIMAL(12,2)"
        ' Keeps the CalculateAmount result only when it is zero or negative, and returns 0
        ' otherwise. For example, -50 returns -50 and 124 returns 0.
        tempRoutine_Stored.RoutineDefinition = "BEGIN" & vbTab & vbTab &
                                "DECLARE MontantCredit DECIMAL(12,2);" & vbTab & vbTab & "SET MontantCredit = CalculateAmount(OperType,OperCode,MontantPrime,MontantTax,MontantHon, MontantFD);" & vbTab & vbTab &
                                "IF MontantCredit > 0 THEN" & vbTab & vbTab & vbTab & "RETURN 0;" & vbTab & vbTab & "ELSE" & vbTab & vbTab & vbTab & "RETURN MontantCredit;" & vbTab & vbTab & "END IF;" & vbTab & vbTab _
                                    & "END"

        tempRoutine_Stored.ChangeTab = True
        dictioRoutine.Add("CalculateAmountCredit", tempRoutine_Stored)


        tempRoutine_Stored = Nothing
        tempRoutine_Stored.RoutineType = e_RoutineType.Fonction
        tempRoutine_Stored.RoutineVariables = "(OperType VARCHAR(2) CHARSET utf8, OperCode VARCHAR(5) CHARSET utf8, MontantPrime DECIMAL(12,2), MontantTax DECIMAL(12,2), MontantHon DECIMAL(12,2), MontantFD DECIMAL(12,2)) RETURNS DECIMAL(12,2)"
        ' The mirror of the credit function: negative amounts return 0 and others are kept. For
        ' example, 124 returns 124 and -50 returns 0. For any operation, credit plus debit equals
        ' CalculateAmount.
        tempRoutine_Stored.RoutineDefinition = "BEGIN" & vbTab & vbTab &
                                "DECLARE MontantDedit DECIMAL(12,2);" & vbTab & vbTab & "SET MontantDedit = CalculateAmount(OperType,OperCode,MontantPrime,MontantTax,MontantHon, MontantFD);" & vbTab & vbTab &
                                "IF MontantDedit < 0 THEN" & vbTab & vbTab & vbTab & "RETURN 0;" & vbTab & vbTab & "ELSE" & vbTab & vbTab & vbTab & "RETURN MontantDedit;" & vbTab & vbTab & "END IF;" & vbTab & vbTab _
                                    & "END"

        tempRoutine_Stored.ChangeTab = True
        dictioRoutine.Add("CalculateAmountDebit", tempRoutine_Stored)
    End Sub

    ''' <summary>
    ''' Information_schema generates one ALTER TABLE statement per base table in the current
    ''' database whose engine differs from NewEngine, and each statement is executed separately.
    ''' Views are excluded. Tables already on NewEngine produce no statement, so a rerun does
    ''' nothing. NewEngine is inserted into the SQL as text.
    ''' </summary>
    Private Sub ChangeAllTableEngine(ByVal NewEngine As String)
        Dim TabSql As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format("SELECT CONCAT('ALTER TABLE ',table_name,' ENGINE={0};') AS ssql FROM information_schema.`TABLES` WHERE table_schema = DATABASE() AND table_type <> 'VIEW' AND ENGINE <> '{0}';", NewEngine), False)
        For Each RowParameter As DataRow In TabSql.Rows
            G_DBConnection.ExecuteNonQueryDistant(RowParameter("SSQL"))
        Next
    End Sub


    ''' <summary>
    ''' Each AddColumnToTable call passes a "schema.table" name, one column name and the ALTER to
    ''' run. Where one ALTER adds several columns, only the first is named, so that column stands
    ''' for the whole group.
    ''' </summary>
    Private Sub ChangementCautionnement()
        G_DBConnection.AddColumnToTable("Cautionnement.DocFusion", "FKDocFusionType", "ALTER TABLE `DocFusion` ADD COLUMN `FKDocFusionType` INT(11) DEFAULT 1 NULL;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Cautionnement.FileEtat", "FKFileEtatType", "ALTER TABLE `FileEtat` ADD COLUMN `FKFileEtatType` INT(11) DEFAULT 1 NULL;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.Cautionnement", "FKStateAssureSoumission", "ALTER TABLE `Cautionnement`.`Cautionnement`
  ADD COLUMN `FKStateAssureSoumission` INT (11) DEFAULT 1 NULL,
  ADD COLUMN `FKStateAssureExecution` INT (11) DEFAULT 1 NULL,
  ADD COLUMN `FKStateAssureEntretien` INT (11) DEFAULT 1 NULL;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.Groupe", "AddAssuChoice", "ALTER TABLE `Cautionnement`.`Groupe` ADD COLUMN `AddAssuChoice` TINYINT (1) DEFAULT 0 NULL, ADD COLUMN `CustomOrder` SMALLINT (3) NULL;", True, "DATABASE()")

        ' The ALTER renames UpdateDate to InsertDate, and InsertDate is the column named in the
        ' call.
        G_DBConnection.AddColumnToTable("Cautionnement.FileEtat", "InsertDate", "ALTER TABLE `Cautionnement`.`FileEtat` CHANGE `UpdateDate` `InsertDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP NOT NULL;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.Soummisionneur", "IsEntrepreneur", "ALTER TABLE `Cautionnement`.`Soummisionneur` ADD COLUMN `IsEntrepreneur` TINYINT (1) DEFAULT 0 NULL AFTER `UpdateDate`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.FileCaution", "IsAssureur", "ALTER TABLE Cautionnement.FileCaution ADD COLUMN `IsAssureur` TINYINT (1) DEFAULT 0 NULL AFTER `FileSize`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.FileEtat", "AssureurLock", "ALTER TABLE `Cautionnement`.`FileEtat` ADD COLUMN `AssureurLock` TINYINT (1) DEFAULT 0 NULL AFTER `CabAcces`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.EtatCautionnement", "HasGroup", "ALTER TABLE `Cautionnement`.`EtatCautionnement`
  ADD COLUMN `HasGroup` TINYINT (1) NULL AFTER `NomEN`,
  ADD COLUMN `WhereExtra` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `HasGroup`,
  ADD COLUMN `IDName` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `WhereExtra`,
  ADD COLUMN `TextGroupFR` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `IDName`,
  ADD COLUMN `TextGroupEN` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `TextGroupFR`,
  ADD COLUMN `IDNbName` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `TextGroupEN`", True, "DATABASE()")

        ' Holds one Finalise flag per FKCautionnement and FKGroupe pair. That pair becomes unique
        ' through the index added further down.
        G_DBConnection.CreateTableWhitSql("Cautionnement.CautionnementGroupeFinalise", "CREATE TABLE `Cautionnement`.`CautionnementGroupeFinalise` (
  `PKCautionnementGroupeFinalise` INT (11) NOT NULL AUTO_INCREMENT,
  `FKCautionnement` INT (11),
  `FKGroupe` INT (11),
  `Finalise` TINYINT (1) DEFAULT 0,
  PRIMARY KEY (`PKCautionnementGroupeFinalise`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;", "0", "DATABASE()")
        G_DBConnection.AddColumnToTable("Cautionnement.Entreprise", "ContactName", "ALTER TABLE `Cautionnement`.`Entreprise`
  ADD COLUMN `ContactName` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `LimitePar`,
  ADD COLUMN `ContactNumber` VARCHAR (10) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ContactName`,
  ADD COLUMN `ContactMail` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ContactNumber`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.CieDetails", "BtnDocGenHTML", "ALTER TABLE `Cautionnement`.`CieDetails` ADD COLUMN `BtnDocGenHTML` VARCHAR (255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `PourcentageKept`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Cautionnement.Entreprise", "AfterPatern", "ALTER TABLE Cautionnement.`Entreprise` ADD COLUMN `AfterPatern` VARCHAR (40) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Compteur`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Cautionnement.Assureur", "CreateEntrepreneur", "ALTER TABLE `Cautionnement`.`Assureur` ADD COLUMN `CreateEntrepreneur` TINYINT (1) DEFAULT 0 NULL AFTER `FKCieDetail`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Cautionnement.Courtier", "ActAsAssu", "ALTER TABLE `Cautionnement`.`Courtier` ADD COLUMN `ActAsAssu` TINYINT (1) DEFAULT 0 NULL AFTER `eMail`;", True, "DATABASE()")
        ' This runs on every call, unguarded. It sets Published to default 1 and marks every
        ' existing Cautionnement row as published.
        G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Cautionnement`.`Cautionnement`CHANGE `Published` `Published` TINYINT (1) DEFAULT 1 NULL; UPDATE Cautionnement.Cautionnement SET Published = TRUE;")

        G_DBConnection.AddColumnToTable("Cautionnement.DocFusion", "Deleted", "ALTER TABLE `Cautionnement`.`DocFusion` ADD COLUMN `Deleted` TINYINT (1) DEFAULT 0 NULL AFTER `Actif`;", True, "DATABASE()")

        ' The unique index on (FKCautionnement, FKGroupe) allows only one
        ' CautionnementGroupeFinalise row per pair. It is added only after the table has been
        ' created above.
        G_DBConnection.AddIndexToTable("Cautionnement.CautionnementGroupeFinalise", "FKCautionnement", "ALTER TABLE `Cautionnement`.`CautionnementGroupeFinalise` ADD UNIQUE INDEX (`FKCautionnement`, `FKGroupe`);")

        ' MaxNbEntreprise is added to both Cabinet and CieDetails. The CieDetails version has no
        ' AFTER, so it goes to the end of the table.
        G_DBConnection.AddColumnToTable("Cautionnement.Cabinet", "MaxNbEntreprise", "ALTER TABLE `Cautionnement`.`Cabinet` ADD COLUMN `MaxNbEntreprise` SMALLINT (4) NULL AFTER `PourcentageKept`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("Cautionnement.CieDetails", "MaxNbEntreprise", "ALTER TABLE `Cautionnement`.`CieDetails` ADD COLUMN `MaxNbEntreprise` SMALLINT (4) NULL;", True, "DATABASE()")

    End Sub

End Module
