' Runs one database upgrade step. Changement_1_15_25 applies two sub-steps, then records SubUpdate
' = 30 in Licences. One sub-step rewrites report metadata through UpdateRapportTable.UpdateTable,
' one call per report name and column, and hands the SP_WebTacheEmployer stored procedure to
' AddToDictio. CreateOperFactMontParJour builds the OperFactureMontantParJour table from Operation
' rows. It then fills in an end date and a per-day amount for each row through a fixed sequence of
' SQL statements. All SQL goes through G_DBConnection.ExecuteNonQueryDistant, one statement per
' call, in the order the statements are listed.
Imports BelmeRen.mEvroren

Partial Public Module Changement_1_15

    ''' <summary>
    ''' Collects the statements in lstQuery and runs them in list order, and that order is required.
    ''' DateEcheance is filled in four passes, and each pass touches only rows still NULL after the
    ''' pass before it. The two amount statements divide by the span between DateEff and
    ''' DateEcheance, so they must run after every end date is set.
    ''' </summary>
    Private Sub CreateOperFactMontParJour()
        Dim create As String

        Dim lstQuery As New List(Of String)

        ' The statement has no IF NOT EXISTS, so the table must not exist yet when this runs.
        ' Every inserted row starts with DateEcheance, MontantJournalier and MontantFD NULL until
        ' the later statements fill them.
        create = "CREATE TABLE `OperFactureMontantParJour` (" & vbCrLf &
                 "  `PKOperFactureMontantParJour` int(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                 "  `FKOperation` int(11) DEFAULT NULL," & vbCrLf &
                 "  `FKFicheClient` int(11) DEFAULT NULL," & vbCrLf &
                 "  `FKPolice` int(11) DEFAULT NULL," & vbCrLf &
                 "  `FKEmployerProd` int(11) DEFAULT NULL," & vbCrLf &
                 "  `MontantJournalier` decimal(13,6) DEFAULT NULL," & vbCrLf &
                 "  `MontantFD` decimal(12,2) DEFAULT NULL," & vbCrLf &
                 "  `DateEff` date DEFAULT NULL," & vbCrLf &
                 "  `DateEcheance` date DEFAULT NULL," & vbCrLf &
                 "  `DatePeriode` date DEFAULT NULL," & vbCrLf &
                 "  PRIMARY KEY (`PKOperFactureMontantParJour`)" & vbCrLf &
                 ") ENGINE=InnoDB AUTO_INCREMENT=32768 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;"
        lstQuery.Add(create)

        ' Copies one row per qualifying operation. Its code and sub-code must be in a billing
        ' group, Code must not be 'DIV', and commission plus fee plus FD amount must be non-zero.
        ' So an operation with 50, -50 and 0 is skipped, just like an all-zero one. DATE() drops
        ' the time part, so later day counts are whole days.
        Dim insert As String = "INSERT INTO `OperFactureMontantParJour` (`FKOperation`,`FKFicheClient`,`FKPolice`,`DateEff`,`DatePeriode`,`FKEmployerProd`)" & vbCrLf &
                               "SELECT PkOperation, FKClient, FkPolice, DATE(DateEff), DATE(O.DatePeriode), PkProducteur" & vbCrLf &
                               "FROM Operation AS O" & vbCrLf &
                               "JOIN LstCodeSousCodes AS LCSC" & vbCrLf &
                               "  ON LCSC.PKCodeSousCode = O.FKCodeSousCode" & vbCrLf &
                               "WHERE LCSC.GroupFacture" & vbCrLf &
                               "  AND O.Code <> 'DIV'" & vbCrLf &
                               "  AND O.MontantComiComp + O.Honoraire + O.FDMontant <> 0;"
        lstQuery.Add(insert)

        ' First pass: for N, R, J and DEP operations, the end date is the operation's own DateEff
        ' plus its Periode in months, capped at 12. Periode 6 adds six months; Periode 24 adds
        ' twelve.
        Dim update As String = "UPDATE OperFactureMontantParJour AS OF" & vbCrLf &
                               "JOIN Operation AS O" & vbCrLf &
                               "  ON O.`PkOperation` = OF.`FKOperation`" & vbCrLf &
                               "SET OF.`DateEcheance` = DATE(DATE_ADD(O.`DateEff`, INTERVAL IF(O.`Periode` > 12, 12, O.`Periode`) MONTH))" & vbCrLf &
                               "WHERE O.`Code` IN ('N','R','J','DEP');"
        lstQuery.Add(update)

        ' Second pass, only for rows still without an end date. For each row, the derived table
        ' picks the latest DateEff among N or R operations, or DEP operations with an N or R
        ' sub-code, for the same client and policy and no later than the row's DateEff. Joining
        ' back to Operation on that date, with a key not above the row's operation, fetches that
        ' earlier operation's Periode. The row then gets that operation's DateEff plus the capped
        ' months. Rows with no such earlier operation stay NULL for the next passes.
        Dim updateNR As String = "UPDATE (SELECT O.`FKClient`, O.`FkPolice`, MAX(O.`DateEff`) AS DateEff, OPJ.`FKOperation`" & vbCrLf &
                                 "FROM OperFactureMontantParJour OPJ" & vbCrLf &
                                 "JOIN Operation AS O" & vbCrLf &
                                 "  ON O.`FKClient` = OPJ.`FKFicheClient`" & vbCrLf &
                                 "  AND O.`FkPolice` = OPJ.`FKPolice`" & vbCrLf &
                                 "  AND (O.`Code` IN ('N','R') OR (O.`Code` = 'DEP' AND O.`SousCode` IN ('N','R')))" & vbCrLf &
                                 "  AND O.`DateEff` <= OPJ.`DateEff`" & vbCrLf &
                                 "WHERE OPJ.`DateEcheance` IS NULL" & vbCrLf &
                                 "GROUP BY OPJ.`FKOperation`) AS ONR" & vbCrLf &
                                 "JOIN Operation AS O" & vbCrLf &
                                 "  ON O.`FKClient` = ONR.FkClient" & vbCrLf &
                                 "  AND O.`FkPolice` = ONR.`FkPolice`" & vbCrLf &
                                 "  AND O.`DateEff` = ONR.`DateEff`" & vbCrLf &
                                 "  AND (O.`Code` IN ('N','R') OR (O.`Code` = 'DEP' AND O.`SousCode` IN ('N','R')))" & vbCrLf &
                                 "  AND O.`PkOperation` <= ONR.`FKOperation`" & vbCrLf &
                                 "JOIN OperFactureMontantParJour AS OP" & vbCrLf &
                                 "  ON OP.FKOperation = ONR.FKOperation" & vbCrLf &
                                 "SET OP.`DateEcheance` = DATE(DATE_ADD(O.`DateEff`, INTERVAL IF(O.`Periode` > 12, 12, O.`Periode`) MONTH));"
        lstQuery.Add(updateNR)

        ' Third pass: rows still NULL that have a 'D' operation for the same client and policy on
        ' or before their DateEff get their own DateEff plus one year. The separator before 1 YEAR
        ' is a tab, which MySQL accepts as whitespace.
        Dim updateD As String = "UPDATE OperFactureMontantParJour AS OH" & vbCrLf &
                                "JOIN (SELECT O.`FKClient`, O.`FkPolice`, MAX(O.`DateEff`) AS DateEff, OPJ.`FKOperation`" & vbCrLf &
                                "FROM OperFactureMontantParJour OPJ" & vbCrLf &
                                "JOIN Operation AS O" & vbCrLf &
                                "  ON O.`FKClient` = OPJ.`FKFicheClient`" & vbCrLf &
                                "  AND O.`FkPolice` = OPJ.`FKPolice`" & vbCrLf &
                                "  AND O.`Code` IN ('D')" & vbCrLf &
                                "  AND O.`DateEff` <= OPJ.`DateEff`" & vbCrLf &
                                "WHERE OPJ.`DateEcheance` IS NULL" & vbCrLf &
                                "GROUP BY OPJ.`FKOperation`) AS O" & vbCrLf &
                                "  ON O.FKOperation = OH.`FKOperation`" & vbCrLf &
                                "SET OH.`DateEcheance` = DATE_ADD(OH.`DateEff`,INTERVAL" & vbTab & "1 YEAR)" & vbCrLf &
                                "WHERE OH.`DateEcheance` IS NULL;"
        lstQuery.Add(updateD)

        ' Final fallback: every row still NULL gets its own DateEff plus one year. After this,
        ' each row with a non-null DateEff has an end date, which the division below relies on.
        Dim updateDate As String = "UPDATE `OperFactureMontantParJour`" & vbCrLf &
                                   "SET DateEcheance = DATE_ADD(`DateEff`,INTERVAL 1 YEAR)" & vbCrLf &
                                   "WHERE `DateEcheance` IS NULL;"
        lstQuery.Add(updateDate)

        ' Rows with zero commission and zero fee keep only their FD amount. Setting
        ' MontantJournalier to 0 here keeps them out of the per-day division below.
        Dim updateMon0 As String = "UPDATE OperFactureMontantParJour AS OPJ" & vbCrLf &
                                   "JOIN Operation AS O" & vbCrLf &
                                   "  ON O.`PkOperation` = OPJ.`FKOperation`" & vbCrLf &
                                   "  SET OPJ.`MontantJournalier` = 0, OPJ.MontantFD = O.`FDMontant`" & vbCrLf &
                                   "WHERE O.`MontantComiComp` = 0 AND O.`Honoraire` = 0;"
        lstQuery.Add(updateMon0)

        ' The daily amount is commission plus fee, divided by the absolute day count between
        ' DateEff and DateEcheance, rounded to 6 places. DATEDIFF(DateEff, DateEcheance) is
        ' negative when the end date is later, hence the ABS. Equal dates would give 0, so the
        ' divisor becomes 1 in that case. For example, 730 over a 365-day span gives 2.000000. For
        ' non-null amounts, this WHERE is the exact complement of the previous statement's, so
        ' each row is handled by exactly one of the two.
        Dim updateMon As String = "UPDATE OperFactureMontantParJour AS OPJ" & vbCrLf &
                                  "JOIN Operation AS O" & vbCrLf &
                                  "  ON O.`PkOperation` = OPJ.`FKOperation`" & vbCrLf &
                                  "  SET OPJ.`MontantJournalier` = ROUND((O.`MontantComiComp` + O.Honoraire) / ABS(IF(OPJ.`DateEff` = OPJ.`DateEcheance`,1,DATEDIFF(OPJ.`DateEff`, OPJ.`DateEcheance`))),6), OPJ.`MontantFD` = O.`FDMontant`" & vbCrLf &
                                  "WHERE O.`MontantComiComp` <> 0 OR O.`Honoraire` <> 0;"
        lstQuery.Add(updateMon)

        ' Runs one statement per call, in list order. Nothing here wraps them in a transaction,
        ' and a CREATE TABLE commits implicitly in MySQL anyway.
        For Each query As String In lstQuery
            G_DBConnection.ExecuteNonQueryDistant(query)
        Next
    End Sub

    ''' <summary>
    ''' Runs the two sub-steps in order. The SubUpdate marker is written only after both have
    ''' returned, and with no WHERE clause it is set on every Licences row.
    ''' </summary>
    Private Sub Changement_1_15_25()
        ChangementMaxime_1_15_25()
        ChangementIxmelix_1_15_25()

        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 30;")
    End Sub

    ''' <summary>
    ''' Updates stored report metadata, then registers a stored procedure. Each UpdateTable call
    ''' passes a report name, a value, and an UpdateRapportCol value choosing which column receives
    ''' that value. The three local variables are reassigned before every call and carry nothing
    ''' from one call to the next.
    ''' </summary>
    Private Sub ChangementIxmelix_1_15_25()

        Dim ChampName As String = "Retention"
        ' For Retention, the ChampFKProdName column gets a SQL expression rather than display
        ' text: the producer key from OC, or OP's producer key when OC's is NULL.
        Dim ChampReq As String = " IFNULL(OC.`PkProducteur`,OP.`PkProducteur`)"
        Dim Verification As UpdateRapportCol = UpdateRapportCol.ChampFKProdName
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ' Each report name below gets four calls: a French and an English value for DescFR and
        ' DescEN, then the same pair again for DescTxtFR and DescTxtEN.
        ChampName = "NewNQote"
        ChampReq = "Nouvelle et cotation non vendue"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQote"
        ChampReq = "New and quote not sold"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQote"
        ChampReq = "Nouvelle et cotation non vendue"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQote"
        ChampReq = "New and quote not sold"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ChampName = "NewNQoteAnnuel"
        ChampReq = "Nouvelle et cotation non vendue annuelle"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQoteAnnuel"
        ChampReq = "New and quote not sold (annualy)"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQoteAnnuel"
        ChampReq = "Nouvelle et cotation non vendue annuelle"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQoteAnnuel"
        ChampReq = "New and quote not sold (annualy)"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ChampName = "OperationAvenant"
        ChampReq = "Opérations d'avenant"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "OperationAvenant"
        ChampReq = "Policy change operations"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "OperationAvenant"
        ChampReq = "Opérations d'avenant"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "OperationAvenant"
        ChampReq = "Policy change operations"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ChampName = "Retention"
        ChampReq = "Rétention"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "Retention"
        ChampReq = "Retention"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "Retention"
        ChampReq = "Rétention"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "Retention"
        ChampReq = "Retention"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ChampName = "NewNQoteSom"
        ChampReq = "Sommaire - Nouvelle et cotation non vendue par producteur"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQoteSom"
        ChampReq = "Summary - New and quote not sold producer)"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQoteSom"
        ChampReq = "Sommaire - Nouvelle et cotation non vendue par producteur"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "NewNQoteSom"
        ChampReq = "Summary - New and quote not sold (producer)"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ChampName = "SomCommJournalier"
        ChampReq = "Sommaire commission journalière"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "SomCommJournalier"
        ChampReq = "Summary daily commission"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "SomCommJournalier"
        ChampReq = "Sommaire commission journalière"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "SomCommJournalier"
        ChampReq = "Summary daily commission"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ChampName = "SommChronFour"
        ChampReq = "Sommaire chronologique des fournisseurs"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "SommChronFour"
        ChampReq = "Chronological summary of suppliers"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "SommChronFour"
        ChampReq = "Sommaire chronologique des fournisseurs"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "SommChronFour"
        ChampReq = "Chronological summary of suppliers"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ' Debalance gets only the two English columns, so its French columns are left as they are.
        ChampName = "Debalance"
        ChampReq = "Balance unbalanced"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "Debalance"
        ChampReq = "Balance unbalanced"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ' The same four-call pattern resumes for the remaining report names.
        ChampName = "ClasseRisque"
        ChampReq = "Pourcentage par classe par risque"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "ClasseRisque"
        ChampReq = "Percentage per class per risk"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "ClasseRisque"
        ChampReq = "Pourcentage par classe par risque"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "ClasseRisque"
        ChampReq = "Percentage per class per risk"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ChampName = "PolicePlusDunAns"
        ChampReq = "Police plus d'un an"
        Verification = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "PolicePlusDunAns"
        ChampReq = "Police more than a year"
        Verification = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "PolicePlusDunAns"
        ChampReq = "Police plus d'un an"
        Verification = UpdateRapportCol.DescTxtFR
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)
        ChampName = "PolicePlusDunAns"
        ChampReq = "Police more than a year"
        Verification = UpdateRapportCol.DescTxtEN
        UpdateRapportTable.UpdateTable(ChampName, ChampReq, Verification)

        ' Defines a stored procedure that takes an employee key and returns that employee's
        ' unarchived tasks whose DatePour day is today or earlier, newest first. The LEFT JOINs
        ' keep tasks that lack a client, type, priority or policy, with those columns NULL.
        ' However, the WHERE test on ma.FkEmployerAQui means only tasks with an assignment row for
        ' PKEmpl come back. '%T' formats the time part of DatePour as hh:mm:ss, and FKPolice is
        ' returned cast to CHAR.
        Dim WebTacheEmployer As New Routine With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc,
            .RoutineVariables = "(PKEmpl INT)",
            .RoutineDefinition = "BEGIN " & vbCrLf &
                                  vbTab & "SELECT m.Contenu, m.DatePour, m.FKFicheClient, CONCAT(c.Prenom, ' ', c.Nom) AS  PourQui, DATE_FORMAT(DatePour,'%T') AS HeurePour, CAST(m.FKPolice AS CHAR) AS 'FKPolice', m.DateHeureCreation, CONCAT(e.Prenom, ' ' ,e.Nom) AS DeQui, ms.NomTypeFR, m.FkConcernat, ms.PkType, ms.NomTypeEN, ms.SetColor, st.PkSousType, st.NomSousTypeFR, st.NomSousTypeEN, st.CodeType, m.PkTache,m.FkType,m.FkSousType, m.ArchiveTache,m.FkEmployerModifi,m.NoMemoOriginal, m.FKPriorite, tp.PrioriteImage, tp.PrioriteNameFR, tp.PrioriteNameEN, C.Classe, C.DescCourtFR, C.DescCourtEN, CONCAT(c.Nom, ', ', c.Prenom) AS  PourQuiNom, c.Telephone AS  PourQuiTel, c.TelTrav AS  PourQuiTelT, c.TelCell AS  PourQuiCell  " & vbCrLf &
                                  vbTab & "FROM Taches AS m LEFT JOIN FicheClient AS f ON f.PKFicheClient = m.FKFicheClient LEFT JOIN Clients AS c ON c.PKClient = f.FKClient LEFT JOIN TachesType AS ms ON ms.PkType = m.FkType LEFT JOIN TachesSousType AS st ON st.PkSousType = m.FkSousType LEFT JOIN Employers AS e ON e.PkEmployer = m.FkEmployerDeQui LEFT JOIN TachesAQui AS ma ON ma.FkTache = m.PkTache LEFT JOIN TachesPriorite AS tp ON tp.PKPriorite = m.FKPriorite LEFT JOIN Polices P ON P.FKFicheClient = m.FKFicheClient AND P.PoliceNum = m.FKPolice LEFT JOIN Classes C ON C.PKClasse = P.FKClasse  " & vbCrLf &
                                  vbTab & "WHERE ma.FkEmployerAQui = PKEmpl AND ArchiveTache=0 AND DATE(m.DatePour)<=DATE(NOW()) " & vbCrLf &
                                  vbTab & "ORDER BY m.DatePour DESC; " & vbCrLf &
                                  "    END"
        }
        ' The routine is handed to AddToDictio under the name SP_WebTacheEmployer; nothing in this
        ' method executes its definition itself.
        AddToDictio("SP_WebTacheEmployer", WebTacheEmployer)

    End Sub

End Module
