Imports Libs

''' <summary>005_Libs services, each against its loopback stand-in in stubs/Servers.</summary>
Public Class ServicesTests

    ''' <summary>
    ''' Looks up the employee key for a login code through the global connection and wraps it in a
    ''' cEmployee with only ID set, so a test must point mEvroren.G_DBConnection at its own database
    ''' before calling this; CInt fails if no employee has that code.
    ''' </summary>
    Private Shared Function User(ByVal Code As String) As cEmployee
        Return New cEmployee With {.ID = CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT PKEmployer FROM Employers WHERE CodeUtil = '" & Code & "'"))}
    End Function

    ''' <summary>Servers.exe started as the README says (a free first port, then Args); the settings it prints are taken.</summary>
    Private Shared Function Serveurs(ParamArray Args() As String) As Process
        ' The executable is found relative to the schema file: three directories up from it, then
        ' into the Servers build output, so the test tree must keep that layout for the process to
        ' start.
        Dim Exe = Path.GetFullPath(Path.Combine(SchemaDb.SchemaFile, "..", "..", "..", "stubs", "Servers", "bin", "Debug", "net48", "Servers.exe"))
        ' The command line is the quoted executable path, then a free port from BelmeRen.Port,
        ' then the caller's Args joined by spaces; standard input and output are redirected so the
        ' test can read the printed settings and later stop the process by writing a line.
        Dim p = Process.Start(New ProcessStartInfo("mono", """" & Exe & """ " & BelmeRen.Port.GetAvailablePort & " " & String.Join(" ", Args)) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        ' Exactly five lines are read, one per setting the process prints before it serves; if it
        ' prints fewer, ReadLine waits until it exits and then returns Nothing, and Split throws.
        For i = 1 To 5
            Dim Setting = p.StandardOutput.ReadLine.Split({"="c}, 2)
            ' The library code under test reads its endpoints from this global dictionary, so each
            ' started server overwrites the same keys for the test that started it.
            mEvroren.g_Settings(Setting(0)) = Setting(1)
        Next
        ' The process is still running when returned; callers hold it in a Using block and write
        ' an empty line to its input when they want it to stop.
        Return p
    End Function

    <Fact>
    Public Sub TextSender_SmsAcceptedByTheGateway_RefusedToken()
        ' "AC1:tok" is the one account and token pair the gateway accepts, so the first Send is
        ' accepted and the second, with another token, is refused.
        Using Serveur = Serveurs("AC1:tok")
            Assert.True(TextSender.Send("AC1", "tok", "5145550000", "5145551234", "Votre police est prête"))
            Assert.False(TextSender.Send("AC1", "bad", "5145550000", "5145551234", "x"))
            ' The empty line tells Servers.exe to stop; ReadToEnd then returns everything it
            ' logged, and the single expected line shows the refused message never got through.
            Serveur.StandardInput.WriteLine()
            Assert.Equal("SMS 5145550000 -> 5145551234: Votre police est prête", Serveur.StandardOutput.ReadToEnd.Trim)
        End Using
    End Sub

    <Fact>
    Public Sub CSIOeDelivery_SlipSentAfterLogin_RefusedLogin()
        ' This database is not made the global connection: the slip is built only from the row
        ' read back below, so nothing else here needs it.
        Dim db = SchemaDb.Create("t_svc_eslip")
        ' A pink card saved for a policy numbered with letters, read back as the slip reads it.
        db.ExecuteNonQueryDistant("INSERT INTO Cies (PKCie, Code) VALUES (1, 'C01'); INSERT INTO CieDetails (PKCieDetail, FKCie, Rue, Ville, Province, CPPostal) VALUES (1, 1, '3 rue C', 'Québec', 'QC', 'G1A1A1');" &
            "INSERT INTO CarteRose (FKFicheClient, FKPolice, FKSuccursale, FKCieDetail, NomCie, NomAssure1, NomAssure2, Rue, Ville, Province, CodePostal, NoPolice, DateDebut, DateFin, AutoSerie1, AutoMarque1, AutoAnnee1) VALUES " &
            "(1, 1, 1, 1, 'Cie', 'Roy', 'Marie', '2 rue B', 'Montréal, QC', 'QC', 'H2X1X1', 'POL-9', '2026-01-01', '2027-01-01', 'VIN123', 'Honda/Civic', '2020')")
        ' The stored procedure takes its WHERE clause as text; the empty order, field and group
        ' arguments leave those parts out, and Rows(0) is the only card inserted above.
        Dim Row = db.GetDataTableFromStoredProcedure("SP_V_CarteRoses", New Dictionary(Of String, Object) From {{"pWhere", "WHERE CR.FKPolice = 1"}, {"pOrder", ""}, {"pChamps", ""}, {"pGroup", ""}}).Rows(0)
        ' The service runs inside the test process: Accounts decides which user and password pairs
        ' it accepts, and Slips keeps each received slip under its policy number.
        Using Service As New Servers.ESlipService
            Service.Accounts("broker") = "pw"
            mEvroren.g_Settings("eDeliveryUrl") = Service.Url
            ' A refused login makes Connect return False rather than throw, and the sender is
            ' disposed before the good one connects.
            Using Refused As New CSIOeDelivery("broker", "wrong", "", Nothing, Nothing)
                Assert.False(Refused.Connect())
            End Using
            Using Sender As New CSIOeDelivery("broker", "pw", "", Nothing, Nothing)
                Assert.True(Sender.Connect())
                ' An empty string from SendCarteRose means the slip was sent; any other text would
                ' be the error reported.
                Assert.Equal("", Sender.SendCarteRose(Row, True, "BK1", "5145551234", "m@x.ca", "FR", ""))
            End Using
            ' The vehicle column holds make and model joined by a slash and the city column holds
            ' "city, province"; the slip must carry only the part before the slash and only the
            ' part before the comma.
            Assert.Contains("<Manufacturer>Honda</Manufacturer>", Service.Slips("POL-9").ToString)
            ' Accented letters reach the service as written.
            Assert.Contains("<City>Montréal</City>", Service.Slips("POL-9").ToString)
        End Using
    End Sub

    <Fact>
    Public Sub Financement_PaymentsFetchedAndApplied_RefusedLoginUnknownPolicy()
        ' The database becomes the global connection because User and the library methods called
        ' below read through it, not only through the db argument.
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_fin")
        Dim db = mEvroren.G_DBConnection
        mEvroren.g_Settings("PublicKey") = "pk"
        db.ExecuteNonQueryDistant("INSERT INTO Financiers (Integration, ShortCode) VALUES ('Vellatix', 'VLX')")
        db.ExecuteNonQueryDistant("INSERT INTO FraisDivers (FKCabinet, FKSuccursale) VALUES (0, 0)")
        ' One policy on contract VX-1 with a balance of 1100, made of premium 1000, tax 90 and
        ' fees 10; the payment lines below carry the same amounts.
        db.ExecuteNonQueryDistant("INSERT INTO Genres (PKGenre, CodeCSIO) VALUES (1, 'AU;AUTO'); INSERT INTO Clients (PKClient, Nom, Prenom, CodePostal) VALUES (1, 'Roy', 'Marie', 'H7A 1A1');" &
            "INSERT INTO Polices (PoliceNum, FKFicheClient, FKClient, FKGenre, FKSuccursales, FKFinancier, NoContractFinancement, NoPolice, FKMode, DateEffective, PrimeTotal, Taxe, Solde, SoldePrime, SoldeTax, SoldeFraisDivers, SoldeHon, SoldeNonTax) VALUES (1, 5, 1, 1, 1, 1, 'VX-1', 'POL-1', 1, '2026-06-01', 1000, 90, 1100, 1000, 90, 10, 0, 0)")
        Using c As New Cryptographie
            ' The password is ciphered with the same Cryptographie class the library reads it back
            ' with, and the pair matches the "broker:secret" account given to the server.
            db.ExecuteNonQueryDistant("UPDATE Employers SET VellatixUserName = 'broker', VellatixPassword = '" & c.Cipher("secret", EncryptionType.Synchronous) & "' WHERE CodeUtil = 'TEST'")
        End Using
        Dim Paiements = Path.GetTempFileName()
        ' Each line is one semicolon-separated payment; the first names contract VX-1, which the
        ' policy has, and the second names VX-404, which no policy here has, so one line is
        ' applied and the other is kept in error.
        File.WriteAllLines(Paiements, {"1;2024-06-03;VX-1;;Roy;Marie;1100;POL-1;Auto;1000;90;10", "2;2024-06-03;VX-404;;Roy;Marie;1100;POL-1;Auto;1000;90;10"})
        ' The server receives the accepted account pair and the path of the payments file it hands
        ' out.
        Using Serveur = Serveurs("broker:secret", Paiements)
            Financement.TreatDownload(db, User("TEST"), True)
            ' A wrong password reaches the client as a WCF FaultException, unlike the e-slip
            ' Connect, which returns False.
            Assert.Throws(Of ServiceModel.FaultException)(Sub() Call New Vellatix().GetAllEncaissements(db, 1, "broker", "wrong", Today.AddDays(-9), Today))
            ' The stop line is written while the process is still held, so it exits before Using
            ' disposes it.
            Serveur.StandardInput.WriteLine()
        End Using
        ' The applied payment of 1100 against the balance of 1100 leaves 1100 - 1100 = 0.
        Assert.Equal(0D, CDec(db.GetDataScalar("SELECT Solde FROM Polices WHERE PoliceNum = 1")))
        ' The payment is filed under E/F, a payment code: a credit, counted as received.
        Assert.Equal("E|F|-1|1", db.GetDataScalar("SELECT CONCAT_WS('|', L.Code, L.SousCode, L.DebitCredit, L.GroupEncaisser) FROM Operation O JOIN LstCodeSousCodes L ON L.PKCodeSousCode = O.FKCodeSousCode WHERE O.FkPolice = 1"))
        ' Ordering by contract number puts VX-1 before VX-404, so row 0 is the applied payment and
        ' row 1 the unknown contract.
        Dim Details = db.GetDataTable("SELECT NoContractFinancement, FKFinancementTransfertDetailsStatus FROM FinancementTransfertDetails ORDER BY NoContractFinancement", False)
        Assert.Equal(CInt(FinancementDetailsStatus.Process), CInt(Details(0)("FKFinancementTransfertDetailsStatus")))
        Assert.Equal(CInt(FinancementDetailsStatus.InError), CInt(Details(1)("FKFinancementTransfertDetailsStatus")))
        ' The link is built from client file 5 and policy 1: the space in the postal code is
        ' dropped, and the tracking number joins them as C5P1.
        Dim Quote = Police.CreateNewQuoteLinkToVellatixFromPolice(db, 5, 1, e_Langue.Français)
        Assert.Contains("lastName=Roy&firstName=Marie", Quote)
        Assert.Contains("&postalCode=H7A1A1&effective=2026-06-01", Quote)
        Assert.Contains("&trackingnumber=C5P1&language=FRENCH", Quote)
    End Sub

    <Fact>
    Public Sub FinancedOperationCreatedWithoutFeeTypes()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_finop")
        Dim db = mEvroren.G_DBConnection
        ' No FraisDivers row: the operation is still created, with no fee line.
        db.ExecuteNonQueryDistant("INSERT INTO Polices (PoliceNum, FKFicheClient, FKClient, FKSuccursales, FKMode) VALUES (1, 5, 1, 1, 1)")
        ' The arguments are positional, and the return value is the new operation's key; the
        ' assertion below shows NumOperation is set to that same key.
        Dim Pk = Libs.Operation.FinancierCreate(User("TEST"), 0, 1, 1, 5, 1, 1, "POL-1", "A", Today, Today, 1, 1, "E", "F", 0, 0, 100D, 0D, 0D, 0D, 0D, "Vellatix")
        Assert.Equal(Pk, CInt(db.GetDataScalar("SELECT NumOperation FROM Operation WHERE PKOperation = " & Pk)))
    End Sub

    <Fact>
    Public Sub B2B2C_CallPlacedAndRecordingFiled_UnknownCallNotFiled()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_tel")
        Dim db = mEvroren.G_DBConnection
        ' Branch 1 gets the user and password the telephony service expects, and the "appel" entry
        ' for client file 5 is the one that must end up flagged Deleted once the call's recording
        ' is filed.
        db.ExecuteNonQueryDistant("UPDATE Succursales SET B2B2CUser = 'succ1', B2B2CPwd = 'pw1', B2B2CAddressIP = 'branch1' WHERE ID = 1;" &
                                  "INSERT INTO FilesSansPapier (FileName, FKFicheClient, FKPolice, `Desc`, Assigned) VALUES ('appel', 5, 2, 'Appel client', 1)")
        ' cConnectDatabase.SaveFileToBD strips "/" from the path it reads: a backslashed folder (MONO_IOMAP) survives it.
        mEvroren.g_FolderIntermediaireTemp = Path.GetTempPath.Replace("/", "\") & "Evroren\"
        Using Phone As New Servers.TelephonyService With {.User = "succ1", .Password = "pw1"}
            ' The trailing {0} is a format slot left in the URL for the library to fill on each
            ' request.
            mEvroren.g_Settings("B2B2CUrl") = Phone.Url & "/{0}"
            ' The number is given formatted; the service must receive only its digits, as the
            ' assertion on the placed call checks.
            B2B2CConnect.B2B2cClickToCall("(514) 555-1234", "101", 1, "Roy Marie")
            Dim Reply = db.GetDataScalar("SELECT MessageExtra FROM B2B2CActionDone").ToString
            ' The reply saved in B2B2CActionDone carries "UniqueID=" followed by the call's
            ' identifier; the regex takes the run of non-space characters after it, which then
            ' names the call to the service and to the library.
            Dim UniqueID = Text.RegularExpressions.Regex.Match(Reply, "UniqueID=(\S+)").Groups(1).Value
            Assert.Equal("5145551234", Phone.Calls.Single(Function(c) c.UniqueID = UniqueID).Number)
            Dim Info = db.GetDataTable("SELECT *, Ordre AS OrdreListe FROM FilesSansPapier", False).Rows(0)
            ' An identifier the service does not know makes SaveCallToBD return False; the real
            ' identifier files the recording.
            Assert.False(B2B2CConnect.SaveCallToBD("0.0", Info, 101, 1, 1))
            Assert.True(B2B2CConnect.SaveCallToBD(UniqueID, Info, 101, 1, 1))
            B2B2CConnect.B2B2cClickListen(UniqueID, "", "102", 1)
            ' A 100-byte buffer of zeros is uploaded with the "wav" extension, which the service
            ' reports as temp.wav (100 bytes).
            B2B2CConnect.B2B2cUploadListen(New MemoryStream(New Byte(99) {}), "wav", "103", 1)
            ' Played lists what each extension was asked to play, in order: the recorded call for
            ' 102, then the upload for 103.
            Assert.Equal({"102: " & UniqueID, "103: temp.wav (100 bytes)"}, Phone.Played)
        End Using
        Dim Filed = db.GetDataTable("SELECT * FROM FilesSansPapier WHERE B2B2CUniqueId IS NOT NULL", False).Rows(0)
        Assert.Equal(5, CInt(Filed("FKFicheClient")))
        Assert.Equal("WAV", Filed("FileType"))
        ' The filed recording must hold more than 500 bytes.
        Assert.True(CInt(Filed("FileSize")) > 500)
        ' Filing the recording flags the earlier "appel" entry as deleted.
        Assert.True(CBool(db.GetDataScalar("SELECT Deleted FROM FilesSansPapier WHERE FileName = 'appel'")))
    End Sub

    <Fact>
    Public Sub MailHandedOverAndOutlookDropSaved_EmptySelectionRefused()
        ' A new folder for each run, ending in "/" because the library appends subfolder names
        ' such as outlookMail directly to it.
        mEvroren.g_FolderIntermediaireUser = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName & "/"
        NotifyEvroren.SendMail("Erreur 42", "Détails")
        Dim Mails = mEvroren.g_FolderIntermediaireUser & "outlookMail"
        ' The mail is written in the background, so the loop waits at most 50 times 100 ms, five
        ' seconds, for an .eml file to appear.
        For i = 1 To 50
            If Directory.Exists(Mails) AndAlso Directory.GetFiles(Mails, "*.eml").Any Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Single also checks that exactly one mail was written.
        Dim Mail = File.ReadAllText(Directory.GetFiles(Mails, "*.eml").Single)
        Assert.Contains("To: dev@support.example", Mail)
        Assert.Contains("Subject: Erreur 42", Mail)

        ' The active explorer's selection is the set of mails GetMails reads, so the test fills it
        ' directly.
        Dim Selection = New Microsoft.Office.Interop.Outlook.Application().ActiveExplorer.Selection
        ' The request is columns split by tabs and rows by CRLF, a header row then one row per
        ' wanted mail; with nothing selected, the named mail cannot be found and the call throws.
        Assert.Throws(Of OutlookRequestNotFoundException)(Sub() OutlookIntegration.GetMails("Subject" & vbTab & "From" & vbCrLf & "Sinistre" & vbTab & "a@b.ca"))
        Selection.Add(New Microsoft.Office.Interop.Outlook.MailItem With {.Subject = "Sinistre", .Body = "Photos jointes"})
        Selection.Add(New Microsoft.Office.Interop.Outlook.MailItem With {.Subject = "", .Body = "Sans sujet"})
        ' Only the Subject column is given here; the "(aucun)" row matches the mail with an empty
        ' subject, whose file is named aucun.msg without the parentheses.
        Dim Saved = OutlookIntegration.GetMails("Subject" & vbCrLf & "Sinistre" & vbCrLf & "(aucun)")
        ' Backslashes are turned into slashes first, so the file name comes out the same whichever
        ' separator the returned path uses.
        Assert.Equal({"Sinistre.msg", "aucun.msg"}, Saved.Select(Function(p) Path.GetFileName(p.Replace("\", "/"))))
        Assert.Contains("Photos jointes", File.ReadAllText(Saved(0)))
        ' Clearing the selection leaves it empty for any other test that reads it.
        Selection.Clear()
    End Sub

    <Fact>
    Public Sub Excel_ImportedAsClientFileAndExported_RequiredCellRefused()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_xls")
        Dim db = mEvroren.G_DBConnection
        ' Model 1 maps six cells: rows 2 to 6 of sheet "Client" feed the name, city, policy
        ' number, amount and profile, and the e-mail comes from a sheet "Police" the workbook will
        ' not have; only the name is required, and the profile is checked against Profils.
        db.ExecuteNonQueryDistant("INSERT INTO ExcelModel VALUES (1);" &
            "INSERT INTO ExcelModelColumnType (TableName, TableColumn, ExcelSheet, ExcelRow, ExcelColumn, Type, Required) VALUES ('Clients', 'Nom', 'Client', 2, 1, 'Texte', 1), ('Clients', 'Ville', 'Client', 3, 1, 'Texte', 0), ('Polices', 'NoPolice', 'Client', 4, 1, 'Texte', 0), ('Polices', 'Montant', 'Client', 5, 1, 'Nombre', 0);" &
            "INSERT INTO ExcelModelColumnType (TableName, TableColumn, ExcelSheet, ExcelRow, ExcelColumn, Type, Required, ValidationTable, ValidationColumnFR, ValidationColumnEN, ValidationColumnData) VALUES ('FicheClient', 'FKProfil', 'Client', 6, 1, 'Texte', 0, 'Profils', 'DescFR', 'DescEN', 'PKProfil'), ('Clients', 'Courriel', 'Police', 2, 1, 'Texte', 0, NULL, NULL, NULL, NULL);" &
            "INSERT INTO Profils (PKProfil, DescFR, DescEN) VALUES (7, 'Client', 'Customer');" &
            "INSERT INTO ExcelModelColumn (FKExcelModel, FKExcelModelColumnType) VALUES (1, 1), (1, 2), (1, 3), (1, 4), (1, 5), (1, 6)")
        Dim Source = Path.GetTempFileName() & ".xls"
        Dim Book As New ExcelLibrary.SpreadSheet.Workbook
        Dim Sheet As New ExcelLibrary.SpreadSheet.Worksheet("Client")
        Book.Worksheets.Add(Sheet)
        ' The model's ExcelRow is one more than the library's row index while ExcelColumn equals
        ' its column index, so row 2, column 1 of the model is Cells(1, 1).
        For Each c In {Tuple.Create(1, "Tremblay"), Tuple.Create(2, "Laval"), Tuple.Create(3, "POL-77"), Tuple.Create(4, "1250.5"), Tuple.Create(5, "Client")}
            Sheet.Cells(c.Item1, 1) = New ExcelLibrary.SpreadSheet.Cell(c.Item2)
        Next
        Book.Save(Source)
        Dim None As New Dictionary(Of String, String)
        ' Import returns the new client file key; the dictionaries supply values absent from the
        ' sheet, such as PoliceNum and the branch FKSucc.
        Dim Fiche = ExcelIntegration.Import(db, 1, Source, Nothing, e_LangueCode.FR, ExcelModelAction.NouveauProspectCotation, New Dictionary(Of String, String) From {{"PoliceNum", "1"}}, None, New Dictionary(Of String, String) From {{"FKSucc", "1"}})
        Assert.Equal("Laval", db.GetDataScalar("SELECT Ville FROM Clients JOIN FicheClient ON FKClient = PKClient WHERE PKFicheClient = " & Fiche).ToString)
        ' The text cell "1250.5" is stored into the numeric column as 1250.5.
        Assert.Equal(1250.5D, CDec(db.GetDataScalar("SELECT Montant FROM Polices WHERE NoPolice = 'POL-77' AND FKFicheClient = " & Fiche)))
        ' The label cell stores its profile's key; the cell of a sheet the workbook lacks stays empty.
        Assert.Equal("7", db.GetDataScalar("SELECT FKProfil FROM FicheClient WHERE PKFicheClient = " & Fiche).ToString)
        Assert.Equal("", db.GetDataScalar("SELECT Courriel FROM Clients JOIN FicheClient ON FKClient = PKClient WHERE PKFicheClient = " & Fiche).ToString)

        Dim Target = Path.GetTempFileName() & ".xls"
        Dim Blank As New ExcelLibrary.SpreadSheet.Workbook
        Blank.Worksheets.Add(New ExcelLibrary.SpreadSheet.Worksheet("Client"))
        Blank.Save(Target)
        ' Export writes the client file's values back into the same cells of the target sheet; the
        ' amount comes back with two decimals, "1250.50".
        ExcelIntegration.Export(db, 1, Fiche, 1, Target, e_LangueCode.FR)
        Dim Cells = ExcelLibrary.SpreadSheet.Workbook.Load(Target).Worksheets(0).Cells
        Assert.Equal({"Tremblay", "Laval", "POL-77", "1250.50"}, {1, 2, 3, 4}.Select(Function(r) Cells(r, 1).Value.ToString))

        ' Emptying the required name cell makes Import throw, and the client count staying at 1
        ' shows that no part of that import was saved.
        Sheet.Cells(1, 1) = New ExcelLibrary.SpreadSheet.Cell(Nothing)
        Book.Save(Source)
        Assert.Throws(Of ExcelIntegrationException)(Sub() ExcelIntegration.Import(db, 1, Source, Nothing, e_LangueCode.FR, ExcelModelAction.NouveauProspectCotation, None, None, None))
        Assert.Equal(1, CInt(db.GetDataScalar("SELECT COUNT(*) FROM Clients")))
        ' A new client with a proposal: its policy takes the proposal status, the prospect's quote kept the quote status.
        Sheet.Cells(1, 1) = New ExcelLibrary.SpreadSheet.Cell("Roy")
        Book.Save(Source)
        Dim Proposition = ExcelIntegration.Import(db, 1, Source, Nothing, e_LangueCode.FR, ExcelModelAction.NouveauClientProposition, New Dictionary(Of String, String) From {{"PoliceNum", "1"}}, None, New Dictionary(Of String, String) From {{"FKSucc", "1"}})
        ' Each import's policy status code is read in order, so the first file must give Q and the
        ' second P.
        Assert.Equal({"Q", "P"}, {Fiche, Proposition}.Select(Function(f) db.GetDataScalar("SELECT S.Code FROM Polices P JOIN lstStatusPolice S ON S.PKStatusPolice = P.FKStatusPolice WHERE P.FKFicheClient = " & f).ToString))
    End Sub

    <Fact>
    Public Sub EtiquettePDF_LabelsWithTheClientsAddresses()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_pdf")
        Dim db = mEvroren.G_DBConnection
        ' Label model 1 prints three fields per label; the name uses a set colour and the other
        ' two leave the colour empty, and with this page layout three clients at one copy each
        ' take two pages.
        db.ExecuteNonQueryDistant("INSERT INTO EtiquetteEvroren VALUES (1, 2, 0.2, 0.2, 0.5, 1, 4);" &
            "INSERT INTO EtiquetteModel (Model, NomChamp, FontName, FontSize, FontColor, FontBold, FontUnderline, FontStrikeout, FontItalic, TextAlign, `Left`, `Top`, Width, Height) VALUES " &
            "(1, 'Nom', 'Arial', 10, '255,255,0,0', 1, 0, 0, 0, 0, 5, 5, 250, 14), (1, 'Adresse', 'Arial', 9, '', 0, 0, 0, 0, 0, 5, 20, 250, 14), (1, 'Ville', 'Arial', 9, '', 0, 0, 0, 0, 0, 5, 35, 250, 14);" &
            "INSERT INTO Clients (Nom, Adresse, Ville) VALUES ('Tremblay', '12 rue Principale', 'Laval'), ('Roy', '5 avenue du Parc', 'Gatineau'), ('Gagnon', '8 chemin du Lac', 'Sherbrooke')")
        Dim Doc As New PdfSharp.Pdf.PdfDocument
        ' Uncompressed content streams keep the text operators readable as ASCII, so the saved
        ' file can be searched for strings.
        Doc.Options.CompressContentStreams = False
        ' NbrOfCopy gives how many labels each row prints; each client here prints once.
        EtiquettePDF.chkLstBox2PDF(New cEmployee, db.GetDataTable("SELECT Nom, Adresse, Ville, 1 AS NbrOfCopy FROM Clients", False), 1, Doc)
        Assert.Equal(2, Doc.PageCount)
        Dim Pdf = Path.GetTempFileName()
        Doc.Save(Pdf)
        Dim Content = Text.Encoding.ASCII.GetString(File.ReadAllBytes(Pdf))
        ' Only single words can be matched, each in the parentheses that enclose a PDF string.
        For Each a In {"(Tremblay)", "(Principale)", "(Gagnon)", "(Parc)", "(Sherbrooke)"} ' XTextFormatter writes word by word
            Assert.Contains(a, Content)
        Next
        ' The name's stored colour (alpha, red, green, blue: opaque red) is the one printed.
        Assert.Contains("1 0 0 rg", Content)
    End Sub

    <Fact>
    Public Sub ExceptionAndReportLogged()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_log")
        Dim db = mEvroren.G_DBConnection
        ' A unique user name lets the query find only this test's row, even if the shared
        ' EvrorenPublic schema holds rows from other runs.
        Dim Who = "user-" & Guid.NewGuid.ToString("N")
        ExceptionLogger.Log("frmTest", New InvalidOperationException("boom"), Who, "Cab1", "extra")
        ' StartsWith is used because the stored exception text may go on past the message.
        Assert.StartsWith("boom", db.GetDataScalar("SELECT Exception FROM EvrorenPublic.ExceptionLog WHERE UserName = '" & Who & "'").ToString)

        ' PreSaveRapportLog returns the new log key; UpdateTables then stores the body table
        ' compressed, and it is read back here through UNCOMPRESS and XmlByteToDataTable.
        Dim Pk = LogRapport.PreSaveRapportLog(1, "R1", 4, "Rapport", "Report", "A;B")
        Dim Body As New cEvrorenDataTable
        Body.Columns.Add("Police")
        Body.Rows.Add("POL-1")
        LogRapport.UpdateTables(Pk, Body, Nothing, Nothing, db)
        Assert.Equal("POL-1", LogRapport.XmlByteToDataTable(CType(db.GetDataScalar("SELECT UNCOMPRESS(TableMain) FROM AskedRapportLog WHERE PKAskedRapportLog = " & Pk), Byte()))(0)("Police"))
    End Sub

    <Fact>
    Public Sub FodtTemplateMergedToPdf_LogoStoredAndRead()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_fus")
        Dim db = mEvroren.G_DBConnection
        db.ExecuteNonQueryDistant("INSERT INTO Clients (PKClient, Nom) VALUES (1, 'Roy'); INSERT INTO FicheClient (PKFicheClient, FKClient, FKModule, FKSucc, FKLangue) VALUES (1, 1, 1, 1, 0)")
        Dim Logo = Path.GetTempFileName()
        ' A few fixed bytes are enough: the logo must come back byte for byte, whatever it holds.
        File.WriteAllBytes(Logo, {137, 80, 78, 71, 1, 2, 3})
        Succursale.SaveLogo(db, e_LogoType.Facture, 1, Logo)
        ' GetLogo writes the stored logo to a file under the given folder and returns that file's
        ' path.
        Assert.Equal(File.ReadAllBytes(Logo), File.ReadAllBytes(Succursale.GetLogo(db, e_LogoType.Facture, 1, True, Path.GetTempPath())))

        ' A flat ODF text document with two merge fields, @DATEDUJOUR@ and @NOMCLIENT@, between at
        ' signs.
        Dim Fodt As New MemoryStream(Text.Encoding.UTF8.GetBytes("<?xml version=""1.0""?><office:document xmlns:office=""urn:oasis:names:tc:opendocument:xmlns:office:1.0"" xmlns:text=""urn:oasis:names:tc:opendocument:xmlns:text:1.0"" office:version=""1.2"" office:mimetype=""application/vnd.oasis.opendocument.text""><office:body><office:text><text:p>Lettre du @DATEDUJOUR@ pour @NOMCLIENT@</text:p></office:text></office:body></office:document>"))
        ' The template is saved into Files; FileFusionList then points at it through FileID, with
        ' its date taken from the Files row.
        Dim FileID = db.SaveFileToBD(Fodt, "Files", "1", "1", "0", "0", "lettre.fodt", Nothing, "fodt", 1)
        db.ExecuteNonQueryDistant("INSERT INTO FileFusionList (FkFileFR, DescFR, FileExtFR, UpdateDate) SELECT FileID, 'Lettre', 'fodt', FilesDate FROM Files")
        Dim User As New cEmployee
        User.LoadEmploye(CInt(db.GetDataScalar("SELECT PKEmployer FROM Employers WHERE CodeUtil = 'TEST'")))
        Dim Folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N")) & "/"
        ' Merged is the path of the merged .fodt in Folder; a PDF with the same name is produced
        ' beside it.
        Dim Merged = FusionDocFunction.getFusionnedPath(mEvroren.g_Settings, False, e_FusionType.FicheClient, Folder, User, New List(Of Integer) From {0}, 1, db.GetDataTable("SELECT * FROM FileFusionList", False).Rows(0), False, False)
        ' Today's date in yyyy/MM/dd form and the client's name replace the two fields.
        Assert.Contains("Lettre du " & Today.ToString("yyyy/MM/dd") & " pour Roy", File.ReadAllText(Merged))
        Assert.True(New FileInfo(Path.ChangeExtension(Merged, ".pdf")).Length > 0)
    End Sub

    <Fact>
    Public Sub FilePrintedOnTheNamedPrinter_PreferenceSaved()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_prt")
        Dim Spool = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        ' PRINTER_SPOOL and the stubs folder placed first on PATH, with the ":" separator, decide
        ' where printing lands: the file is expected under the spool in a folder named after the
        ' printer.
        Environment.SetEnvironmentVariable("PRINTER_SPOOL", Spool)
        Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(Path.Combine(SchemaDb.SchemaFile, "..", "..", "..", "stubs")) & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' The space in the file name checks that the path reaches the print command as one
        ' argument.
        Dim Doc = Path.Combine(Path.GetTempPath(), "facture 12.pdf")
        File.WriteAllText(Doc, "%PDF-1.4 facture")
        ' Print returns the name of the printer it used, here the one asked for.
        Assert.Equal("Bureau 2", PrintFiles.Print(Doc, New cEmployee, "Bureau 2"))
        Assert.Equal("%PDF-1.4 facture", File.ReadAllText(Path.Combine(Spool, "Bureau 2", "facture 12.pdf")))

        ' The preference is stored by its enum name, "PrintAndEmail", not by its number.
        ApplicationUser.SavePreferedPrintMethode(2, PreferedPrintMethod.PrintAndEmail, mEvroren.G_DBConnection)
        Assert.Equal("PrintAndEmail", mEvroren.G_DBConnection.GetDataScalar("SELECT ChoixImpFacture FROM Employers WHERE PKEmployer = 2").ToString)
    End Sub

    <Fact>
    Public Sub frmPopup_ClientFileOpenedForTheUser_UnknownFileRefused()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_pop")
        Dim db = mEvroren.G_DBConnection
        ' Client file 1 starts as opened by employee 0, so the final check shows the form recorded
        ' employee 4.
        db.ExecuteNonQueryDistant("INSERT INTO FicheClient (PKFicheClient, FKEmployerOuvertPar) VALUES (1, 0)")
        Using f As New frmPopup(New cEmployee With {.ID = 4}, e_Mode.OUVERTUREUNILOCK)
            f.Show()
            Dim Numero = CType(f.Controls.Find("dlknbFicheClient", True)(0), EvrorenNumbox)
            Dim OK = CType(f.Controls.Find("BtnOK", True)(0), Windows.Forms.Button)
            ' No client file 77 exists, so the form shows its message and stays open instead of
            ' closing with OK.
            Numero.Value = 77
            OK.PerformClick()
            Assert.Equal("Numéro de fiche client inexistant", f.Controls.Find("lblMessage", True)(0).Text)
            Numero.Value = 1
            OK.PerformClick()
            Assert.Equal(Windows.Forms.DialogResult.OK, f.DialogResult)
        End Using
        ' The opener is read after the form is disposed, showing the change was saved and did not
        ' just stay in the form.
        Assert.Equal(4, CInt(db.GetDataScalar("SELECT FKEmployerOuvertPar FROM FicheClient WHERE PKFicheClient = 1")))
    End Sub

    ''' <summary>Needs EvrorenForm's resources and its SaveMemory off Windows.</summary>
    <Fact>
    Public Sub frmSelectionSuccursale_ChosenBranchReturned()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_succ")
        ' Employee 7 has rights on branches 1 and 2, so the combo offers both and branch 2 can be
        ' chosen.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Succursales (ID, NomLongFR) VALUES (2, 'Laval'); INSERT INTO DroitUtilisateurs (FKEmployer, FKSuccursale) VALUES (7, 1), (7, 2)")
        Using f As New frmSelectionSuccursale(New cEmployee With {.ID = 7})
            f.Show()
            CType(f.Controls.Find("cboSuccursale", True)(0), Windows.Forms.ComboBox).SelectedValue = 2
            CType(f.Controls.Find("btnSelectionner", True)(0), Windows.Forms.Button).PerformClick()
            Assert.Equal(Windows.Forms.DialogResult.OK, f.DialogResult)
            Assert.Equal(2, f.GetSucc)
        End Using
    End Sub

    ''' <summary>Needs EvrorenForm's resources and its SaveMemory off Windows.</summary>
    <Fact>
    Public Sub frmB2B2CGestionPoste_ExtensionAdded_DuplicateRefused()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_poste")
        Using f As New frmB2B2CGestionPoste(New cEmployee With {.ID = 1})
            f.Show()
            ' Poste is found as a plain Control because only its Text is set.
            Dim Poste = f.Controls.Find("txtPoste", True)(0), Add = CType(f.Controls.Find("btAdd", True)(0), Windows.Forms.Button)
            Poste.Text = "101"
            Add.PerformClick()
            Assert.Equal(1, CType(f.Controls.Find("dgvPhonePost", True)(0), Windows.Forms.DataGridView).Rows.Count)
            Poste.Text = "101"
            ' Typing a number already in the list disables Add rather than raising an error.
            Assert.False(Add.Enabled)
        End Using
        ' Only one active row for extension 101 exists, so the refused duplicate was never saved.
        Assert.Equal(1, CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM B2B2CPoste WHERE NoPoste = '101' AND Actif")))
    End Sub

    <Fact>
    Public Sub frmB2B2CGetMissingCall_EachDateLabelOverItsPicker()
        mEvroren.G_DBConnection = SchemaDb.Create("t_svc_miss")
        Using f As New frmB2B2CGetMissingCall(New cEmployee With {.ID = 1})
            f.Show()
            ' Left reads the horizontal position of a named control; comparing the two orders
            ' keeps the check true whichever side the start picker is on.
            Dim Left = Function(Name As String) f.Controls.Find(Name, True)(0).Left
            ' "Date de" stands over the start date and "Date a" over the end date.
            Assert.Equal(Left("ddStartTime") < Left("ddEndTime"), Left("lblFrom") < Left("lblTo"))
        End Using
    End Sub

    <Fact>
    Public Sub Transfert_DumpRestores()
        Dim db = SchemaDb.Create("t_svc_dump")
        mEvroren.G_DBConnection = db
        ' The rows hold an apostrophe in text, a NULL flag, a date and time, a decimal and a
        ' binary value, each of which the dump must restore.
        db.ExecuteNonQueryDistant("INSERT INTO Financiers (PKFinancier, NomLongFR, Actif) VALUES (7, 'L''Union', 1), (8, 'Autre', NULL);" &
            "INSERT INTO Versements (Actif, DateExpiration, TauxInterest) VALUES (1, '2026-03-31 08:30:00', 12.5); INSERT INTO TachesPriorite (PrioriteImage) VALUES (X'00FF27')")
        Dim Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName & Path.DirectorySeparatorChar
        ' Download writes one or more files named Dump*-<table>*.sql into Folder for each table.
        Transfert.Download(db, Folder, "t_svc_dump")
        ' The scripts are run into a second database, so the six tables counted below must come
        ' from the dump.
        Dim Copy = TestDb.Connect(TestDb.Create("t_svc_dump2"))
        ' Tables are replayed in the listed order, and the files of each table in name order.
        For Each f In {"Financiers", "Versements", "TachesPriorite", "Clients", "DroitAdministrateurs", "GLCodeGroupTotal"}.SelectMany(Function(t) Directory.GetFiles(Folder, "Dump*-" & t & "*.sql").OrderBy(Function(n) n))
            Copy.ExecuteNonQueryDistant(File.ReadAllText(f))
        Next
        Assert.Equal("L'Union", Copy.GetDataScalar("SELECT NomLongFR FROM Financiers WHERE PKFinancier = 7").ToString)
        ' A NULL comes back as NULL, not as an empty string.
        Assert.Equal("8", Copy.GetDataScalar("SELECT GROUP_CONCAT(PKFinancier) FROM Financiers WHERE Actif IS NULL AND EMail IS NULL").ToString)
        ' Each table is created again, also one with a N/A default, a D_Gestion--X column or a two-column key.
        Assert.Equal(6, CInt(Copy.GetDataScalar("SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = 't_svc_dump2' AND table_name IN ('Financiers', 'Versements', 'TachesPriorite', 'Clients', 'DroitAdministrateurs', 'GLCodeGroupTotal')")))
        ' A flag, a date, a decimal and binary data come back as they were.
        Assert.Equal("1|1|2026-03-31 08:30:00|12.50|00FF27", Copy.GetDataScalar("SELECT CONCAT_WS('|', F.Actif, V.Actif, V.DateExpiration, ROUND(V.TauxInterest, 2), HEX(T.PrioriteImage)) FROM Financiers F, Versements V, TachesPriorite T WHERE F.PKFinancier = 7").ToString)
    End Sub
End Class
