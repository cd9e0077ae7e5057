''' <summary>
''' One database loaded from the 1.09 schema and brought up by ChangementBDAll and UpdateSMS, once per
''' test run. The settings use "localhost;port=3308": ChangementBDAll skips the upgrade when CurrentIP
''' holds the tunnel marker "127.0.0.1;port=".
''' </summary>
Public Class UpgradedDb
    ''' <summary>
    ''' Name of the fixture's own database. SchemaDb.Create109 drops and recreates it, so each test
    ''' run starts this fixture from the bare 1.09 schema.
    ''' </summary>
    Public Const Name As String = "t_chg_upgrade"
    Public Const Direct As String = "localhost;port=3308"
    ''' <summary>The schema right after the first run.</summary>
    Public ReadOnly FirstRun As String

    ''' <summary>
    ''' xUnit builds this fixture once and shares it across the UpgradeTests tests. The order
    ''' matters: the schema is loaded first, then the settings and global connection are pointed at
    ''' it, then both upgrade steps run. Only after that is FirstRun taken, so
    ''' SecondRunLeavesSchemaAsItWas compares against the fully upgraded state.
    ''' </summary>
    Public Sub New()
        SchemaDb.Create109(Name)
        ' Create109 returns a connection but does not assign mEvroren.G_DBConnection. Use sets
        ' that global connection, which Snapshot and Scalar read through.
        Use()
        mEvroren.g_Licence.LoadLicence(1)
        ChangementBD.ChangementBDAll()
        ChangementBD.UpdateSMS()
        ' Snapshot reads only columns and routines, not rows. The data later tests insert into
        ' this database therefore does not change what is compared with FirstRun.
        FirstRun = Snapshot()
    End Sub

    ''' <summary>Points the settings and the global connection at this database again.</summary>
    Public Sub Use()
        ' TestDb.Create clears g_Settings and fills it for the last database it made. Setting
        ' these two keys again matters when another test has since created a different database.
        mEvroren.g_Settings("CurrentIP") = Direct
        mEvroren.g_Settings("CurrentDBName") = Name
        mEvroren.G_DBConnection = New cConnectDatabase(Direct, TestDb.User, TestDb.Password, Name, False, 3308)
    End Sub

    ''' <summary>Every column (type, default, null) and every routine (definer, body) of the database, one per line.</summary>
    Public Function Snapshot() As String
        ' Each line is table|column|type|default|nullable. Ordering by the whole string keeps two
        ' snapshots of an unchanged schema identical line for line.
        Dim Lines As New List(Of String)
        ' CONCAT_WS skips NULL arguments. Without the IFNULL, a column with no default would lose
        ' a field, and its nullable flag would slide into the default's place; '~' keeps the field
        ' count fixed.
        For Each r As DataRow In mEvroren.G_DBConnection.GetDataTable("SELECT CONCAT_WS('|', TABLE_NAME, COLUMN_NAME, COLUMN_TYPE, IFNULL(COLUMN_DEFAULT, '~'), IS_NULLABLE) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = DATABASE() ORDER BY 1").Rows
            Lines.Add(r(0).ToString)
        Next
        ' Routines are ordered by name. The definer is part of each line, so recreating a routine
        ' under another definer shows up as a difference.
        For Each r As DataRow In mEvroren.G_DBConnection.GetDataTable("SELECT CONCAT_WS('|', ROUTINE_NAME, DEFINER, ROUTINE_DEFINITION) FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE() ORDER BY ROUTINE_NAME").Rows
            Lines.Add(r(0).ToString)
        Next
        ' Joined with line feeds into one string, so Assert.Equal on two snapshots passes only on
        ' an exact match.
        Return String.Join(vbLf, Lines)
    End Function

    ''' <summary>
    ''' Goes through the global connection. After a test swaps G_DBConnection to another database,
    ''' Scalar queries that database until Use runs again.
    ''' </summary>
    Public Function Scalar(ByVal sSql As String) As Object
        Return mEvroren.G_DBConnection.GetDataScalar(sSql)
    End Function
End Class

