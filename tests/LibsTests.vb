''' <summary>005_Libs' downloads, uploads, accounting and policy operations, through the library's own calls.</summary>
Public Class LibsTests

    ''' <summary>A 240-character CSIO record: the tag and length, then text at 1-based columns.</summary>
    Private Shared Function Record(ByVal TagLength As String, ByVal ParamArray Fields() As Object) As String
        ' Pads the tag and length text to the full 240 characters.
        Dim r As Char() = TagLength.PadRight(240).ToCharArray
        ' Fields come in pairs: a 1-based column, then the text placed there. For example, 31 and
        ' "POL-1" put P at index 30.
        For i = 0 To Fields.Length - 1 Step 2
            Dim Text As String = CStr(Fields(i + 1))
            ' CopyTo overwrites characters in place. Text running past column 240 would throw.
            Text.CopyTo(0, r, CInt(Fields(i)) - 1, Text.Length)
        Next
        Return New String(r)
    End Function

    Private Shared Function Message(ByVal Police As String, ByVal Nom As String) As String
        ' One message: a 161-character header, a transaction record with line of business and
        ' transaction code, the insured's name at column 32, the policy number at 31 with agent
        ' code BPI7 at 56, then the trailer.
        Return Record("1MHG161", 11, "IBM519ECMU01", 29, "IBM450MAURIC", 47, "AG01") &
               Record("2TRG240", 26, "APV", 31, "NBS", 168, "001") &
               Record("5BIS240", 32, Nom) &
               Record("5BPI240", 31, Police, 56, "BPI7") &
               Record("3MTG240")
    End Function

    <Fact>
    Public Sub ImporterDossier_PlainAndPackedFilesGiveDownloadsRows()
        mEvroren.G_DBConnection = SchemaDb.Create("t_libs_dl")
        Dim Folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Dim Cie = Directory.CreateDirectory(Path.Combine(Folder, "Cie")).FullName
        File.WriteAllText(Path.Combine(Cie, "a.dat"), Message("POL-1", "Tremblay Jean"))
        ' Run-length packed: 0x1D, two hex digits for the count, then the character.
        Dim Packed = Message("POL-2", "Roy Marie").Replace(New String(" "c, 40), Chr(&H1D) & "28 ")
        ' Checks that the message really had a run of 40 spaces. Without one, the packed file
        ' would be plain and the unpacking path untested.
        Assert.Contains(ChrW(&H1D).ToString, Packed)
        File.WriteAllText(Path.Combine(Cie, "b.dat"), Packed)

        ' Files are read from one subfolder per insurer. Each file gives one Downloads row.
        Assert.True(Libs.DownloadImportFichier.ImporterDossier(Folder))

        Dim dt = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM Downloads ORDER BY NoPolice")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("POL-1", dt(0)("NoPolice"))
        Assert.Equal("Tremblay Jean", dt(0)("NomClient"))
        Assert.Equal("POL-2", dt(1)("NoPolice"))
        Assert.Equal("Roy Marie", dt(1)("NomClient"))
        For Each Row As DataRow In dt.Rows
            Assert.Equal(CInt(Libs.cDownload.eDownloadStatus.JamaisTraitee), CInt(Row("Statut")))
            Assert.Equal("A_Envoyer", Row("EnvoyerStatus"))
            Assert.Equal("IBM519ECMU01", Row("AddrOrigin"))
            Assert.Equal("APV", Row("LOBCode"))
            Assert.Equal("BPI7", Row("CodeAgentBPI"))
        Next
        ' Imported files leave the insurer folder and are kept under BACK with a .bak extension,
        ' one for each file read.
        Assert.Empty(Directory.GetFiles(Cie, "*.dat"))
        Assert.Equal(2, Directory.GetFiles(Path.Combine(Cie, "BACK"), "*.bak").Length)
    End Sub

    Private Shared Function Habitation(ByVal Cbpur As String, ByVal EffDt As String, ByVal Pleine As String, ByVal Courante As String, Optional ByVal Police As String = "H-100", Optional ByVal Cie As String = "ECMU") As String
        ' The header record is cut to 161 characters because its tag gives that length. The full
        ' and current premiums go at columns 112 and 124 as twelve characters, with two implied
        ' decimals and a trailing sign.
        Return Record("1MHG161", 11, "IBM519ECMU01", 29, "BROKER1").Substring(0, 161) &
               Record("2TRG240", 26, "HABL", 161, EffDt, 168, Cbpur) &
               Record("5BIS240", 31, "I", 40, "Tremblay", 67, "Jean") & Record("9BIS240", 31, "123 rue Principale", 121, "Montreal", 151, "QC") &
               Record("5BPI240", 31, Police, 66, Cie, 81, "C60101", 87, "C70101", 112, Pleine, 124, Courante, 139, "A", 142, "F") &
               Record("3MTG240")
    End Function

    ''' <summary>An insurer (code ECMU, agency billing) with its download settings, a home genre and the client profile.</summary>
    Private Shared Sub Assureur()
        ' The insurer ECMU is key 1. DownloadConfig sets default producer 2 for it, the genre is
        ' class P, and reason D/- is filed for download operations.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Cies (PKCie, Code, NomLongFR) VALUES (1, 'ECMU', 'Assureur');" &
            "INSERT INTO CieDetails (PKCieDetail, FKCie, FKCabinet, FKSuccursale, FKMode, Active, TauxAuto, TauxHabit, TauxCom, Tax, EstTaxable, NomLongFR) VALUES (1, 1, 1, 1, 1, 1, 10, 15, 12, 'QC', 1, 'Assureur');" &
            "INSERT INTO DownloadConfig (FKCieDetail, RIIRenvers, FKProdDefaut) VALUES (1, 0, 2);" &
            "INSERT INTO Genres (PKGenre, FKCabinet, Classe, CodeCSIO, TauxTaxe, CustomOrder, Active) VALUES (1, 1, 'P', '', 9, 1, 1);" &
            "INSERT INTO Profils (FKCabinet, DescFR, CustomOrder) VALUES (1, 'Client', 1);" &
            "INSERT INTO OperRaisons (Code, SousCode, DescFR, DescEN) VALUES ('D', '-', 'Téléchargement', 'Download');")
    End Sub

    <Fact>
    Public Sub MessageFromMailboxIsImportedAndApplied()
        mEvroren.G_DBConnection = SchemaDb.Create("t_libs_csio")
        Assureur()
        ' The mailbox listens on this fixed local port. The setting sends the connection code to
        ' the same URL.
        Dim Url = "http://127.0.0.1:18731/v1/MessageServices.aspx"
        mEvroren.g_Settings("CSIOMessageServiceURL") = Url
        Dim Entrepot = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName
        Dim Journal = Path.Combine(Entrepot, "csio.log")
        Dim Courtier As New cEmployee With {.ID = 2}
        ' Each firm has its own profile C; the applied client file takes its own firm's.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Profils (FKCabinet, Code, DescFR) VALUES (2, 'C', 'Actif'), (1, 'C', 'Actif')")
        Using Boite As New CsioMailbox(Url)
            Boite.AddAccount("ce0003b@broker.edi.csio.com", "cie")
            Boite.AddAccount("BROKER1", "cour&<tier")
            ' The first download is new business at 1200. The second is a change whose full
            ' premium is 1300 and current premium 100. It raises the policy to 1300 and bills only
            ' the 100.
            For Each Texte In {Habitation("NBS", "C60101", "00000120000+", "00000120000+"), Habitation("PCH", "C60601", "00000130000+", "00000010000+")}
                Dim Fichier = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".txt")
                File.WriteAllText(Fichier, Texte)
                Using Cie As New Libs.CSIOConnection("ce0003b@broker.edi.csio.com", "cie", Entrepot, Journal, Nothing, Nothing)
                    Assert.True(Cie.Connect())
                    Assert.True(Cie.SendTestEmail("BROKER1", New List(Of FileInfo) From {New FileInfo(Fichier)}))
                End Using
                Using Broker As New Libs.CSIOConnection("BROKER1", "cour&<tier", Entrepot, Journal, Nothing, Nothing)
                    Assert.True(Broker.Connect())
                    ' Reading the list with True removes what it returns, so the second call finds
                    ' nothing.
                    Assert.Single(Broker.GetListEmail(True))
                    Assert.Empty(Broker.GetListEmail(True))
                End Using
                Assert.True(Libs.DownloadImportFichier.ImporterDossier(Entrepot))
                ' TraiterDownloads returns how many downloads it applied, one for each message in
                ' this loop.
                Assert.Equal(1, Libs.Download.ModuleDownload.TraiterDownloads(Courtier, True))
            Next
        End Using

        Dim Db = mEvroren.G_DBConnection
        ' Both downloads end with status 2 after being applied.
        Assert.Equal(2, CInt(Db.GetDataScalar("SELECT COUNT(*) FROM Downloads WHERE Statut=2")))
        Assert.Equal("Tremblay", Db.GetDataScalar("SELECT C.Nom FROM FicheClient F JOIN Clients C ON C.PKClient = F.FKClient"))
        Assert.Equal("1 C", Db.GetDataScalar("SELECT CONCAT(P.FKCabinet, ' ', P.Code) FROM FicheClient F JOIN Profils P ON P.PKProfil = F.FKProfil"))
        Dim Pol = Db.GetDataTable("SELECT * FROM Polices")
        Assert.Equal(1, Pol.Rows.Count)
        Assert.Equal("H-100", Pol(0)("NoPolice"))
        ' The policy amount is the full premium of the latest download, 1300, not the sum of the
        ' two.
        Assert.Equal(1300D, CDec(Pol(0)("Montant")))
        ' Each download adds its own HabiProp row for the policy, so there are two.
        Assert.Equal(2, CInt(Db.GetDataScalar("SELECT COUNT(*) FROM HabiProp WHERE NoPolice=" & Pol(0)("PoliceNum"))))
        Dim Oper = Db.GetDataTable("SELECT Code, MontantBrut FROM Operation WHERE MontantBrut<>0 ORDER BY PkOperation")
        Assert.Equal({"N", "A"}, Oper.Rows.Cast(Of DataRow).Select(Function(r) r("Code").ToString))
        ' New business bills its 1200. The change bills its current premium of 100.
        Assert.Equal({1200D, 100D}, Oper.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("MontantBrut"))))
    End Sub

    ''' <summary>A new database and the accounting connection to it.</summary>
    Private Shared Function Comptabilite(ByVal Name As String) As Libs.cConnectDatabaseForComptabilite
        mEvroren.G_DBConnection = SchemaDb.Create(Name)
        ' The accounting connection is separate from G_DBConnection but opens the same new
        ' database.
        Dim Cn As New Libs.cConnectDatabaseForComptabilite(TestDb.Host, TestDb.User, TestDb.Password, Name)
        Return Cn
    End Function

    <Fact>
    Public Sub EntrySavedInJournalAndBalanceSheetThenReversed()
        Dim Cn = Comptabilite("t_libs_gl")
        ' Codes 1010 and 2010 are ordinary accounts and 1020 is a bank account. Invoice 1 exists
        ' for the purchase transaction to reference.
        Cn.ExecuteNonQueryDistant("INSERT INTO GLCode (PKGLCode, FKGLGestion, Code, Name, FKTypeCode, IsBankAccount) VALUES (1, 1, 1010, 'Fournitures', 4, 0), (2, 1, 2010, 'Fournisseurs', 4, 0), (3, 1, 1020, 'Banque', 4, 1);" &
                                  "INSERT INTO GLCodeGroupTotal VALUES (1, 1), (2, 2); INSERT INTO GLInvoice (PKGLInvoice) VALUES (1);")
        Dim User As New cEmployee With {.ID = 2}
        Dim Achat As New Libs.GLTransaction With {.Source = "Test", .Remarque = "Achat", .FKGLGestion = 1, .FKGLInvoice = 1, .FKGLTransactionType = 1, .Montant = 500}
        Cn.Insert(Achat)
        ' Moves 500 from Fournisseurs (2) into Fournitures (1), dated today.
        Dim Entree As New Libs.GLOperation(Achat.PKGLTransaction.Value, User.ID) With {.FKCodeSource = 2, .FKCodeDestination = 1, .Amount = 500, .Description = "Papeterie", .DateEffective = Today}
        Dim Id = Cn.Save(Entree)
        ' Regenerates the balance sheet on each call. The window from yesterday to two days ahead
        ' includes entries dated today.
        Dim TotalActif = Function() Libs.GLBilan.Generate(Today.AddDays(-1), Today.AddDays(2), User.ID, 1, Cn).Select("Name = 'Total actif'")(0)("Total")
        Assert.Equal(500D, CDec(TotalActif()))
        ' A new transaction has itself as its ancestor.
        Assert.Equal(Achat.PKGLTransaction, CInt(Cn.GetDataScalar("SELECT FKGLTransactionAncestor FROM GLTransaction")))
        Dim Journal = Libs.GLJournalDesAchats.Generate(Today.AddDays(-1), Today.AddDays(2), 1, Cn)
        Assert.Equal({"Achat", "Fournisseurs", "Fournitures"}, Journal.Rows.Cast(Of DataRow).Select(Function(r) r("Nom").ToString))
        ' The purchase journal lists the transaction line, then both accounts. Only the
        ' Fournisseurs line carries the 500 debit.
        Assert.Equal({0D, 500D, 0D}, Journal.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Debit"))))

        Dim Renv As New Libs.GLTransaction With {.Source = "Test", .Remarque = "Renversement", .FKGLTransactionType = 1}
        Cn.Insert(Renv)
        ' Reverse writes a new operation with the opposite amount in the reversal transaction. It
        ' marks the original's RenverseBy with the new key.
        Dim Contre = Libs.GLOperation.Reverse(Id, Renv.PKGLTransaction.Value, Cn, User)
        Assert.Equal(-500D, CDec(Cn.GetDataScalar("SELECT Amount FROM GLOperation WHERE PKGLOperation=" & Contre)))
        Assert.Equal(Contre, CInt(Cn.GetDataScalar("SELECT RenverseBy FROM GLOperation WHERE PKGLOperation=" & Id)))
        Assert.Equal(0D, CDec(TotalActif()))
        ' An entry already reversed is not reversed again.
        Assert.Null(Libs.GLOperation.Reverse(Id, Renv.PKGLTransaction.Value, Cn, User))
        ' A return of 100 out of the supplies, which already have two entries in: each counts once.
        Cn.Save(New Libs.GLOperation(Achat.PKGLTransaction.Value, User.ID) With {.FKCodeSource = 1, .FKCodeDestination = 2, .Amount = 100, .Description = "Retour", .DateEffective = Today})
        ' The total moves from 0 after the reversal to 0 − 100 = −100.
        Assert.Equal(-100D, CDec(TotalActif()))
        ' The sales tax summary of a month: October 2013 has 50 of tax charged on its last day, afternoon, less 5 paid; November has 20.
        Cn.ExecuteNonQueryDistant("INSERT INTO GLCode (PKGLCode, FKGLGestion, Code, Name, FKTypeCode, FKCode) VALUES (56, 1, 2300, 'TPS payée', 4, 56), (57, 1, 2310, 'TPS perçue', 4, 57);" &
                                  "INSERT INTO GLOperation (FKCodeSource, FKCodeDestination, FKEmployerFait, FKPourEntity, Amount, DateEffective, DatePeriode) VALUES (1, 57, 2, 0, 50, '2013-10-31 14:00', '2013-10-31 14:00'), (56, 1, 2, 0, 5, '2013-10-15', '2013-10-15'), (1, 57, 2, 0, 20, '2013-11-01', '2013-11-01')")
        ' The 'Total TPS' row carries its amount in the second column.
        Dim TotalTPS = Function(Mois As Date) New Libs.GLDetailsTaxe().Generate(New Libs.GLConfiguration, Mois, Cn).Select("Compte = 'Total TPS'")(0)(1)
        Assert.Equal(45D, CDec(TotalTPS(#2013-10-15#)))
        Assert.Equal(20D, CDec(TotalTPS(#2013-11-01#)))
        ' A supplier's entry with no account, cheque or invoice paid: its reversal leaves them empty as well.
        Cn.ExecuteNonQueryDistant("INSERT INTO GLOperation (PKGLOperation, FKGLTransaction, FKCodeSource, FKEmployerFait, FKPourEntity, FKPourEntityType, Amount, Description, DateEffective) VALUES (90, " & Achat.PKGLTransaction.Value & ", NULL, 2, 7, 'Fournisseur', 30, 'Frais', NOW())")
        Assert.Null(Libs.GLOperation.Load(90, Cn).FKCodeSource)
        Contre = Libs.GLOperation.Reverse(90, Renv.PKGLTransaction.Value, Cn, User)
        ' The reversal copies the empty cheque and invoice fields as NULL, not as zero or empty
        ' text.
        Assert.Equal(1, CInt(Cn.GetDataScalar("SELECT COUNT(*) FROM GLOperation WHERE NoCheque IS NULL AND FKGLInvoicePay IS NULL AND PKGLOperation=" & Contre)))
    End Sub

    ''' <summary>A home policy H-100 (premium 1200, tax 9 %) of client file 1, applied from a download.</summary>
    Private Shared Function PoliceTelechargee(ByVal Name As String) As cEmployee
        mEvroren.G_DBConnection = SchemaDb.Create(Name)
        Assureur()
        ' The download folder is named after the insurer code ECMU, and the import reads the
        ' parent folder.
        Dim Fichier = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"), "ECMU")).FullName
        File.WriteAllText(Path.Combine(Fichier, "a.dat"), Habitation("NBS", "C60101", "00000120000+", "00000120000+"))
        Libs.DownloadImportFichier.ImporterDossier(Path.GetDirectoryName(Fichier))
        Dim User As New cEmployee With {.ID = 2}
        ' The new business must be applied for the returned employee to be useful to the callers'
        ' policy tests.
        Assert.Equal(1, Libs.Download.ModuleDownload.TraiterDownloads(User, True))
        Return User
    End Function

    <Fact>
    Public Sub CancellationInvoiceReceiptAndReversal()
        Dim User = PoliceTelechargee("t_libs_pol")
        Dim Db = mEvroren.G_DBConnection
        ' A full cancellation of policy 1 of client file 1 with the given effective and expiry
        ' dates. It returns the operation number of the cancellation it writes.
        Dim NumOper = Libs.Police.AnnulationEnPlein("X", "Annulation", 1, 1, #2026-01-01#, #2027-01-01#, User, New List(Of Integer))

        Dim Annul = Db.GetDataTable("SELECT MontantBrut, MontantTaxe, NoFacture FROM Operation WHERE PkOperation=" & NumOper).Rows(0)
        Assert.Equal(-1200D, CDec(Annul("MontantBrut")))
        ' The cancellation reverses the premium and its 9 % tax: 1200 × 0.09 = 108.
        Assert.Equal(-108D, CDec(Annul("MontantTaxe")))
        Dim Pol = Db.GetDataTable("SELECT FKStatusPolice, Solde FROM Polices").Rows(0)
        Assert.Equal(2, CInt(Pol("FKStatusPolice")))
        Assert.Equal(0D, CDec(Pol("Solde")))
        Dim Facture = Db.GetDataTable("SELECT NoFacture, TypePol, Total FROM Factures").Rows(0)
        Assert.Equal(Annul("NoFacture").ToString, Facture("NoFacture").ToString)
        Assert.Equal("A", Facture("TypePol"))
        ' The credit invoice total is −(1200 + 108) = −1308, with type A and the same number as
        ' the operation.
        Assert.Equal(-1308D, CDec(Facture("Total")))

        ' Writes the template with @NOM@ merged into a .txt file in the temporary folder and
        ' returns its path.
        Dim Document = Libs.Recu.GenerateRecu(NumOper, User, "123", 50D, Path.GetTempPath(), "Recu de @NOM@", ".txt")
        Assert.Equal("Recu de Tremblay", File.ReadAllText(Document))
        Dim Recu = Db.GetDataTable("SELECT FKNumOperation, Montant, DateEffective FROM Recu").Rows(0)
        Assert.Equal(NumOper, CInt(Recu("FKNumOperation")))
        Assert.Equal(50D, CDec(Recu("Montant")))
        ' The receipt takes the effective date of the cancellation it is for.
        Assert.Equal(#2026-01-01#, CDate(Recu("DateEffective")))

        ' Reversed: the cancellation (the balance comes back), then the new business the download wrote (it clears).
        Assert.True(Libs.Renversement.bp(User, NumOper, "Erreur"))
        ' Reversing the cancellation brings back the 1308 balance the new business had left.
        Assert.Equal(1308D, CDec(Db.GetDataScalar("SELECT Solde FROM Polices")))
        Assert.True(Libs.Renversement.bp(User, CInt(Db.GetDataScalar("SELECT NumOperation FROM Operation WHERE Code = 'N'")), "Erreur"))
        Assert.Equal(0D, CDec(Db.GetDataScalar("SELECT Solde FROM Polices")))
        ' Reversed operations are marked with sub-code Y, in the order they were reversed.
        Assert.Equal("X,N", Db.GetDataScalar("SELECT GROUP_CONCAT(Code ORDER BY PkOperation) FROM Operation WHERE SousCode = 'Y'"))
        ' Every operation, the download's D/- line and the reversals too, is filed under its code's key.
        Assert.Equal(0, CInt(Db.GetDataScalar("SELECT COUNT(*) FROM Operation O LEFT JOIN LstCodeSousCodes L ON L.PKCodeSousCode = O.FKCodeSousCode AND L.Code = O.Code AND L.SousCode = O.SousCode WHERE L.PKCodeSousCode IS NULL")))
    End Sub

    <Fact>
    Public Sub HomeUploadFromPolicyParsesBack()
        PoliceTelechargee("t_libs_up")
        ' The download gave no birth date (Naissance1 holds the null date): the field stays unknown.
        Assert.Contains("5VELVOVO240   B200015BISB10001    ??????", Libs.ModuleUpload.GenererUploadHabi(1, 1, 0, Libs.TypeTransaction.N, True))
        ' A renewal takes the insured's own birth date instead, also when Naissance1 is NULL; no occupation (CodeProfess1 NULL) is sent as ???.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Clients SET DateNaissance = '1970-05-12'")
        For Each Naissance In {"Naissance1", "NULL"}
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE HabiProp SET Naissance1 = " & Naissance)
            ' A birth date of NULL, or the column set to itself, both fall back to the client's
            ' 1970-05-12. The 122 skipped characters lead to the occupation field, sent as ???.
            Assert.Matches("5VELVOVO240   B200015BISB10001    700512.{122}\?\?\?", Libs.ModuleUpload.GenererUploadHabi(1, 1, 0, Libs.TypeTransaction.RSA, True))
        Next
        ' Naissance1 is given a real date, and a location row is added with its roof renovation
        ' year.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE HabiProp SET Naissance1 = '1970-05-12'; INSERT INTO HabiEmplacements (FKFicheClient, NoPolice, DlSequence, RenovToiture) VALUES (1, 1, 0, 'X2016')")
        Dim Texte = Libs.ModuleUpload.GenererUploadHabi(1, 1, 0, Libs.TypeTransaction.C, True)
        ' The generated upload is parsed back with the download parser, so both sides use the same
        ' record layout.
        Dim Relu As New Libs.cDownload(Texte)
        ' A roof renovated in 2016 is sent as X plus decade B and digit 6 (HRU32, positions 124-126).
        Assert.Matches("6HRU240.{116}XB6", Texte)
        Assert.Equal("H-100", Relu.Get_5BPI.POLNO.Value.Trim)
        Assert.Equal("P", Relu.Get_2TRG.LOBRC.ValueAPC)
        ' The effective date survives the round trip as 2026-01-01.
        Assert.Equal(#2026-01-01#, Relu.Get_2TRG.EFFDT.Value)
        ' The insured's birth date is written in the 5VELVOVO record as yymmdd.
        Assert.Contains("5VELVOVO240   B200015BISB10001    700512", Texte)
        ' An auto upload of the same policy: driver 12 with a claim and a conviction, his vehicle with a disability and a creditor in "Ham" (no comma).
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO AutoProp (FKFicheClient, NoPolice, DlSequence, DateEff, DateEch, AssNom, FKCieDetail, FA, FD, OldDteEch) VALUES (1, 1, 0, '2026-01-01', '2027-01-01', 'Tremblay', 1, 0, 0, '1900-01-01');" &
            "INSERT INTO AutoConducteurs (FKFicheClient, NoPolice, DlSequence, NoCond, CondNom, Infirm, CdAvecDepuis) VALUES (1, 1, 0, '12', 'Tremblay, Jean', '0', '2021-03-01');" &
            "INSERT INTO AutoVehicules (FKFicheClient, NoPolice, DlSequence, VehNo, NoCondPrinc, Infirm) VALUES (1, 1, 0, 1, '12', 'OUI');" &
            "INSERT INTO Sinistres (FKFicheClient, NoPolice, DlSequence, NoCond, Vh, SDateEff, Ferme) VALUES (1, 1, 0, '12', '1', '2024-05-01', 0);" &
            "INSERT INTO AutoConducteurCondamnation (FKFicheClient, NoPolice, DlSequence, NoCond, Code, DateCondam) VALUES (1, 1, 0, '12', 'VIT', '2024-06-01');" &
            "INSERT INTO AutoCreanciers (FKFicheClient, NoPolice, DlSequence, VehNo, CrNom, CrVille, TypeCre) VALUES (1, 1, 0, 1, 'Banque', 'Ham', 'C')")
        Dim Boites = 0
        Using Fermer As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
            AddHandler Fermer.Tick, Sub()
                                        For Each f In Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form).Where(Function(b) b.GetType.Name = "MessageBoxForm").ToList
                                            f.Close() : Boites += 1
                                        Next
                                    End Sub
            Texte = Libs.ModuleUpload.GenererUploadAuto(1, 1, 0, Libs.TypeTransaction.N, True)
        End Using
        ' The timer counts each message box it closes. Zero means building the auto upload asked
        ' the user nothing.
        Assert.Equal(0, Boites)
        ' The driver's claim and conviction are sent, his vehicle gives the disability flag (6SAD position 150) and the city is sent as is.
        Assert.Contains("6ACH240   F200015BPIF10001    0001???0012", Texte)
        ' The conviction record carries its date in the same date form as the effective dates,
        ' followed by the code VIT.
        Assert.Contains("6SAH240   F300016SADF20001    C40601VIT", Texte)
        Assert.Matches("6SAD240.{142}Y", Texte)
        ' He is known since 2021: the years known (6SAD position 187) are counted to this year.
        Assert.Matches("6SAD240.{179}" & (Today.Year - 2021).ToString("00"), Texte)
        ' The creditor's city is followed directly by a space. A city with no comma is sent
        ' unchanged.
        Assert.Matches("9AOI240.{83}Ham ", Texte)
    End Sub

    <Fact>
    Public Sub DownloadsSentBySmtpThroughVpn()
        mEvroren.G_DBConnection = SchemaDb.Create("t_libs_envoi")
        Dim Db = mEvroren.G_DBConnection
        ' Four downloads already applied and waiting to be sent, none sent yet.
        Db.ExecuteNonQueryDistant("INSERT INTO Downloads (Contenue, NoPolice, Statut, EnvoyerStatus, EnvoyerNbrFois) VALUES ('CSIO-1', 'P-1', 2, 'A_Envoyer', 0), ('CSIO-2', 'P-2', 2, 'A_Envoyer', 0), ('CSIO-3', 'P-3', 2, 'A_Envoyer', 0), ('CSIO-4', 'P-4', 2, 'A_Envoyer', 0);")
        ' A script next to the schema file plays the VPN client. VPN_LOG tells it where to log
        ' each call.
        Dim Vpn = Path.GetFullPath(Path.Combine(SchemaDb.SchemaFile, "..", "..", "..", "stubs", "vpnclient.sh"))
        Dim Journal = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("VPN_LOG", Journal)
        ' Each row carries its own sending settings as extra columns: VPN program, address,
        ' credentials, sender, recipient and mail server. Port 0 is replaced below.
        Dim AEnvoyer = Db.GetDataTable("SELECT D.*, 'S1' AS Acronyme, 'Download' AS InfoEnvoie, 1 AS VPNNeedConnect, '" & Vpn & "' AS VPNExe, '127.0.0.1' AS VPNip, 'u' AS VPNUsername, 'p' AS VPNPassword, " &
                                       "'bureau@example.invalid' AS EmailDe, 'assureur@example.invalid' AS EmailA, '127.0.0.1' AS MailServerIP, '0' AS MailServerPort FROM Downloads D")
        Using Serveur As New SmtpServer, Fermer As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
            ' A file that cannot be written is told in a message box: closed, so the test goes on.
            AddHandler Fermer.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form).Where(Function(f) f.GetType.Name = "MessageBoxForm").ToList.ForEach(Sub(f) f.Close())
            For Each r As DataRow In AEnvoyer.Rows
                ' Points each row at the local SMTP server's actual port.
                r("MailServerPort") = Serveur.Port.ToString
            Next
            Libs.DownloadEnvoieTraite.EnvoieDownloads(New cEmployee With {.ID = 2}, AEnvoyer)
            ' Four mails, each with its own row's file (CSIO-1 to CSIO-4 in base64).
            Dim Recus = Serveur.Messages
            Assert.Equal(4, Recus.Length)
            For Each Contenu In {"Q1NJTy0x", "Q1NJTy0y", "Q1NJTy0z", "Q1NJTy00"}
                Assert.Single(Recus, Function(m) m.Contains(Contenu))
            Next
            Assert.Contains("To: assureur@example.invalid", Recus(0))
            Assert.Contains("Redirection de download", Recus(0))
        End Using
        ' The first row is marked Envoye, sent once, by employee 2.
        Dim Ligne = Db.GetDataTable("SELECT EnvoyerStatus, EnvoyerNbrFois, EnvoyePar FROM Downloads").Rows(0)
        Assert.Equal("Envoye", Ligne("EnvoyerStatus"))
        Assert.Equal("1", Ligne("EnvoyerNbrFois").ToString)
        Assert.Equal("2", Ligne("EnvoyePar").ToString)
        ' Distinct collapses repeated connect and sign-out calls. Only the two forms of command
        ' may appear.
        Assert.Equal({"-url 127.0.0.1 -r Users -u u -p p", "-url 127.0.0.1 -signout"}, File.ReadAllLines(Journal).Select(Function(l) l.Trim).Distinct)
    End Sub

    ''' <summary>
    ''' Sends policy 1 of client file 1 to Compu-Quote (its stand-in rates it at insurer ECMU, premium 950) and applies the
    ''' return; gives the name of the file sent.
    ''' </summary>
    Private Shared Function CompuQuoteAllerRetour(ByVal Ligne As String, ByVal Type As Libs.TypePoliceCQ, ByVal User As cEmployee, ByVal Classe As e_Classes) As String
        ' The integration program and its working folder come from the settings. The folder is new
        ' for each call, so earlier exchanges do not mix in.
        mEvroren.g_Settings("CQIntegration") = Path.GetFullPath(Path.Combine(SchemaDb.SchemaFile, "..", "..", "..", "stubs", "compuquote", "INTCALL.EXE"))
        mEvroren.g_Settings("CQIntegrationEnt") = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName
        ' The program reads these variables to decide which insurer and premium its return file
        ' holds.
        Environment.SetEnvironmentVariable("CQ_COMPAGNIE", "ECMU")
        Environment.SetEnvironmentVariable("CQ_PRIME", "950.00")
        ' Backslashes become slashes so the Path calls below split the returned path on this
        ' platform too.
        Dim Envoi = Libs.CompuQuote.TransfertTo(1, 1, 0, Ligne, Type).Replace("\", "/")
        ' The return file sits next to the file sent, named "Retour_" plus the same file name.
        Assert.True(Libs.CompuQuote.GereRetour(Path.Combine(Path.GetDirectoryName(Envoi), "Retour_" & Path.GetFileName(Envoi)), 1, User, 1, Drawing.Color.White, Classe))
        ' The return sets the text case of every download (a shared value): put back for the other tests.
        Dim Casse As New Libs.cDownload("") With {.CaseText = Libs.cDownload.eCaseText.InChanger}
        Return Path.GetFileName(Envoi)
    End Function

    <Fact>
    Public Sub QuoteSentToCompuQuoteAndReturnApplied()
        Dim User = PoliceTelechargee("t_libs_cq")
        ' The sent file's name starts with C1P1_Habi for client file 1, policy 1, home.
        Assert.StartsWith("C1P1_Habi", CompuQuoteAllerRetour("H", Libs.TypePoliceCQ.Habit, User, e_Classes.Habitation))
        Dim Db = mEvroren.G_DBConnection
        Assert.Equal("Cotation", Db.GetDataScalar("SELECT NoPolice FROM Downloads WHERE Statut=6"))
        ' The return was applied as a new sequence, DlSequence 1, with the 950 premium.
        Assert.Equal(950D, CDec(Db.GetDataScalar("SELECT TotPrm FROM HabiProp WHERE FKFicheClient=1 AND NoPolice=1 AND DlSequence=1")))
        ' A quote moved to the insurer takes its genre and mode commission; a fixed amount is the commission itself.
        Db.ExecuteNonQueryDistant("UPDATE Polices SET FKStatusPolice=" & mEvroren.g_Config.PoliceStatus.NewQuote & ", FKCie=0 WHERE FKFicheClient=1 AND PoliceNum=1;" &
            "INSERT INTO CommissionAssureurGenre (FKAssureur, FKGenre, FKSuccursale, FKMode, Amount, CreateDate) VALUES (1, 1, 1, 1, 75, '2000-01-01')")
        CompuQuoteAllerRetour("H", Libs.TypePoliceCQ.Habit, User, e_Classes.Habitation)
        ' The return sets insurer 1. With a fixed amount, the commission percentage is 0 and the
        ' amount is the 75 itself.
        Assert.Equal("1|0.00000|75.00", Db.GetDataScalar("SELECT CONCAT_WS('|', FKCie, CommissionPourcent, CommissionMontant) FROM Polices WHERE FKFicheClient=1 AND PoliceNum=1"))
    End Sub

    <Fact>
    Public Sub BrovadaDocumentsFiledFromManifest()
        PoliceTelechargee("t_libs_bro")
        Dim Db = mEvroren.G_DBConnection
        ' The trailing slash matters because the manifest path below is built by plain
        ' concatenation.
        mEvroren.g_FolderIntermediaireLocalApp = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName & "/"
        Dim Programme = Path.GetFullPath(Path.Combine(SchemaDb.SchemaFile, "..", "..", "..", "stubs", "brovada", "AppStart.exe"))
        ' Prepare reads the program path from this registry value.
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\Deltek\TOOLS", "PATH_NEXISYS", Programme)

        Dim Params = Libs.Brovada.Prepare(1, 1, "TEST", Db)
        ' Params(1) is the command line passed to the program, with the policy number and insurer
        ' code.
        Assert.Contains("-POLICYNUM=H-100 -CARRIER=ECMU", Params(1))
        Process.Start(New ProcessStartInfo(Programme, Params(1)) With {.UseShellExecute = False}).WaitForExit()
        Dim Manifeste = mEvroren.g_FolderIntermediaireLocalApp & "Nexisys\F1P1ETEST.MFST"
        ' Reading the manifest files each listed document against the client file and policy.
        Call New Libs.Brovada().ReadMSFTFile(Manifeste, Db)

        Dim Fichier = Db.GetDataTable("SELECT FileName, FKFicheClient, FKPolice FROM FilesSansPapier").Rows(0)
        Assert.Equal("1", Fichier("FKPolice").ToString)
        ' Filing from the manifest queues nothing for upload.
        Assert.Equal(0, CInt(Db.GetDataScalar("SELECT COUNT(*) FROM FileToUpload")))
    End Sub

    <Fact>
    Public Sub Parsing_RecordTypesFieldFormatsAndBadLines()
        ' Records on their own lines, an unknown record type skipped over, both year forms, signed amounts.
        Dim t As New Libs.cDownload(Record("1MHG161", 11, "IBM905TEST01").Substring(0, 161) & vbCrLf &
                                    Record("2TRG240", 26, "AUTO", 161, "980315", 168, "XLN") & vbLf & Record("9ZZZ240") &
                                    Record("5BPI240", 31, "P-9", 81, "C60101", 112, "00000001234-", 124, "00000120000+") & Record("3MTG240"))
        Assert.Equal("A", t.Get_2TRG.LOBRC.ValueAPC)
        Assert.Equal(#3/15/1998#, t.Get_2TRG.EFFDT.Value)
        Assert.Equal(#1/1/2026#, t.Get_5BPI.EFFDT.Value)
        ' Twelve characters with two implied decimals and a trailing sign: 00000001234- gives
        ' −12.34 and 00000120000+ gives 1200.
        Assert.Equal(-12.34, t.Get_5BPI.FPREM.Value, 2)
        Assert.Equal(1200.0, t.Get_5BPI.CPREM.Value, 2)
        Assert.Equal("P-9", t.Get_5BPI.POLNO.Value.Trim)
        ' A blank line and an unknown record shorter than the one before it are stepped over too.
        Dim u As New Libs.cDownload(Record("1MHG161", 11, "IBM905TEST01").Substring(0, 161) & Record("2TRG240", 26, "AUTO") & vbLf & vbLf &
                                    Record("9ZZZ100").Substring(0, 100) & Record("5BPI240", 31, "P-8") & Record("3MTG240"))
        Assert.Equal("P-8", u.Get_5BPI.POLNO.Value.Trim)
        ' A field set through its property goes to its own slot, not the record's first.
        Dim Vehicule = New Libs.cDownload(Record("1MHG161", 11, "IBM905TEST01").Substring(0, 161) & Record("2TRG240", 26, "AUTO") &
                                          Record("6SAV240", 31, "001", 34, "0001", 237, "0042") & Record("3MTG240")).Get_6SAVs(0)
        ' Setting SAV02 must write its own slot. VEHNO keeps 1 and FXID4, at column 237, keeps 42.
        Vehicule.SAV02 = Vehicule.SAV58
        Assert.Equal(1.0, Vehicule.VEHNO.Value)
        Assert.Equal(42.0, Vehicule.FXID4.Value)
        ' A record length that is not a number stops the parse.
        Assert.ThrowsAny(Of Exception)(Function() New Libs.cDownload(Record("1MHG161").Substring(0, 161) & "2TRGxyz" & New String(" "c, 233)))
    End Sub

    <Fact>
    Public Sub DownloadsNotAppliedOrBilledTwice()
        Dim User = PoliceTelechargee("t_libs_regles")
        Dim Db = mEvroren.G_DBConnection
        ' The same new business again, a policy of an unknown insurer, and agency billing refused by the insurer's settings.
        Dim Dossier = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"), "ECMU")).FullName
        File.WriteAllText(Path.Combine(Dossier, "a.dat"), Habitation("NBS", "C60101", "00000120000+", "00000120000+"))
        File.WriteAllText(Path.Combine(Dossier, "b.dat"), Habitation("NBS", "C60101", "00000120000+", "00000120000+", "H-200", "AVIV"))
        Libs.DownloadImportFichier.ImporterDossier(Path.GetDirectoryName(Dossier))
        ' Only the duplicate counts as applied. The unknown insurer's file is left in error.
        Assert.Equal(1, Libs.Download.ModuleDownload.TraiterDownloads(User, True))
        Dim Rows = Db.GetDataTable("SELECT NoPolice, Statut, Avertissement FROM Downloads WHERE PKDownload > 1 ORDER BY NoPolice").Rows
        Assert.Equal(CInt(Libs.cDownload.eDownloadStatus.TraiteeOK), CInt(Rows(0)("Statut")))
        ' The duplicate of already applied new business is marked done with a warning and bills
        ' nothing more.
        Assert.Contains("Transaction déjà facturée", Rows(0)("Avertissement").ToString)
        Assert.Equal(CInt(Libs.cDownload.eDownloadStatus.ErronneAVerifier), CInt(Rows(1)("Statut")))
        Assert.Contains("Assureur non configuré: AVIV", Rows(1)("Avertissement").ToString)
        ' Still one new-business operation, so the policy was not billed twice.
        Assert.Equal(1, CInt(Db.GetDataScalar("SELECT COUNT(*) FROM Operation WHERE Code='N'")))

        ' The insurer's settings now refuse agency billing.
        Db.ExecuteNonQueryDistant("UPDATE DownloadConfig SET FactureAgence = 0;")
        File.WriteAllText(Path.Combine(Dossier, "c.dat"), Habitation("NBS", "C60101", "00000120000+", "00000120000+", "H-300"))
        Libs.DownloadImportFichier.ImporterDossier(Path.GetDirectoryName(Dossier))
        ' Nothing is applied. The H-300 download stays with status 4 and a warning.
        Assert.Equal(0, Libs.Download.ModuleDownload.TraiterDownloads(User, True))
        Assert.Contains("Facturation Agence non autorisée", Db.GetDataScalar("SELECT Avertissement FROM Downloads WHERE NoPolice='H-300' AND Statut=4").ToString)
    End Sub

    <Fact>
    Public Sub AccountPickerReturnsThePickedBankAccount()
        Dim Cn = Comptabilite("t_libs_glpick")
        ' Two bank accounts belong to company file 1. Caisse is not a bank account, and Autre
        ' belongs to company file 2.
        Cn.ExecuteNonQueryDistant("INSERT INTO GLCode (PKGLCode, FKGLGestion, Code, Name, IsBankAccount) VALUES (1, 1, 1010, 'Caisse', 0), (2, 1, 1020, 'Banque', 1), (3, 1, 1030, 'Epargne', 1), (4, 2, 1040, 'Autre', 1);")
        Using frm As New Libs.frmSelectionCompte(1, New cEmployee With {.ID = 2}, True)
            frm.Show()
            Dim Liste = CType(frm.Controls.Find("cmbSource", True)(0), Windows.Forms.ComboBox)
            ' Only the bank accounts of company file 1 are listed.
            Assert.Equal(2, Liste.Items.Count)
            Liste.SelectedIndex = 1
            CType(frm.Controls.Find("btnSauvegarde", True)(0), Windows.Forms.Button).PerformClick()
            Assert.Equal(Windows.Forms.DialogResult.OK, frm.DialogResult)
            ' Index 1 is Epargne, key 3, shown as code and name joined by a dash.
            Assert.Equal(3, frm.GetPKGLCode)
            Assert.Equal("1030-Epargne", frm.GetCodeName)
        End Using
    End Sub

    <Fact>
    Public Sub AutoDownloadGivesTheAutoFaceAndCompuQuoteReturnKeepsTheDriver()
        mEvroren.G_DBConnection = SchemaDb.Create("t_libs_auto")
        Assureur()
        ' Adds the auto genre (class A) beside the home genre that Assureur created.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Genres (PKGenre, FKCabinet, Classe, CodeCSIO, TauxTaxe, CustomOrder, Active) VALUES (2, 1, 'A', '', 9, 1, 1);")
        Dim Texte = Record("1MHG161", 11, "IBM519ECMU01", 29, "BROKER1").Substring(0, 161) &
                    Record("2TRG240", 26, "AUTO", 161, "C60101", 168, "NBS") &
                    Record("5BIS240", 31, "I", 40, "Tremblay", 67, "Jean") & Record("9BIS240", 31, "123 rue Principale", 121, "Montreal", 151, "QC") &
                    Record("5BPI240", 31, "A-100", 66, "ECMU", 81, "C60101", 87, "C70101", 112, "00000080000+", 124, "00000080000+", 139, "A", 142, "F") &
                    Record("6SAV240", 31, "001", 34, "0001", 42, "2020", 78, "2HGFC2F59LH000001") &
                    Record("6SAD240", 31, "0001", 35, "001", 38, "Tremblay, Jean", 98, "T1234-567890-01", 125, "850312", 187, "05") &
                    Record("3MTG240")
        Dim Dossier = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"), "ECMU")).FullName
        File.WriteAllText(Path.Combine(Dossier, "a.dat"), Texte)
        Libs.DownloadImportFichier.ImporterDossier(Path.GetDirectoryName(Dossier))
        Assert.Equal(1, Libs.Download.ModuleDownload.TraiterDownloads(New cEmployee With {.ID = 2}, True))
        Dim Db = mEvroren.G_DBConnection
        Assert.Equal(1, CInt(Db.GetDataScalar("SELECT COUNT(*) FROM AutoProp WHERE NoPolice=1")))
        Assert.Equal("2HGFC2F59LH000001", Db.GetDataScalar("SELECT Serie FROM AutoVehicules WHERE NoPolice=1"))
        Assert.Equal("T1234-567890-01", Db.GetDataScalar("SELECT Permis FROM AutoConducteurs WHERE NoPolice=1"))
        ' A driver known for 5 years is with the firm since 5 years ago.
        Assert.Equal(Today.Year - 5, CDate(Db.GetDataScalar("SELECT CdAvecDepuis FROM AutoConducteurs WHERE NoPolice=1")).Year)
        ' The auto policy sent to Compu-Quote comes back with its driver's birth date.
        CompuQuoteAllerRetour("A", Libs.TypePoliceCQ.Auto, New cEmployee With {.ID = 2}, e_Classes.AUTO)
        ' The latest sequence, written by the return, keeps the birth date 850312 as 1985-03-12.
        Assert.Equal(#1985-03-12#, CDate(Db.GetDataScalar("SELECT CondNaissance FROM AutoConducteurs WHERE NoPolice=1 ORDER BY DlSequence DESC LIMIT 1")))
        ' A claim given without its loss date is still applied, not counted as the insured's.
        File.WriteAllText(Path.Combine(Dossier, "b.dat"), Texte.Replace("A-100", "A-200").Replace(Record("3MTG240"), Record("6ACH240", 31, "0001", 35, "001") & Record("3MTG240")))
        Libs.DownloadImportFichier.ImporterDossier(Path.GetDirectoryName(Dossier))
        Assert.Equal(1, Libs.Download.ModuleDownload.TraiterDownloads(New cEmployee With {.ID = 2}, True))
        ' The claim is applied with ParAgence 0, and it is the only claim row.
        Assert.Equal("0", Db.GetDataScalar("SELECT GROUP_CONCAT(ParAgence) FROM Sinistres").ToString)
    End Sub

    <Fact>
    Public Sub AccountingErrorPaths()
        Dim Cn = Comptabilite("t_libs_glerr")
        Dim User As New cEmployee With {.ID = 2}
        ' An entry needs its transaction and its employee; an entity without a key cannot be updated.
        Assert.Throws(Of InvalidOperationException)(Function() Cn.Save(New Libs.GLOperation(0, User.ID) With {.Description = "x"}))
        Assert.Throws(Of InvalidOperationException)(Function() Cn.Save(New Libs.GLOperation(1, 0) With {.Description = "x"}))
        ' Update needs the entity's key, which a new transaction does not have.
        Assert.Throws(Of InvalidOperationException)(Sub() Cn.Update(New Libs.GLTransaction With {.FKGLTransactionType = 1}))
        ' An unknown entry is neither reversed nor found, and nothing is written.
        Assert.Throws(Of InvalidOperationException)(Function() Libs.GLOperation.Reverse(99, 1, Cn, User))
        Assert.Throws(Of InvalidOperationException)(Function() Cn.GetItem("GLOperation", "PKGLOperation", 99))
        ' None of the failing calls above wrote an operation.
        Assert.Equal(0, CInt(Cn.GetDataScalar("SELECT COUNT(*) FROM GLOperation")))
        ' Only the active suppliers of the given company file are listed.
        Cn.ExecuteNonQueryDistant("INSERT INTO GLFournisseurClient (PKGLFournisseurClient, FKGLGestion, Name, IsClient) VALUES (1, 1, 'Papeterie', 0), (2, 1, 'Ferme', 0), (3, 2, 'Autre', 0)")
        ' Supplier 2 is deleted, supplier 3 belongs to company file 2, and only supplier 1 stays
        ' listed.
        Libs.GLFournisseurClient.Delete(2, Cn)
        Assert.Equal({"Papeterie"}, Libs.GLFournisseur.GetFournisseursList(1, Cn).Rows.Cast(Of DataRow).Select(Function(r) r("Name").ToString))
    End Sub

    <Fact>
    Public Sub DepositDistributedOverThePolicy()
        Dim User = PoliceTelechargee("t_libs_acp")
        Dim Db = mEvroren.G_DBConnection
        ' A deposit of 500 received on the policy (code ACP, sub-code CS).
        Db.ExecuteNonQueryDistant("INSERT INTO Operation (NumOperation, Code, SousCode, FKCodeSousCode, FKClient, FkPolice, FKSuccursale, MontantBrut, Renverse, DateEff) VALUES (9, 'ACP', 'CS', 228, 1, 1, 1, -500, 0, '2026-01-01');")
        Libs.Police.DistributeAllAcompt(User, 1, 1)
        ' The deposit moves out of ACP (filed as ACP/Tr) and pays the premium and its 9 % tax; the balance drops by 500.
        Dim dt = Db.GetDataTable("SELECT L.Code, L.SousCode, MontantBrut, IFNULL(MontantTaxe, 0) FROM Operation O JOIN LstCodeSousCodes L ON L.PKCodeSousCode = O.FKCodeSousCode WHERE PkOperation > 3 ORDER BY PkOperation")
        ' 500 / 1.09 = 458.715…, rounded to 458.72 of premium, and 500 − 458.72 = 41.28 of tax.
        ' The matching ACP/Tr line takes the 500 back out of the deposit.
        Assert.Equal("ACP,Tr,500.00,0.00;E,Acp,-458.72,-41.28", String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray))))
        ' The 1308 balance left by the download drops by the 500 deposit to 808.
        Assert.Equal(808D, CDec(Db.GetDataScalar("SELECT Solde FROM Polices")))
        ' The deposit codes carry their descriptions, sign and Actif (ACP/CS as the 1.09.23 upgrade writes it).
        dt = Db.GetDataTable("SELECT PKCodeSousCode, Code, SousCode, DescFR, DescEN, IFNULL(DebitCredit, ''), CAST(Actif AS CHAR) FROM LstCodeSousCodes WHERE Code = 'ACP' AND SousCode IN ('CS', 'R') ORDER BY PKCodeSousCode")
        ' The ACP/R code, key 229, has no sign and comes back as an empty string through IFNULL.
        Assert.Equal("228,ACP,CS,Acp-CS,Dpt-CS,-1,1;229,ACP,R,Acp-R,Dpt-R,,1", String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray))))
    End Sub
End Class
