' Applies the schema and report-definition changes for steps 15, 20, 24 and 30 of the 1_12 series
' against the database reached through G_DBConnection. Each Changement_1_12_N entry point only
' calls one or two helpers in a fixed order, and the helpers do the work. Report SQL is kept as
' text fragments. A helper builds a fragment, often leaving {n} placeholders for later
' substitution, and hands it to UpdateRapportTable.UpdateTable with the report ident and the
' UpdateRapportCol slot it replaces. Schema steps go through the connection's add, alter, index
' and create-table helpers, which receive the table and column names alongside the DDL text.
Partial Public Module Changement_1_12

    ''' <summary>
    ''' Entry point for step 15; it holds no logic of its own, so step-15 changes belong in the
    ''' helper it calls.
    ''' </summary>
    Private Sub Changement_1_12_15()
        Call ChangementMaxime_1_12_15()
    End Sub

    ''' <summary>
    ''' Rewrites the DetailsEmp report's Tables and FooterSum fragments, makes Genres.Orphelin a
    ''' nullable TINYINT(1), inserts the Orphen report once, defines the SP_V_ListVehicule routine,
    ''' and rewrites DetailFournisseur's SelectColumns and Tables. The Orphelin change runs before
    ''' the Orphen insert, whose stored query filters on G.Orphelin.
    ''' </summary>
    Private Sub ChangementMaxime_1_12_15()

        ' vChamps holds the report ident given to UpdateTable; it is reassigned before each later
        ' call that targets a different report.
        Dim vChamps As String = "DetailsEmp"

        Dim vRequete As String

        ' The fragment opens with a table list rather than SELECT, so it only forms a statement
        ' once it follows a FROM; the part after UNION ALL is a complete aggregating SELECT whose
        ' detail rows carry NeeToBeBold 0. Placeholder {0} is a filter condition used in both
        ' WHERE clauses, and {1} to {10} stand for GL codes: {1} feeds MontantBrut, {2}
        ' MontantNet, and {3}/{4}, {5}/{6}, {7}/{8}, {9} and {10} feed the deduction columns.
        ' MontantRetenu is gross minus net: 1000 under {1} and 750 under {2} give 250.
        vRequete = "GLOperation AS GO" & vbCrLf _
        & "JOIN GLTransaction AS GT " & vbCrLf _
        & "  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`" & vbCrLf _
        & "JOIN GLEmployer AS GE" & vbCrLf _
        & "  ON GE.`PKGLEmployer` = GO.`FKPourEntity`" & vbCrLf _
        & "WHERE {0}" & vbCrLf _
        & "GROUP BY GO.`FKPourEntity`" & vbCrLf _
        & "UNION ALL" & vbCrLf _
        & "SELECT " & vbCrLf _
        & "GO.FKPourEntity," & vbCrLf _
        & "GO.DateEffective," & vbCrLf _
        & "DateDlk(GO.DateEffective,0) AS DisplayDateFR," & vbCrLf _
        & "DateDlk(GO.DateEffective,1) AS DisplayDateEN," & vbCrLf _
        & "GO.NoCheque," & vbCrLf _
        & "SUM(IF(GO.CodeGL = {1}, GO.Amount,0)) AS MontantBrut," & vbCrLf _
        & "SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu," & vbCrLf _
        & "SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet," & vbCrLf _
        & "SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE," & vbCrLf _
        & "SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ," & vbCrLf _
        & "SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP," & vbCrLf _
        & "SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed," & vbCrLf _
        & "SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv," & vbCrLf _
        & "0 AS NeeToBeBold" & vbCrLf _
        & "FROM" & vbCrLf _
        & "(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte," & vbCrLf _
        & "       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL," & vbCrLf _
        & "       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount," & vbCrLf _
        & "       `DatePeriode`," & vbCrLf _
        & "       `DateEffective`," & vbCrLf _
        & "       FKPourEntity," & vbCrLf _
        & "       FKGLTransaction" & vbCrLf _
        & "FROM GLOperation) AS GO" & vbCrLf _
        & "JOIN GLTransaction AS GT" & vbCrLf _
        & "  ON GT.`PKGLTransaction` = GO.FKGLTransaction" & vbCrLf _
        & "WHERE {0}"

        ' Replaces only the Tables slot of DetailsEmp; the select list that precedes this fragment
        ' is left as stored.
        Call UpdateRapportTable.UpdateTable(vChamps, vRequete, UpdateRapportCol.Tables)

        ' Runs before the Orphen insert below, whose stored WHERE tests G.Orphelin directly as a
        ' boolean; after this change a NULL value fails that test just as 0 does.
        G_DBConnection.AlterColumnToTable("Genres", "Orphelin", "TINYINT(1)", "ALTER TABLE `Genres` CHANGE `Orphelin` `Orphelin` TINYINT(1) NULL;", False)

        ' The count guard means that once the Orphen row exists, a rerun finds it and skips the
        ' insert, so the report is not duplicated.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'Orphen'") = 0 Then
            ' The stored query groups policies by FKFicheClient over statuses 3, 4 and 6 with an
            ' Orphelin genre. A policy counts as live when its status is not 6 or its effective
            ' date falls within the last six months. Auto and Habi flag a live class-1 or class-3
            ' policy, and HAVING (Auto + Habi) = 1 keeps clients with live policies in exactly one
            ' of the two classes. The Prop counts tally status-6 policies older than six months.
            ' The \' and \r\n sequences stay literal in VB and are unescaped by MySQL when the row
            ' is stored; {0} filters the subquery.
            Call G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`) " & vbCrLf _
                          & "values('0','Orphen','Orpheline','Orpheline','Orpheline','Orpheline','Nom,Prenom,MoisEcheance,MinDateEch,NbAuto,NbHabi,NbAutoProp,NbHabiProp','Nom,Prenom,MoisEcheance,MinDateEch,NbAuto,NbHabi,NbAutoProp,NbHabiProp','P.FKFicheClient, \r\n" _
                          & "C.Nom, \r\n" _
                          & "C.Prenom, \r\n" _
                          & "GROUP_CONCAT(DISTINCT DATE_FORMAT(P.DateEcheance,\'%M\') ORDER BY MONTH(P.DateEcheance)) AS MoisEcheance,\r\n" _
                          & "MIN(P.DateEcheance) AS MinDateEch,\r\n" _
                          & "P.FKStatusPolice,\r\n" _
                          & "MAX(IF(P.FKClasse = 1 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS Auto, \r\n" _
                          & "MAX(IF(P.FKClasse = 3 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS Habi, \r\n" _
                          & "SUM(IF(P.FKClasse = 1 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbAuto, \r\n" _
                          & "SUM(IF(P.FKClasse = 3 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbHabi, \r\n" _
                          & "SUM(IF(P.FKClasse = 1 AND (P.FKStatusPolice = 6 AND P.DateEffective < ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbAutoProp, \r\n" _
                          & "SUM(IF(P.FKClasse = 3 AND (P.FKStatusPolice = 6 AND P.DateEffective < ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbHabiProp','Polices AS P\r\n" _
                          & "LEFT JOIN Clients AS C\r\n" _
                          & "  ON C.PKClient = P.FKClient\r\n" _
                          & "JOIN Genres AS G\r\n" _
                          & "  ON G.PKGenre = P.FKGenre\r\n" _
                          & "WHERE FKStatusPolice IN (3,4,6)\r\n" _
                          & "  AND G.Orphelin\r\n" _
                          & "  AND P.FKFicheClient IN (SELECT FKFicheClient FROM Polices AS P JOIN Genres AS G ON G.PKGenre = P.FKGenre WHERE FKStatusPolice IN (3,4,6) AND G.Orphelin  AND {0})\r\n" _
                          & "GROUP BY P.FKFicheClient\r\n" _
                          & "HAVING (Auto + Habi) = 1;',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEch','ChampDateEchName','Evroren',NULL,'FKSuccursales','FKModule',NULL,'DateEcheance',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1');")
        End If

        ' The routine is filled field by field and then handed to AddToDictio under the procedure
        ' name; it is not executed here.
        Dim vRoutine As Routine = Nothing
        Dim vKey As String = "SP_V_ListVehicule"

        vRoutine.ChangeTab = False
        vRoutine.RoutineType = e_RoutineType.StoredProc
        ' The parameter order callers must follow is WHERE text, ORDER text, column list, then
        ' GROUP text.
        vRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The body joins SELECT, the column list, the fixed FROM and joins, then pWhere, pGroup
        ' and pOrder, separated by spaces but with no keywords added. Callers must therefore pass
        ' full clauses such as WHERE ..., or empty strings. A blank or all-space pChamps selects
        ' the default vehicle columns, where Achat is AchAn-AchMois. CONCAT returns NULL if any
        ' argument is NULL, so no parameter may be NULL. The text goes into the user variable
        ' @pRequete because PREPARE accepts only a literal or a user variable. Every join matches
        ' on FKFicheClient, NoPolice, DlSequence and VehNo.
        vRoutine.RoutineDefinition = "BEGIN" & vbCrLf & vbCrLf & _
                                     "DECLARE pRequete TEXT;" & vbCrLf & _
                                     "DECLARE pChampsDefault TEXT;" & vbCrLf & vbCrLf & _
                                     "SET pChampsDefault = ""AV.`VehNo`," & vbCrLf & _
                                     "AV.`Annee`, " & vbCrLf & _
                                     "AV.`Marque`, " & vbCrLf & _
                                     "AV.`Serie`, " & vbCrLf & _
                                     "AV.`Type`, " & vbCrLf & _
                                     "AV.`Cyl`, " & vbCrLf & _
                                     "CONCAT(AV.`AchAn`,'-',AV.`AchMois`) AS Achat, " & vbCrLf & _
                                     "AV.`NU`, " & vbCrLf & _
                                     "AV.`VAch`, " & vbCrLf & _
                                     "AV.`AL`, " & vbCrLf & _
                                     "AV.`B1L`, " & vbCrLf & _
                                     "AV.`B2L`, " & vbCrLf & _
                                     "AV.`B3L`, " & vbCrLf & _
                                     "AV.`B4L`, " & vbCrLf & _
                                     "AV.`CapL`, " & vbCrLf & _
                                     "AV.`PerL`, " & vbCrLf & _
                                     "AV.`IHL`"";" & vbCrLf & vbCrLf & _
                                     "SET pRequete = ""FROM AutoVehicules AS AV " & vbCrLf & _
                                     "LEFT JOIN AutoCreanciers AS AC " & vbCrLf & _
                                     "     ON AC.`FKFicheClient` = AV.`FKFicheClient` AND AC.`NoPolice` = AV.`NoPolice` AND AC.`DlSequence` = AV.`DlSequence` AND AC.`VehNo` = AV.`VehNo`" & vbCrLf & _
                                     "LEFT JOIN AutoRabMaj AS ARM" & vbCrLf & _
                                     "     ON ARM.`FKFicheClient` = AV.`FKFicheClient` AND ARM.`NoPolice` = AV.`NoPolice` AND ARM.`DlSequence` = AV.`DlSequence` AND ARM.`VehNo` = AV.`VehNo`" & vbCrLf & _
                                     "LEFT JOIN AutoAvenants AS AVN " & vbCrLf & _
                                     "     ON AVN.`FKFicheClient` = AV.`FKFicheClient` AND AVN.`NoPolice` = AV.`NoPolice` AND AVN.`DlSequence` = AV.`DlSequence` AND AVN.`VehNo` = AV.`VehNo`" & vbCrLf & _
                                     "LEFT JOIN EvrorenPublic.CodeCSIO AS CC" & vbCrLf & _
                                     "  ON CC.Groupe = 'NEWUS'" & vbCrLf & _
                                     "  AND CC.`Code` = AV.NU"";" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & _
                                     "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
                                     "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
                                     "          END IF;" & vbCrLf & _
                                     "          " & vbCrLf & _
                                     "          PREPARE stmt FROM @pRequete;" & vbCrLf & vbCrLf & _
                                     "  EXECUTE stmt;" & vbCrLf & _
                                     "END"


        Call AddToDictio(vKey, vRoutine)

        ' The same report ident is used again; this time its footer fragment is replaced.
        vChamps = "DetailsEmp"

        ' This is the footer counterpart of the detail query. It yields one summary row with
        ' NeeToBeBold 1, a blank cheque number, 'Total' labels, and a DateEffective one day after
        ' the latest operation, so it dates after every detail row. The derived GO table uses
        ' FKCodeSource as CodeGL unless that is 0, in which case it uses FKCodeDestination. Amount
        ' is negated for codes {4}, {6} and {8}, and negated again when NoReference starts with
        ' REV-: 100 under {6} gives -100, or 100 with a REV- reference. The GLCode inner join
        ' keeps only operations whose CodeGL exists in GLCode.
        vRequete = "SELECT " & vbCrLf _
         & "GO.FKPourEntity," & vbCrLf _
         & "ADDDATE(MAX(GO.DateEffective),1) AS DateEffective," & vbCrLf _
         & "'Total' AS DisplayDateFR," & vbCrLf _
         & "'Total' AS DisplayDateEN," & vbCrLf _
         & "'' AS NoCheque," & vbCrLf _
         & "SUM(IF(GO.CodeGL = {1}, GO.Amount,0)) AS MontantBrut," & vbCrLf _
         & "SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu," & vbCrLf _
         & "SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet," & vbCrLf _
         & "SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE," & vbCrLf _
         & "SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ," & vbCrLf _
         & "SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP," & vbCrLf _
         & "SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed," & vbCrLf _
         & "SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv," & vbCrLf _
         & "1 AS NeeToBeBold" & vbCrLf _
         & "FROM" & vbCrLf _
         & "(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte," & vbCrLf _
         & "       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL," & vbCrLf _
         & "       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount," & vbCrLf _
         & "       `DatePeriode`," & vbCrLf _
         & "       `DateEffective`," & vbCrLf _
         & "       FKPourEntity," & vbCrLf _
         & "       FKGLTransaction" & vbCrLf _
         & "FROM GLOperation) AS GO" & vbCrLf _
         & "JOIN GLTransaction AS GT" & vbCrLf _
         & "  ON GT.`PKGLTransaction` = GO.FKGLTransaction" & vbCrLf _
         & "JOIN GLCode AS GC" & vbCrLf _
         & "  ON GC.PKGLCode = GO.CodeGL" & vbCrLf _
         & "WHERE {0}"
        ' FooterSum stores a complete SELECT, unlike the Tables slot, which starts partway through
        ' a statement.
        Call UpdateRapportTable.UpdateTable(vChamps, vRequete, UpdateRapportCol.FooterSum)

        vChamps = "DetailFournisseur"
        ' There are ten columns, and each UNION branch in the Tables fragment below supplies the
        ' same ten in the same order, since UNION matches columns by position; invoice rows get
        ' the Facture/Receipt labels and NeeToBeBold FALSE.
        vRequete = "FKPourEntity," & vbCrLf _
                & "PourEntityName," & vbCrLf _
                & "Amount," & vbCrLf _
                & "DatePeriode," & vbCrLf _
                & "PKGLOperation," & vbCrLf _
                & "PKGLInvoice," & vbCrLf _
                & "GI.FKGLGestion," & vbCrLf _
                & "'Facture'  AS FactPaieFR," & vbCrLf _
                & "'Receipt'  AS FactPaieEN," & vbCrLf _
                & "FALSE AS NeeToBeBold"
        Call UpdateRapportTable.UpdateTable(vChamps, vRequete, UpdateRapportCol.SelectColumns)

        vChamps = "DetailFournisseur"
        ' Branch one lists invoice lines (FKCodeDestination 0, no FKGLInvoicePay) at their amount,
        ' and branch two lists payment lines (FKCodeSource 0, FKGLInvoicePay set) negated. The
        ' third branch, joined with plain UNION, sums both per FKPourEntity into a bold Total row
        ' whose PKGLOperation is one past that entity's highest. For example, invoices of 500 and
        ' 200 and a payment of 300 give a total of 400. {0} follows the join conditions with no
        ' keyword and appears in all four places, so the total covers exactly the listed rows.
        vRequete = "GLInvoice AS GI" & vbCrLf _
                & "JOIN GLTransaction AS GT" & vbCrLf _
                & "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf _
                & "JOIN GLOperation AS GO" & vbCrLf _
                & "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf _
                & "  AND FKCodeDestination = 0" & vbCrLf _
                & "  AND `FKGLInvoicePay` IS NULL" & vbCrLf _
                & "{0}" & vbCrLf _
                & "UNION ALL" & vbCrLf _
                & "SELECT FKPourEntity, " & vbCrLf _
                & "PourEntityName, " & vbCrLf _
                & "Amount * -1, " & vbCrLf _
                & "DatePeriode, " & vbCrLf _
                & "PKGLOperation, " & vbCrLf _
                & "PKGLInvoice," & vbCrLf _
                & "GI.FKGLGestion," & vbCrLf _
                & "'Paiement'  AS FactPaieFR," & vbCrLf _
                & "'Paiement'  AS FactPaieEN," & vbCrLf _
                & "FALSE AS NeeToBeBold" & vbCrLf _
                & "FROM GLInvoice AS GI" & vbCrLf _
                & "JOIN GLTransaction AS GT" & vbCrLf _
                & "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf _
                & "JOIN GLOperation AS GO" & vbCrLf _
                & "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf _
                & "  AND FKCodeSource = 0" & vbCrLf _
                & "  AND `FKGLInvoicePay` IS NOT NULL" & vbCrLf _
                & "{0}" & vbCrLf _
                & "UNION " & vbCrLf _
                & "SELECT FKPourEntity, 'Total' AS PourEntityName, SUM(Amount), MAX(DatePeriode),MAX(PKGLOperation) + 1, MAX(PKGLInvoice), FKGLGestion, '', '', TRUE AS NeeToBeBold" & vbCrLf _
                & "FROM (SELECT FKPourEntity, " & vbCrLf _
                & "PourEntityName, " & vbCrLf _
                & "Amount, " & vbCrLf _
                & "DatePeriode, " & vbCrLf _
                & "PKGLOperation, " & vbCrLf _
                & "PKGLInvoice," & vbCrLf _
                & "GI.FKGLGestion" & vbCrLf _
                & "FROM GLInvoice AS GI" & vbCrLf _
                & "JOIN GLTransaction AS GT" & vbCrLf _
                & "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf _
                & "JOIN GLOperation AS GO" & vbCrLf _
                & "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf _
                & "  AND FKCodeDestination = 0" & vbCrLf _
                & "  AND `FKGLInvoicePay` IS NULL" & vbCrLf _
                & "{0}" & vbCrLf _
                & "UNION ALL" & vbCrLf _
                & "SELECT FKPourEntity, " & vbCrLf _
                & "PourEntityName, " & vbCrLf _
                & "Amount * -1, " & vbCrLf _
                & "DatePeriode, " & vbCrLf _
                & "PKGLOperation, " & vbCrLf _
                & "PKGLInvoice," & vbCrLf _
                & "GI.FKGLGestion" & vbCrLf _
                & "FROM GLInvoice AS GI" & vbCrLf _
                & "JOIN GLTransaction AS GT" & vbCrLf _
                & "  ON GT.FKGLInvoice = GI.`PKGLInvoice`" & vbCrLf _
                & "JOIN GLOperation AS GO" & vbCrLf _
                & "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf _
                & "  AND FKCodeSource = 0" & vbCrLf _
                & "  AND `FKGLInvoicePay` IS NOT NULL" & vbCrLf _
                & "{0}) AS GTot" & vbCrLf _
                & "GROUP BY FKPourEntity"
        Call UpdateRapportTable.UpdateTable(vChamps, vRequete, UpdateRapportCol.Tables)


    End Sub

    ''' <summary>
    ''' Entry point for step 20, delegating to its one helper.
    ''' </summary>
    Private Sub Changement_1_12_20()
        Call ChangementMaxime_1_12_20()
    End Sub

    ''' <summary>
    ''' Adds Clients.Active and Employers.PopUpTache, both defaulting to 1, and adds
    ''' GLFournisseurClient.FKGLCodeAsso with an index. It also indexes
    ''' AssoAssuCompt.FKRegroupementDeCie, rewrites the somprodass select list, adds two CommProp
    ''' columns and creates TAFChangeCompte. Each schema call passes the table and column names with
    ''' the DDL and DATABASE() as the schema.
    ''' </summary>
    Private Sub ChangementMaxime_1_12_20()
        ' DEFAULT 1 gives every existing client row the value 1 when the column is added.
        G_DBConnection.AddColumnToTable("Clients", "Active", "ALTER TABLE `Clients` ADD COLUMN `Active` TINYINT(1) DEFAULT 1  NULL AFTER `AttDe`;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Employers", "PopUpTache", "ALTER TABLE `Employers` ADD COLUMN `PopUpTache` TINYINT(1) DEFAULT 1  NULL AFTER `RecevoirTache`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("GLFournisseurClient", "FKGLCodeAsso", "ALTER TABLE `GLFournisseurClient` ADD COLUMN `FKGLCodeAsso` INT(11) NULL AFTER `FKGLTypeFournisseur`;", True, "DATABASE()")
        ' The index call follows the column creation, so the column exists by the time it is
        ' indexed.
        G_DBConnection.AddIndexToTable("GLFournisseurClient", "FKGLCodeAsso", "FKGLCodeAsso")

        G_DBConnection.AddIndexToTable("AssoAssuCompt", "FKRegroupementDeCie", "FKRegroupementDeCie")

        Dim vRequete As String
        Dim vChamps = "somprodass"

        ' Every figure is split on O.TypePol: 'A' feeds the _Agence columns and any other value
        ' feeds the _Direct ones, while the _AD pair takes only 'A' and 'D'. A NULL TypePol
        ' satisfies neither test, so such rows add to no column. Tax counts only when Ci.Tax is
        ' 'Assureur'. Payable is fees plus that tax plus gross minus commission, with fees taken
        ' from VMTF.MtFDCie and NULL read as 0. ComiMoyenne is commission over gross as a
        ' percentage rounded to two places, forced to 0 when commission is NULL or 0: 150 on 1000
        ' gives 15.00.
        vRequete = "Ci.NomLongFR," & vbCrLf _
        & "Ci.NomLongEN," & vbCrLf _
        & "Ci.CodeAgent," & vbCrLf _
        & "Ci.FKRegroupementDeCies," & vbCrLf _
        & "Ci.FKSuccursale," & vbCrLf _
        & "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence," & vbCrLf _
        & "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence," & vbCrLf _
        & "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence," & vbCrLf _
        & "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence," & vbCrLf _
        & "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence," & vbCrLf _
        & "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence," & vbCrLf _
        & "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence," & vbCrLf _
        & "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct," & vbCrLf _
        & "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct," & vbCrLf _
        & "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct," & vbCrLf _
        & "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct," & vbCrLf _
        & "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct," & vbCrLf _
        & "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct," & vbCrLf _
        & "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct," & vbCrLf _
        & "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence," & vbCrLf _
        & "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct," & vbCrLf _
        & "SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD," & vbCrLf _
        & "SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD"

        ' Only somprodass's select list is replaced; its other stored slots are left as they are.
        Call UpdateRapportTable.UpdateTable(vChamps, vRequete, UpdateRapportCol.SelectColumns)

        ' The SQL text adds both columns and then copies Franchise into FranchiseOriginal, so the
        ' current value is preserved as the original at the moment the columns are added;
        ' FranchiseRabais starts at 0.
        G_DBConnection.AddColumnToTable("CommProp", "FranchiseOriginal", "ALTER TABLE `CommProp` ADD COLUMN `FranchiseOriginal` INT(5) NULL AFTER `LimParYear`, ADD COLUMN `FranchiseRabais` INT(3) DEFAULT 0  NULL AFTER `FranchiseOriginal`; UPDATE CommProp SET FranchiseOriginal = Franchise;", True, "DATABASE()")

        ' UpdateDate is set on insert and refreshed on every update of the row, so it holds the
        ' time of the last change.
        G_DBConnection.CreateTableWhitSql("TAFChangeCompte", "CREATE TABLE `TAFChangeCompte`(  " & vbCrLf _
                                          & "  `PKTAFChangeCompte` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf _
                                          & "  `FKOperation` INT(11)," & vbCrLf _
                                          & "  `FKInfoBancaireOld` INT(11)," & vbCrLf _
                                          & "  `FKInfoBancaireNew` INT(11)," & vbCrLf _
                                          & "  `FKEmployer` INT(11)," & vbCrLf _
                                          & "  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," & vbCrLf _
                                          & "  PRIMARY KEY (`PKTAFChangeCompte`)" & vbCrLf _
                                          & ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
    End Sub


    ''' <summary>
    ''' Step 24 runs its two helpers in this order.
    ''' </summary>
    Private Sub Changement_1_12_24()
        Call ChangementMaxime_1_12_24()
        Call ChangementDavid_1_12_24()

    End Sub

    ''' <summary>
    ''' Renames AssoAssuCompt.FKGLCode to FKGLFournisseurClient, adds error-tracking columns to
    ''' TacheAutomatique, rewrites the Taxe_Fact filter and OperationFacturation's select and footer
    ''' lists, then creates AssoFactureDocumentDefusion.
    ''' </summary>
    Private Sub ChangementMaxime_1_12_24()
        ' CHANGE renames the column and retypes it as NOT NULL INT(11); the column name passed for
        ' the check is the new one, FKGLFournisseurClient.
        G_DBConnection.AddColumnToTable("AssoAssuCompt", "FKGLFournisseurClient", "ALTER TABLE `AssoAssuCompt` CHANGE `FKGLCode` `FKGLFournisseurClient` INT(11) NOT NULL;", True, "DATABASE()")

        ' Existing rows get InError 0 from the default, while ErrorDate stays NULL until it is
        ' set.
        G_DBConnection.AddColumnToTable("TacheAutomatique", "InError", "ALTER TABLE `TacheAutomatique` ADD COLUMN `InError` TINYINT(1) DEFAULT 0  NULL AFTER `DateExecute`, ADD COLUMN `ErrorDate` DATETIME NULL AFTER `InError`;", True, "DATABASE()")


        ' A row qualifies when its code is DEP, N, R, X or A, it carries tax or is TypePol 'A',
        ' and some amount is nonzero: gross, the four Hon amounts summed with NULL read as 0,
        ' FDMontant, or the tax rate. The company's Tax must also be 'Cabinet', the counterpart of
        ' the 'Assureur' test used in somprodass.
        Dim vNewWhere As String = "((O.`Code` = 'DEP' or O.`Code` = 'N' or O.`Code` = 'R' or O.`Code` = 'X' or O.`Code` = 'A') " & vbCrLf _
                                  & "AND (O.MontantTaxe<>0 or O.TypePol='A')" & vbCrLf _
                                  & "AND (O.MontantBrut<>0 or (IFNULL(O.Honoraire,0)+IFNULL(O.Hon1Montant,0)+IFNULL(O.Hon2Montant,0)+IFNULL(O.Hon3Montant,0))<>0 or O.FDMontant<>0 or O.TauxTaxe<>0)) " & vbCrLf _
                                  & "AND `Ci`.`Tax` = 'Cabinet'"
        ' Only the Where slot of Taxe_Fact is replaced.
        Call UpdateRapportTable.UpdateTable("Taxe_Fact", vNewWhere, UpdateRapportCol.Where)

        ' détaile
        Dim vNewSelectColumn As String = "O.FKClient,	 " & vbCrLf _
                                         & "TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Nom, 	 " & vbCrLf _
                                         & "TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS NomInvert,	 " & vbCrLf _
                                         & "Ci.NomCourtFR as Ci_NomCourtFR,	 " & vbCrLf _
                                         & "Ci.NomCourtEN as Ci_NomCourtEN,	 " & vbCrLf _
                                         & "O.NoIARD,	 " & vbCrLf _
                                         & "O.FkPolice,	 " & vbCrLf _
                                         & "O.NumOperation,	 " & vbCrLf _
                                         & "Cl.DescCourtFR as Cl_DescCourtFR,	 " & vbCrLf _
                                         & "Cl.DescCourtEN as Cl_DescCourtEN,	 " & vbCrLf _
                                         & "O.RaisonDesc,	 " & vbCrLf _
                                         & "O.DateOp,	 " & vbCrLf _
                                         & "O.DateEff,	 " & vbCrLf _
                                         & "O.Code, 	 " & vbCrLf _
                                         & "P.FKStatusPolice,	 " & vbCrLf _
                                         & "O.MontantBrut AS MontantBrut,	 " & vbCrLf _
                                         & "O.MontantBrut AS MontantReel,	 " & vbCrLf _
                                         & "IFNULL(O.Honoraire,0) AS Hon,	 " & vbCrLf _
                                         & "if( NOT (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS FD,	 " & vbCrLf _
                                         & "if( (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS Interets,	 " & vbCrLf _
                                         & "`O`.`MontantComiComp` AS `O_MontantComiComp`,	 " & vbCrLf _
                                         & "`O`.`TauxComiComp`           AS `O_TauxComiComp`,	 " & vbCrLf _
                                         & "`O`.`TauxComiProd`           AS `O_TauxComiProd`,	 " & vbCrLf _
                                         & "`O`.`MontantComiProd` AS `O_MontantComiProd`,	 " & vbCrLf _
                                         & "`O`.`NonTaxable`            AS `O_NonTaxable`,	 " & vbCrLf _
                                         & "`O`.`MontantTaxe` AS `O_MontantTaxe`,	 " & vbCrLf _
                                         & "`O`.`MontantTaxe` AS TaxeReel,	 " & vbCrLf _
                                         & "`O`.`TauxTaxe`             AS `O_TauxTaxe`,	 " & vbCrLf _
                                         & "CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)   AS `E_NomComplet`,	 " & vbCrLf _
                                         & "`LCSC`.`DescFR`             AS `LCSC_DescFR`,	 " & vbCrLf _
                                         & "`LCSC`.`DescEN`             AS `LCSC_DescEN`,	 " & vbCrLf _
                                         & "(IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0)) AS MontantTotal,	 " & vbCrLf _
                                         & "O.Reference," & vbCrLf _
                                         & "O.NoFacture"

        ' FD takes FDMontant plus FDMontantTaxe except for DIV operations with NSF 0, whose sum
        ' goes to Interets instead. For example, a DIV row with NSF 0, 10 and 1.50 shows FD 0 and
        ' Interets 11.50. MontantTotal adds gross, tax, Honoraire and both FD amounts with NULLs
        ' read as 0. MontantBrut and MontantTaxe each appear twice, under different aliases.
        Call UpdateRapportTable.UpdateTable("OperationFacturation", vNewSelectColumn, UpdateRapportCol.SelectColumns)

        ' The footer mirrors the detail list alias for alias. Text columns become '', amounts are
        ' summed, and the three rates are averaged, so each footer rate is a plain mean not
        ' weighted by amount. The DIV/NSF split between FD and Interets is applied row by row
        ' before summing.
        vNewSelectColumn = "'' AS FKClient," & vbCrLf _
                           & "'' AS Nom, " & vbCrLf _
                           & "'' AS NomInvert," & vbCrLf _
                           & "'' AS Ci_NomCourtFR," & vbCrLf _
                           & "'' AS Ci_NomCourtEN," & vbCrLf _
                           & "'' AS NoIARD," & vbCrLf _
                           & "'' AS FkPolice," & vbCrLf _
                           & "'' as NumOperation," & vbCrLf _
                           & "'' AS Cl_DescCourtFR," & vbCrLf _
                           & "'' AS Cl_DescCourtEN," & vbCrLf _
                           & "'' AS RaisonDesc," & vbCrLf _
                           & "'' AS DateOp," & vbCrLf _
                           & "'' AS DateEff," & vbCrLf _
                           & "'' AS Code, " & vbCrLf _
                           & "'' AS FKStatusPolice," & vbCrLf _
                           & "SUM(O.MontantBrut) AS MontantBrut," & vbCrLf _
                           & "SUM(O.MontantBrut) AS MontantReel," & vbCrLf _
                           & "SUM(IFNULL(O.Honoraire,0)) AS Hon," & vbCrLf _
                           & "SUM(IF( NOT (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS FD," & vbCrLf _
                           & "SUM(IF( (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS Interets," & vbCrLf _
                           & "SUM(`O`.`MontantComiComp`) AS `O_MontantComiComp`," & vbCrLf _
                           & "AVG(`O`.`TauxComiComp`)           AS `O_TauxComiComp`," & vbCrLf _
                           & "AVG(`O`.`TauxComiProd`)           AS `O_TauxComiProd`," & vbCrLf _
                           & "SUM(`O`.`MontantComiProd`) AS `O_MontantComiProd`," & vbCrLf _
                           & "SUM(`O`.`NonTaxable`)            AS `O_NonTaxable`," & vbCrLf _
                           & "SUM(`O`.`MontantTaxe`) AS `O_MontantTaxe`," & vbCrLf _
                           & "SUM(`O`.`MontantTaxe`) AS TaxeReel," & vbCrLf _
                           & "AVG(`O`.`TauxTaxe`)             AS `O_TauxTaxe`," & vbCrLf _
                           & "''   AS `E_NomComplet`," & vbCrLf _
                           & "''   AS `LCSC_DescFR`," & vbCrLf _
                           & "''             AS `LCSC_DescEN`," & vbCrLf _
                           & "SUM((IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0))) AS MontantTotal," & vbCrLf _
                           & "'' AS Reference," & vbCrLf _
                           & "'' As NoFacture"


        Call UpdateRapportTable.UpdateTable("OperationFacturation", vNewSelectColumn, UpdateRapportCol.FooterSum)

        ' This link table pairs a four-character Code with FKFileFusionList; only the primary key
        ' is declared, with no other index or foreign key.
        G_DBConnection.CreateTableWhitSql("AssoFactureDocumentDefusion", "CREATE TABLE `AssoFactureDocumentDefusion`(  " & vbCrLf _
                                          & "  `PKAssoFactureDocumentDefusion` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf _
                                          & "  `Code` VARCHAR(4) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf _
                                          & "  `FKFileFusionList` INT(11)," & vbCrLf _
                                          & "  PRIMARY KEY (`PKAssoFactureDocumentDefusion`)" & vbCrLf _
                                          & ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

    End Sub

    ''' <summary>
    ''' Rewrites three exact CodeIBM values in Cies in one batch; each UPDATE matches only the old
    ''' value, so a second run finds no rows and changes nothing.
    ''' </summary>
    Private Sub ChangementDavid_1_12_24()

        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM ='IBM819PRODRU' WHERE CodeIBM ='IMB819PRODRU';" &
                                              "UPDATE Cies SET CodeIBM ='IBM450LANAUD' WHERE CodeIBM ='IMB450LANAUD';" &
                                              "UPDATE Cies SET CodeIBM ='IBM450LESPRA' WHERE CodeIBM ='IMB450LESPRA';")
    End Sub

    ''' <summary>
    ''' Step 30 runs its two helpers in this order.
    ''' </summary>
    Private Sub Changement_1_12_30()
        Call ChangementMaxime_1_12_30()
        Call ChangementIxmelix_1_12_30()
    End Sub


End Module