''' <summary>The database upgrade from 1.09 and its schema helpers.</summary>
Public Class UpgradeTests
    Implements IClassFixture(Of UpgradedDb)

    Private ReadOnly Db As UpgradedDb

    ''' <summary>
    ''' xUnit creates a new instance for every test. Calling Use here repoints the globals at the
    ''' fixture database before each test, undoing any swap a previous test made.
    ''' </summary>
    Public Sub New(ByVal Db As UpgradedDb)
        Me.Db = Db
        Db.Use()
    End Sub

    <Fact>
    Public Sub UpgradeBringsFreshDatabaseUp()
        ' Tables from 1.10, 1.17, 1.19 and the SMS changes; columns from 1.15 and 1.19; routines from
        ' 1.10, 1.19 and the SMS changes, created with the Licences definer.
        For Each Table In {"DistributionVolume", "DroitUserRapport", "TAF", "SMSConvo", "ClientChangementAdresseFuture"}
            ' Each expected table must appear exactly once in the current schema. The name is
            ' concatenated into the query, so it must contain no quote.
            Assert.Equal(1L, Db.Scalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = '" & Table & "'"))
        Next
        ' The row-value IN matches the three table/column pairs exactly; a count of 3 means all
        ' three columns exist.
        Assert.Equal(3L, Db.Scalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND (TABLE_NAME, COLUMN_NAME) IN (('eDocs','Concilier'), ('Licences','SubUpdate'), ('ConciliationTableLog','UserCompleted'))"))
        ' The definer checked is the test login, TestDb.User with host '%'.
        Assert.Equal(4L, Db.Scalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE() AND DEFINER = 'evroren@%' AND ROUTINE_NAME IN ('SP_V_InfoChequeGL', 'SP_WebAssurerDetailInfo', 'SP_V_SimpleSearch', 'SP_V_SMSAsigned')"))
        ' 1.18 is the last module that writes FinishedUpdateFor (1.19 never does).
        Assert.Equal(1.18D, CDec(Db.Scalar("SELECT FinishedUpdateFor FROM Licences")))
        ' The routines the upgrade leaves: every listed e-mail key is joined, the revenue codes (4000 and up) go to
        ' retained earnings, and a new user is put under the cabinet's producer groups.
        Dim cn = mEvroren.G_DBConnection
        Dim A = cn.Insert("eMail", New Dictionary(Of String, String) From {{"eMail", "a@x.ca"}})
        Dim B = cn.Insert("eMail", New Dictionary(Of String, String) From {{"eMail", "b@x.ca"}})
        ' GetEmailsFormated takes a comma-separated list of eMail keys. For the two rows just
        ' inserted it returns their addresses joined by ';', in the order given.
        Assert.Equal("a@x.ca;b@x.ca", Db.Scalar("SELECT GetEmailsFormated('" & A & "," & B & "')"))
        ' Ledger 77 gets a revenue code 4000 and code 3500 flagged with BenificeNonRep = 1. A 100
        ' operation is posted from code 4000 in June 2020, a year before the balance period.
        cn.ExecuteNonQueryDistant("INSERT INTO GLCode (FKGLGestion, Code, Name, FKTypeCode, BenificeNonRep) VALUES (77, 4000, 'Revenus', 2, 0), (77, 3500, 'BNR', 2, 1);" &
            "INSERT INTO GLOperation (FKGLTransaction, FKCodeSource, FKEmployerFait, Amount, DateEffective, DatePeriode) SELECT 1, PKGLCode, 1, 100, '2020-06-01', '2020-06-01' FROM GLCode WHERE FKGLGestion = 77 AND Code = 4000")
        ' For the 2021 balance, the 2020 revenue of 100 is expected as a credit on code 3500.
        ' Select filters the returned DataTable in memory, and (0) takes its first matching row.
        Assert.Equal(100D, CDec(cn.GetDataTable("CALL SP_V_BalanceVerif('2021-01-01', '77', '', '2021-12-31')", False).Select("Code = 3500")(0)("Credit")))
        ' Cabinet 1 gets a producer group row with FKEmployer -1. SP_NewUserInserted is then
        ' called for user 2.
        cn.ExecuteNonQueryDistant("INSERT INTO DroitProducteurs (FKCabinet, FKSuccursale, FKModule, FKEmployer, Nom) VALUES (1, 1, 1, -1, 'Groupe'); CALL SP_NewUserInserted(1, 2, 'Test')")
        ' The new user 2 must end up as a child (FkEnfant) of that group's parent key -1.
        Assert.Equal(1L, Db.Scalar("SELECT COUNT(*) FROM DroitProducteursRegroupement WHERE FKParent = -1 AND FkEnfant = 2"))
        ' A new module gives the employer who creates it every administrator right, the Excel and employer log ones too.
        cn.ExecuteNonQueryDistant("CALL SP_NewModuleInserted(1, 1, 1, 'NM', '', '')")
        ' MAX(PkModule) picks the module SP_NewModuleInserted just created. The expected '1|1'
        ' means both rights columns were set for employer 1.
        Assert.Equal("1|1", Db.Scalar("SELECT CONCAT_WS('|', `D_Gestion--AdminExcel`, `D_Gestion--LogEmployer`) FROM DroitAdministrateurs WHERE FKEmployer = 1 AND FKModule = (SELECT MAX(PkModule) FROM Modules)"))
        ' A new-business operation on a direct-billed policy, with a fee: its history row shows no debit and no credit.
        Dim Cie = cn.Insert("CieDetails", New Dictionary(Of String, String) From {{"NomCourtFR", "Cie D"}, {"NomCourtEN", "Cie D"}})
        ' Direct-billed ('D') new-business operation on client 3821 with gross 500 and fee 25. Cie
        ' is the key Insert returned for the new insurer row.
        cn.Insert("Operation", New Dictionary(Of String, String) From {{"FKClient", "3821"}, {"FkPolice", "1"}, {"FKCie", Cie}, {"TypePol", "D"}, {"Code", "N"}, {"SousCode", "N"}, {"MontantBrut", "500"}, {"Honoraire", "25"}, {"FDMontant", "0"}})
        Dim History = cn.GetDataTable("CALL SP_V_HistoriqueSomme(3821, '', '', 'GROUP BY O.PkOperation')", False).Rows(0)
        ' DBNull.ToString gives an empty string. '||D' therefore means Debit and Credit are both
        ' empty while TypePol is 'D'.
        Assert.Equal("||D", History("Debit").ToString & "|" & History("Credit").ToString & "|" & History("TypePol").ToString)
        ' Promoter 1 takes 2 % of the premium and 10 % of the commission; its summary counts only the quote of a billed sub-code.
        Dim Promo = cn.Insert("PromoteurPolice", New Dictionary(Of String, String) From {{"FKType", "1"}, {"PourcentDePrime", "2"}, {"PourcentDeComm", "10"}})
        Dim Assure = cn.Insert("Clients", New Dictionary(Of String, String) From {{"Nom", "Promo"}})
        ' Client file 3831 gets a policy whose first promoter is the 2 % / 10 % promoter row just
        ' inserted.
        cn.ExecuteNonQueryDistant("INSERT INTO Polices (FKFicheClient, PoliceNum, FKAssure, FKPromoteurPolice1) VALUES (3831, 1, " & Assure & ", " & Promo & ")")
        ' Two sub-code rows for Q/N, one billed (GroupFacture 1) and one not. Each gets an
        ' operation with premium 1000 and commission 150.
        For Each Billed In {"1", "0"}
            Dim Q = cn.Insert("LstCodeSousCodes", New Dictionary(Of String, String) From {{"Code", "Q"}, {"SousCode", "N"}, {"GroupFacture", Billed}})
            cn.Insert("Operation", New Dictionary(Of String, String) From {{"FKClient", "3831"}, {"FkPolice", "1"}, {"Code", "Q"}, {"SousCode", "N"}, {"FKCodeSousCode", Q}, {"MontantBrut", "1000"}, {"MontantComiComp", "150"}})
        Next
        ' The report's stored SelectColumns and Tables are combined into one query, with its {0}
        ' placeholder replaced by the client filter.
        Dim Som = cn.GetDataTable("SELECT " & Db.Scalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'SomPromoCommUn'").ToString & " FROM " & Db.Scalar("SELECT Tables FROM Rapports WHERE Ident = 'SomPromoCommUn'").ToString.Replace("{0}", "O.FKClient = 3831"), False).Rows(0)
        ' Only the billed operation counts: NbOper 1, and Total = 2 % of 1000 (20) plus 10 % of
        ' 150 (15) = 35.00. Counting both would give 2 and 70.00.
        Assert.Equal("1|35.00", Som("NbOper").ToString & "|" & Som("Total").ToString)
    End Sub

    ''' <summary>
    ''' The method is private and shared, so it is reached through reflection with NonPublic and
    ''' Static flags and invoked with no target.
    ''' </summary>
    <Fact>
    Public Sub ConvictionsFilledPerDriver()
        ' Two drivers of one policy, each with his own convictions: each gets only his.
        Dim cn = mEvroren.G_DBConnection
        cn.ExecuteNonQueryDistant("INSERT INTO AutoConducteurs (FKFicheClient, NoPolice, DlSequence, NoCond) VALUES (3801, 1, 1, '1'), (3801, 1, 1, '2');" &
            "INSERT INTO AutoConducteurCondamnation (FKFicheClient, NoPolice, DlSequence, NoCond, `Code`, DateCondam) VALUES (3801, 1, 1, '1', 'A1', '2019-01-01'), (3801, 1, 1, '2', 'B1', '2019-02-02'), (3801, 1, 1, '2', 'B2', '2019-03-03')")
        GetType(ChangementBD).GetMethod("FillMissingCondemnationInConducteur", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
        ' Driver 1 has one conviction, A1. IFNULL turns the empty second slot into '' so the
        ' result reads 'A1|'.
        Assert.Equal("A1|", Db.Scalar("SELECT CONCAT_WS('|', CodeCondam1, IFNULL(CodeCondam2, '')) FROM AutoConducteurs WHERE FKFicheClient = 3801 AND NoCond = '1'"))
        ' LEAST and GREATEST sort the two slots, so the assertion holds whichever slot B1 or B2
        ' landed in.
        Assert.Equal("B1|B2", Db.Scalar("SELECT CONCAT_WS('|', LEAST(CodeCondam1, CodeCondam2), GREATEST(CodeCondam1, CodeCondam2)) FROM AutoConducteurs WHERE FKFicheClient = 3801 AND NoCond = '2'"))
    End Sub

    ''' <summary>
    ''' Both fee slots hold 25 of the same type. Each procedure's grouped sum must be 25 + 25 = 50;
    ''' a result of 25 would mean one slot was lost.
    ''' </summary>
    <Fact>
    Public Sub CollectedFeesCountEachSlot()
        ' One operation whose first two fee slots hold the same type and amount: both are counted.
        Dim cn = mEvroren.G_DBConnection
        Dim Code = cn.Insert("LstCodeSousCodes", New Dictionary(Of String, String) From {{"Code", "ZZ"}, {"SousCode", "Z"}, {"GroupEncaisser", "1"}, {"GroupFacture", "1"}})
        Dim Hon = cn.Insert("HonoraireTypes", New Dictionary(Of String, String) From {{"DescFR", "Essai"}, {"DescEN", "Test"}})
        cn.ExecuteNonQueryDistant("INSERT INTO FicheClient (PKFicheClient) VALUES (3802);" &
            "INSERT INTO Polices (FKFicheClient, PoliceNum) VALUES (3802, 1);" &
            "INSERT INTO Operation (FKClient, FkPolice, FKCodeSousCode, Hon1Montant, Hon1Type, Hon2Montant, Hon2Type) VALUES (3802, 1, " & Code & ", 25, " & Hon & ", 25, " & Hon & ")")
        For Each Procedure In {"SP_V_SommaireHonoraireEncaisse", "SP_V_SommaireHonoraire"}
            ' The four string arguments are the WHERE, an empty second clause, the select list and
            ' the GROUP BY. Grouping by policy and type puts both slots in one row.
            Dim Rows = cn.GetDataTable("CALL " & Procedure & "('WHERE P.FKFicheClient = 3802', '', 'PoliceNum, SUM(OperationSplited.Montant) AS Montant', 'GROUP BY PoliceNum, `Type`')", False)
            Assert.Equal(50D, CDec(Rows.Rows(0)("Montant")))
        Next
    End Sub

    ''' <summary>
    ''' Running both upgrade steps a second time on the already upgraded fixture must leave every
    ''' column and routine exactly as FirstRun recorded them.
    ''' </summary>
    <Fact>
    Public Sub SecondRunLeavesSchemaAsItWas()
        ChangementBD.ChangementBDAll()
        ChangementBD.UpdateSMS()
        Assert.Equal(Db.FirstRun, Db.Snapshot())
    End Sub

    <Fact>
    Public Sub QuoteReportNamesTheProducerWhoSold()
        ' A quote made by employer 1 and sold as a new policy by employer 2, on a client file no other test uses.
        Dim cn = mEvroren.G_DBConnection
        ' Client file 3811 holds a quote by producer 1 and a new-business operation by producer 2
        ' on the same policy.
        cn.ExecuteNonQueryDistant("INSERT INTO Polices (FKFicheClient, PoliceNum, PrimeTotal) VALUES (3811, 1, 900);" &
            "INSERT INTO Operation (FKClient, FkPolice, Code, SousCode, PkProducteur, MontantBrut) VALUES (3811, 1, 'Q', '', 1, 0), (3811, 1, 'N', 'A', 2, 900)")
        Dim R = cn.GetDataTable("SELECT SelectColumns, Tables, `Where` FROM Rapports WHERE Ident = 'QuoteVenduOuPas'", False).Rows(0)
        ' Built from the report's stored select list, tables and Where, narrowed to client 3811.
        ' The first row is expected to name producer 1 as quoter and producer 2 as seller.
        Dim Quote = cn.GetDataTable("SELECT " & R("SelectColumns").ToString & " FROM " & R("Tables").ToString & " WHERE " & R("Where").ToString & " AND O.FKClient = 3811", False).Rows(0)
        Assert.Equal("Tache Automatique|Test Utilisateur", Quote("NomProdQuote").ToString & "|" & Quote("NomProdVendeur").ToString)
    End Sub

    <Fact>
    Public Sub UpgradeOfSeededDatabaseKeepsReportsAndStatuses()
        ' A 1.09 database that already holds the sales journal, the three commission statuses and an operation in error.
        Dim cn = SchemaDb.Create109("t_chg_seeded")
        ' Seeds the sales journal report and statuses N, E and P with keys 1 to 3. The operation
        ' on client 1 is already in status 2 (E) before the upgrade.
        cn.ExecuteNonQueryDistant("INSERT INTO Rapports (FKCabinet, Ident, DescFR, Actif) VALUES (0, 'JournalVente', 'Journal des ventes', 1);" &
            "INSERT INTO LstCommissionPaye (PKLstCommissionPaye, Code) VALUES (1, 'N'), (2, 'E'), (3, 'P');" &
            "INSERT INTO Operation (FKClient, FKLstCommissionPaye) VALUES (1, 2)")
        mEvroren.G_DBConnection = cn
        ChangementBD.ChangementBDAll()

        ' An operation put in error through the status's SET fragment gets the flags the upgrade gave the one already in error.
        Dim Op = cn.Insert("Operation", New Dictionary(Of String, String) From {{"FKClient", "2"}, {"FKLstCommissionPaye", "1"}})
        ' The fragment stored in SetText for status 2 is spliced after 'FKLstCommissionPaye = 2,'.
        ' It must therefore be a valid list of column assignments.
        cn.ExecuteNonQueryDistant("UPDATE Operation SET FKLstCommissionPaye = 2, " & cn.GetDataScalar("SELECT SetText FROM LstCommissionPaye WHERE PKLstCommissionPaye = 2").ToString & " WHERE PkOperation = " & Op)
        ' The operation that was in error before the upgrade has ConcilErreur 1 and Concilier 0.
        Assert.Equal("1|0", cn.GetDataScalar("SELECT CONCAT_WS('|', ConcilErreur, Concilier) FROM Operation WHERE FKClient = 1"))
        ' The operation moved to error afterwards through SetText must carry the same two flags.
        Assert.Equal("1|0", cn.GetDataScalar("SELECT CONCAT_WS('|', ConcilErreur, Concilier) FROM Operation WHERE PkOperation = " & Op))

        ' A sales invoice with one operation from one account to another: its header and both account lines
        ' carry the journal entry under Ref and the transaction under NoTransaction.
        Dim Invoice = cn.Insert("GLInvoice", New Dictionary(Of String, String) From {{"FKGLGestion", "38"}, {"FKInvoiceType", "1"}, {"Numero", "F1"}, {"InHouse", "0"}})
        Dim Trans = cn.Insert("GLTransaction", New Dictionary(Of String, String) From {{"FKGLGestion", "38"}, {"FKGLInvoice", Invoice.ToString}, {"FKGLTransactionType", "1"}, {"Source", "Vente"}})
        ' Ledger 38 gets codes 1100 then 4000. MIN and MAX of their keys make the 100 operation
        ' run from the 1100 account to the 4000 account, with journal entry J7.
        cn.ExecuteNonQueryDistant("INSERT INTO GLCode (FKGLGestion, Code, Name, FKTypeCode) VALUES (38, 1100, 'Clients', 1), (38, 4000, 'Ventes', 2);" &
            "INSERT INTO GLOperation (FKGLTransaction, FKCodeSource, FKCodeDestination, FKEmployerFait, Amount, DateEffective, DatePeriode, EntreeJournal) SELECT " & Trans & ", MIN(PKGLCode), MAX(PKGLCode), 1, 100, '2024-03-05', '2024-03-05', 'J7' FROM GLCode WHERE FKGLGestion = 38")
        Dim R = cn.GetDataTable("SELECT SelectColumns, Tables FROM Rapports WHERE Ident = 'JournalVente'", False).Rows(0)
        Dim Lines As New List(Of String)
        ' The report's Tables text has two placeholders: {0} takes the period filter and {1} the
        ' invoice filter.
        For Each Line As DataRow In cn.GetDataTable("SELECT " & R("SelectColumns").ToString & " FROM " & String.Format(R("Tables").ToString, "DatePeriode BETWEEN '2024-03-01' AND '2024-03-31'", "GI.FKInvoiceType = 1 AND GI.FKGLGestion = 38"), False).Rows
            Lines.Add(Line("Ref").ToString & "|" & Line("NoTransaction").ToString)
        Next
        ' Three rows are expected, the invoice header plus both account lines, each reading J7 and
        ' the transaction key.
        Assert.Equal("J7|" & Trans & ",J7|" & Trans & ",J7|" & Trans, String.Join(",", Lines))
    End Sub

    <Fact>
    Public Sub DueAddressChangeAppliedToClientAndCoClients()
        Dim cn = mEvroren.G_DBConnection
        ' The same dictionary is reused and changed between inserts. This gives a principal and a
        ' co-client (SameAsPrinc 1) on file 900, and an unrelated principal on file 901, all at
        ' the old address.
        Dim Old As New Dictionary(Of String, String) From {{"FKFicheClient", "900"}, {"Rue", "1 rue Ancienne"}, {"App", "3"}, {"Ville", "Québec"}, {"Province", "QC"}, {"CodePostal", "G1A 1A1"}}
        Old("FKRelIndividu") = "1" : Old("SameAsPrinc") = "0"
        Dim Princ = cn.Insert("Clients", Old)
        Old("FKRelIndividu") = "2" : Old("SameAsPrinc") = "1"
        Dim CoClient = cn.Insert("Clients", Old)
        Old("FKFicheClient") = "901" : Old("FKRelIndividu") = "1" : Old("SameAsPrinc") = "0"
        Dim Other = cn.Insert("Clients", Old)
        ' Dated yesterday with status ToChange, so the change is already due when the upgrade
        ' runs.
        Dim Change = cn.Insert("ClientChangementAdresseFuture", New Dictionary(Of String, String) From {
            {"FKClient", Princ}, {"Rue", "2 rue Nouvelle"}, {"App", ""}, {"Ville", "Lévis"}, {"Province", "QC"}, {"CodePostal", "G6V 1A1"},
            {"DateChangement", Today.AddDays(-1).ToString("yyyy-MM-dd")}, {"Statut", "ToChange"}})

        ' Besides the schema, this call applies due address changes.
        ChangementBD.ChangementBDAll()

        Assert.Equal("2 rue Nouvelle|Lévis|G6V 1A1", Db.Scalar("SELECT CONCAT_WS('|', Rue, Ville, CodePostal) FROM Clients WHERE PKClient = " & Princ))
        ' The co-client on the same file follows the principal to the new address.
        Assert.Equal("2 rue Nouvelle|Lévis|G6V 1A1", Db.Scalar("SELECT CONCAT_WS('|', Rue, Ville, CodePostal) FROM Clients WHERE PKClient = " & CoClient))
        ' The principal of file 901 shares the old address but is not part of the change, so it
        ' stays put.
        Assert.Equal("1 rue Ancienne", Db.Scalar("SELECT Rue FROM Clients WHERE PKClient = " & Other))
        ' Both moved clients get an old-address record tied to the change, including the apartment
        ' '3' that the new address drops.
        Assert.Equal(Princ & "," & CoClient, Db.Scalar("SELECT GROUP_CONCAT(FKClient ORDER BY FKClient) FROM ClientOldAdress WHERE Rue = '1 rue Ancienne' AND App = '3' AND FKClientChangementAdresseFuture = " & Change))
        ' The change is marked Applied, with employer 1 recorded as modifier.
        Assert.Equal("Applied|1", Db.Scalar("SELECT CONCAT_WS('|', Statut, FKEmployerModif) FROM ClientChangementAdresseFuture WHERE PKClientChangementAdresseFuture = " & Change))
    End Sub

    <Fact>
    Public Sub DailyCommissionReportAddedOnce()
        ' Counts rows per Ident and lists them in Ident order. A missing report drops out of the
        ' string, and a duplicate shows n = 2.
        Dim Count = "SELECT GROUP_CONCAT(CONCAT(Ident, ':', n) ORDER BY Ident) FROM (SELECT Ident, COUNT(*) AS n FROM Rapports WHERE Ident IN ('CommJournalier', 'SomCommJournalier') GROUP BY Ident) AS R"
        Assert.Equal("CommJournalier:1,SomCommJournalier:1", Db.Scalar(Count))
        ' A further run must not add either report again.
        ChangementBD.ChangementBDAll()
        Assert.Equal("CommJournalier:1,SomCommJournalier:1", Db.Scalar(Count))
    End Sub

    <Fact>
    Public Sub PersonalVsCommercialKeepsOperationsWithoutInsurerOutOfTotal()
        ' One operation of an insurer in a regroupement, one whose insurer is missing, run as the report runs its Tables.
        Dim cn = mEvroren.G_DBConnection
        ' Both operations below use this sub-code, so the report filter on it selects exactly
        ' these two.
        Dim Code = cn.Insert("LstCodeSousCodes", New Dictionary(Of String, String) From {{"Code", "P"}, {"SousCode", "Z"}, {"GroupFacture", "1"}})
        Dim Cie = cn.Insert("CieDetails", New Dictionary(Of String, String) From {{"NomLongFR", "Assureur A"}, {"NomLongEN", "Insurer A"}, {"FKRegroupementDeCies", "9017"}})
        cn.Insert("Operation", New Dictionary(Of String, String) From {{"FKCie", Cie}, {"FKCodeSousCode", Code}, {"MontantBrut", "300"}, {"MontantComiComp", "30"}})
        ' FKCie 0 points at no insurer row, so this operation appears under a NULL insurer name.
        cn.Insert("Operation", New Dictionary(Of String, String) From {{"FKCie", "0"}, {"FKCodeSousCode", Code}, {"MontantBrut", "100"}, {"MontantComiComp", "10"}})

        ' The report's Tables text is run on its own as the whole query, with {0} replaced by the
        ' sub-code filter.
        Dim Report = cn.GetDataTable(CStr(Db.Scalar("SELECT Tables FROM Rapports WHERE Ident = 'PersoComm'")).Replace("{0}", "O.FKCodeSousCode = " & Code))

        ' One row for Assureur A, one for the missing insurer, and one Total row.
        Assert.Equal(3, Report.Rows.Count)
        Dim Total = Assert.Single(Report.Select("Ci_NomLongFR = 'Total'"))
        ' Total premium 300 + 100 = 400, reported as 100 %.
        Assert.Equal(400D, CDec(Total("MontantPrime")))
        Assert.Equal(100D, CDec(Total("PourcentPrime")))
        ' Assureur A's share is 300 / 400 = 75 %.
        Assert.Equal(75D, CDec(Report.Select("Ci_NomLongFR = 'Assureur A'")(0)("PourcentPrime")))
        ' The insurer-less row's commission share is 10 / 40 = 25 %.
        Assert.Equal(25D, CDec(Assert.Single(Report.Select("Ci_NomLongFR IS NULL"))("PourcentComm")))
    End Sub

    <Fact>
    Public Sub AddColumnAndCreateTableRunOnlyOnce()
        Dim cn = SchemaDb.Create109("t_chg_helpers")
        mEvroren.G_DBConnection = cn
        ' True when the table was created. The second call returns False and its SQL is not run,
        ' so table Autre never appears in the column list checked below.
        Assert.True(cn.CreateTableWhitSql("Essai", "CREATE TABLE Essai (PKEssai INT AUTO_INCREMENT PRIMARY KEY)"))
        Assert.False(cn.CreateTableWhitSql("Essai", "CREATE TABLE Autre (PKAutre INT)"))
        cn.ExecuteNonQueryDistant("INSERT INTO Versions (Nom, `Version`) VALUES ('Essai', '1')")

        cn.AddColumnToTable("Essai", "Nom", "ALTER TABLE Essai ADD COLUMN Nom VARCHAR(50)")
        ' Column Nom already exists, so this call's SQL, which would add Nom2, is not run.
        cn.AddColumnToTable("Essai", "Nom", "ALTER TABLE Essai ADD COLUMN Nom2 VARCHAR(50)")

        Assert.Equal("PKEssai,Nom", cn.GetDataScalar("SELECT GROUP_CONCAT(COLUMN_NAME ORDER BY ORDINAL_POSITION) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME IN ('Essai', 'Autre')"))
        ' The seeded Versions row for Essai reads '11' after the helper calls.
        Assert.Equal("11", cn.GetDataScalar("SELECT `Version` FROM Versions WHERE Nom = 'Essai'"))
    End Sub

    <Fact>
    Public Sub GenerateRoutineDictioCreatesThenReplaces()
        Dim cn = SchemaDb.Create109("t_chg_routines")
        mEvroren.G_DBConnection = cn
        ' Routine is a value type: its fields are set without New, and the dictionary stores a
        ' copy.
        Dim r As mEvroren.Routine
        r.RoutineType = e_RoutineType.Fonction
        r.RoutineVariables = "(a INT) RETURNS INT"
        r.RoutineDefinition = "BEGIN RETURN a + 1; END"
        Dim Dictio As New Dictionary(Of String, mEvroren.Routine) From {{"fctEssai", r}}
        ' The function is created under the test login as definer. fctEssai(1) then returns 1 + 1
        ' = 2.
        cn.GenerateRoutineDictio(Dictio)
        Assert.Equal("2|evroren@%", cn.GetDataScalar("SELECT CONCAT_WS('|', fctEssai(1), (SELECT DEFINER FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE() AND ROUTINE_NAME = 'fctEssai'))"))

        r.RoutineDefinition = "BEGIN RETURN a + 2; END"
        ' Because the dictionary holds a copy of the structure, the changed r must be stored again
        ' before the second call.
        Dictio("fctEssai") = r
        cn.GenerateRoutineDictio(Dictio)
        ' The existing fctEssai is replaced, not skipped: 1 + 2 = 3.
        Assert.Equal(3L, cn.GetDataScalar("SELECT fctEssai(1)"))

        ' The deposit step's amount: a direct-billed collection counts in full, a direct-billed renewal its fees only.
        GetType(ChangementBD).GetMethod("ChangementStoredProc_Acompte", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
        ' ChangementStoredProc_Acompte fills this private shared dictionary rather than creating
        ' routines itself.
        Dim Acompte = CType(GetType(ChangementBD).GetField("dictioRoutine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Dictionary(Of String, mEvroren.Routine))
        ' Clearing the shared dictionary after use keeps its entries from being carried into later
        ' calls that read it.
        cn.GenerateRoutineDictio(Acompte) : Acompte.Clear()
        ' The direct-billed collection ('E') counts 100 + 9 + 10 + 5 = 124. The direct-billed
        ' renewal ('R') counts only the fees 10 + 5 = 15.
        Assert.Equal("124.00|15.00", cn.GetDataScalar("SELECT CONCAT_WS('|', CalculateAmount('D', 'E', 100, 9, 10, 5), CalculateAmount('D', 'R', 100, 9, 10, 5))"))
    End Sub
End Class
