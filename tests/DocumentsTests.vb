Imports System.IO.Compression
Imports DocumentFormat.OpenXml.Packaging
Imports MySql.Data.MySqlClient
Imports W = DocumentFormat.OpenXml.Wordprocessing

''' <summary>Document merge, Word and Excel export, SimplePIN, dates.</summary>
Public Class DocumentsTests

    ''' <summary>
    ''' Does nothing. It is passed as the callback argument of the merge calls, so they run without
    ''' any user interface reacting to them.
    ''' </summary>
    Private Shared Sub Rien(Args As Object)
    End Sub

    ''' <summary>A schema database holding client "Côté & {Fils}", Émilie, of Montréal; returns its FicheClient key.</summary>
    Private Shared Function ClientDb(Name As String) As Integer
        ' Every later helper and merge call reads the global G_DBConnection, so this assignment
        ' must come before any insert or merge in the test.
        mEvroren.G_DBConnection = SchemaDb.Create(Name)
        ' The FicheClient row is inserted first because the Clients row needs its key in
        ' FKFicheClient. The keys for module, employee, branch and firm all point at rows the
        ' schema database is expected to hold.
        Dim Fiche = G_DBConnection.Insert("FicheClient", New Dictionary(Of String, String) From {{"FKModule", "1"}, {"FKEmploye", "2"}, {"FKSucc", "1"}, {"FKCabinet", "1"}})
        ' The name mixes an ampersand, braces and accented letters. One value therefore exercises
        ' RTF escaping of braces and non-ASCII text, XML escaping of the ampersand, and plain text
        ' in Word runs.
        Dim Client = G_DBConnection.Insert("Clients", New Dictionary(Of String, String) From {{"Nom", "Côté & {Fils}"}, {"Prenom", "Émilie"}, {"Ville", "Montréal"}, {"Province", "QC"}, {"FKFicheClient", Fiche.ToString}})
        ' The two rows point at each other, so the client key can only be written back into
        ' FicheClient once the Clients insert has produced it.
        G_DBConnection.Update("FicheClient", New Dictionary(Of String, String) From {{"FKClient", Client.ToString}}, "PKFicheClient = " & Fiche)
        Return Fiche
    End Function

    ''' <summary>
    ''' Runs raw SQL on a new connection of its own, built from the test host and the given database
    ''' name. The Using block closes that connection when the call ends.
    ''' </summary>
    Private Shared Sub Sql(Name As String, Texte As String)
        Using cn As New MySqlConnection("Server=" & TestDb.Host & ";Database=" & Name & ";Uid=evroren;Pwd=evroren;SSL Mode=none;Allow User Variables=true")
            cn.Open()
            ' The whole text is sent as one command, so callers can chain several statements
            ' separated by semicolons in a single call.
            Call New MySqlCommand(Texte, cn).ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function Utilisateur() As cEmployee
        Dim User As New cEmployee
        User.LoadEmploye(2)
        Return User
    End Function

    <Fact>
    Public Sub MergeRtfFodtOdtDocxWithClientValues()
        Dim Fiche = ClientDb("t_doc_fusion")
        Dim User = Utilisateur()
        Dim Polices As New List(Of Integer) From {0}

        ' Holds four fields: first name, last name, city and user.
        Dim Rtf = "{\rtf1\ansi @PRENOMCLIENT@ @NOMCLIENT@, @VILLECLIENT@ (@UTILISATEUR@)\par}"
        ' FusionRTF rewrites the text variable it is given, so the assertion below checks that
        ' variable rather than a return value.
        cFusion.FusionRTF(Rtf, Fiche, Polices, 0, 0, "FR", User, e_FusionType.FicheClient, AddressOf Rien, False, "", False, False)
        Assert.Equal("{\rtf1\ansi \u201?milie C\u244?t\u233? & \{Fils\}, Montr\u233?al (Test Utilisateur)\par}", Rtf)

        Dim Fodt = "<office:document xmlns:office=""urn:oasis:names:tc:opendocument:xmlns:office:1.0"" xmlns:text=""urn:oasis:names:tc:opendocument:xmlns:text:1.0""><office:body><office:text><text:p>@NOMCLIENT@</text:p></office:text></office:body></office:document>"
        ' The same call with True instead of False treats the text as flat ODF XML. The merged
        ' ampersand must come out escaped, or LoadXml on the next lines would throw.
        cFusion.FusionRTF(Fodt, Fiche, Polices, 0, 0, "FR", User, e_FusionType.FicheClient, AddressOf Rien, True, "", False, False)
        Dim Content As New Xml.XmlDocument
        Content.LoadXml(Fodt)
        ' InnerText unescapes the XML, so the client name compares equal to the raw value stored
        ' in the database.
        Assert.Equal("Côté & {Fils}", Content.DocumentElement.InnerText)

        Dim Odt = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".odt")
        ' Builds a minimal .odt archive holding only content.xml. Disposal runs in reverse order,
        ' so the writer flushes into the entry before the archive closes.
        Using Zip = ZipFile.Open(Odt, ZipArchiveMode.Create), Writer = New StreamWriter(Zip.CreateEntry("content.xml").Open())
            Writer.Write("<office:document-content><text:p>@PRENOMCLIENT@ de @VILLECLIENT@</text:p></office:document-content>")
        End Using
        ' The field values are computed once by GetChampFusion and handed in. FusionODT.Replace
        ' then rewrites content.xml inside the file on disk.
        FusionODT.Replace(G_DBConnection, Odt, cFusion.GetChampFusion(Fiche, Polices, 0, 0, "FR", e_FusionType.FicheClient, Nothing, Nothing, Nothing, Nothing, User, "", False))
        Using Zip = ZipFile.OpenRead(Odt), Reader = New StreamReader(Zip.GetEntry("content.xml").Open())
            Assert.Contains("<text:p>Émilie de Montréal</text:p>", Reader.ReadToEnd)
        End Using

        ' Declared as Stream because FusionDocx takes the stream itself and writes the merged
        ' document back into it. The stream is then reopened from the same object below.
        Dim Docx As Stream = New MemoryStream
        Using Doc = WordprocessingDocument.Create(Docx, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            ' The @NOMCLIENT@ field is split over two runs on purpose. The merge has to join run
            ' texts to find a field that Word stored in pieces.
            Doc.AddMainDocumentPart().Document = New W.Document(New W.Body(New W.Paragraph(
                New W.Run(New W.Text("Client : @NOM")), New W.Run(New W.Text("CLIENT@ ")), New W.Run(New W.Text("(@VILLECLIENT@)")))))
        End Using
        cFusion.FusionDocx(Docx, Fiche, Polices, 0, 0, "FR", User, e_FusionType.FicheClient, AddressOf Rien, "", False)
        Using Doc = WordprocessingDocument.Open(Docx, False)
            Assert.Equal("Client : Côté & {Fils} (Montréal)", Doc.MainDocumentPart.Document.Body.InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub FieldsUsedByStoredDocxIndexed()
        ClientDb("t_doc_champs")
        ' The stream is only read back after Position is reset. Without that reset SaveFileToBD
        ' would start reading at the end and store an empty file.
        Dim Docx As New MemoryStream
        Using Doc = WordprocessingDocument.Create(Docx, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            Doc.AddMainDocumentPart().Document = New W.Document(New W.Body(New W.Paragraph(New W.Run(New W.Text("@NOM")), New W.Run(New W.Text("CLIENT@")))))
        End Using
        Docx.Position = 0
        G_DBConnection.SaveFileToBD(Docx, "Files", "1", "1", "0", "0", "lettre.docx", Nothing, "docx", 2)
        ' Lists every stored file in FileFusionList with its date. UpdateAllFusionMissingChampUsed
        ' then fills in ChampFR, the fields each listed file uses.
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO FileFusionList (FkFileFR, UpdateDate) SELECT FileID, FilesDate FROM Files")
        cFunctions.UpdateAllFusionMissingChampUsed()
        ' The field split over two runs is still found and stored in quotes. With one field the
        ' list is just '@NOMCLIENT@'.
        Assert.Equal("'@NOMCLIENT@'", G_DBConnection.GetDataScalar("SELECT ChampFR FROM FileFusionList"))
    End Sub

    <Fact>
    Public Sub TableExportsToDocxAndXls()
        ' Two columns and two rows. The accented values check that text survives each export
        ' unchanged.
        Dim Table As New cEvrorenDataTable With {.TableName = "Clients"}
        Table.Columns.Add("Nom")
        Table.Columns.Add("Ville")
        Table.Rows.Add("Côté", "Montréal")
        Table.Rows.Add("Roy", "Laval")

        Dim Docx = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".docx")
        WordDocX.CreateWordDocx.CreateDocXFromTable(Table, Docx)
        Using Doc = WordprocessingDocument.Open(Docx, False)
            ' Joins each Word table row's cell texts with "|", so the header row and each data row
            ' become one comparable string, in document order.
            Dim Lignes = Doc.MainDocumentPart.Document.Body.Descendants(Of W.TableRow).Select(Function(r) String.Join("|", r.Descendants(Of W.TableCell).Select(Function(c) c.InnerText)))
            Assert.Equal({"Nom|Ville", "Côté|Montréal", "Roy|Laval"}, Lignes)
        End Using

        Dim Xls = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".xls")
        Call New DataToExcell().Table2Excell(Xls, Table)
        Using F = File.OpenRead(Xls)
            ' The Excel export names its sheet "Sheet 1". Row 0 holds the column names and rows 1
            ' and 2 hold the data.
            Dim Feuille = New NPOI.HSSF.UserModel.HSSFWorkbook(F).GetSheet("Sheet 1")
            Assert.Equal({"Nom", "Côté", "Roy"}, Enumerable.Range(0, 3).Select(Function(i) Feuille.GetRow(i).GetCell(0).StringCellValue))
            Assert.Equal("Laval", Feuille.GetRow(2).GetCell(1).StringCellValue)
        End Using
    End Sub

    <Fact>
    Public Sub DateTextInFrenchAndEnglish()
        ' With French language and the default case, the month prints as an upper-case
        ' three-letter abbreviation. The hour has no leading zero, while minutes and seconds keep
        ' two digits, so 9:05:07.
        Dim D As New clsDate With {.System = New Date(2024, 8, 5, 9, 5, 7)}
        Assert.Equal("05-AOÛ-2024 9:05:07", D.TextDateHeure)
        D.Langue = clsDate.Lang_Date.dt_Anglais
        D.CaseDate = clsDate.Case_Date.dt_Normal
        ' English with normal case gives "Aug" in mixed case.
        Assert.Equal("05-Aug-2024", D.Text)
        ' The MMJJAAAA layout puts month, day and year with dashes, and a leap day is accepted.
        Assert.Equal("02-29-2024", D.ConvertirDateToString(New Date(2024, 2, 29), clsDate.Type_Date.MMJJAAAA))
        D.Langue = clsDate.Lang_Date.dt_Francais
        ' Setting Text parses the string back into System. The month is given in mixed case
        ' ("Fév") here, after the upper-case form printed above.
        D.Text = "01-Fév-2023"
        Assert.Equal(New Date(2023, 2, 1), D.System)
        Assert.Equal("Février", D.NomMoisComplet())
    End Sub

    <Fact>
    Public Sub DateValidityEdges()
        Dim D As New clsDate
        Assert.True(D.EstValideDate(2024, 2, 29))
        ' 1900 is divisible by 100 but not by 400, so it has no 29 February. 2024 does.
        Assert.False(D.EstValideDate(1900, 2, 29))
        Assert.False(D.EstValideDate(2024, 13, 1))
        ' Day 0 and month 13 are both out of range.
        Assert.False(D.EstValideDate(2024, 4, 0))
        ' An impossible date typed in is cancelled for the caller once its message is closed.
        Dim Cancel = False
        ' ValidateDate shows a modal message box. A WinForms timer ticks on this same thread while
        ' the modal loop pumps messages, so every 200 ms it closes any open message box and lets
        ' the call return.
        Using t As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
            AddHandler t.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form).Where(Function(f) f.GetType.Name = "MessageBoxForm").ToList.ForEach(Sub(f) f.Close())
            D.ValidateDate(Cancel, "30-FÉV-2023")
        End Using
        Assert.True(Cancel)
    End Sub

    ''' <summary>The column expression of the one-character year layout gives in MariaDB the text DateToString gives.</summary>
    <Fact>
    Public Sub YearCodeColumnMatchesDateToString()
        ' The date layout under test is set once. It drives both the MariaDB column expression and
        ' the .NET conversion.
        Dim D As New clsDate With {.TypeDate = clsDate.Type_Date.YAMMJJ}
        Dim Db = TestDb.Connect(TestDb.Create("t_date_yammjj"))
        For Each Jour In {New Date(2000, 1, 1), New Date(2024, 3, 5), New Date(2031, 7, 9)}
            ' The date is wrapped in a one-row derived table whose column is named d. The
            ' expression from ColMySql2Format("d") is then evaluated by the server and compared
            ' with the .NET text for the same day.
            Assert.Equal(D.ConvertirDateToString(Jour), Db.GetDataScalar("SELECT " & D.ColMySql2Format("d") & " FROM (SELECT DATE '" & Jour.ToString("yyyy-MM-dd") & "' AS d) t").ToString)
            ' Converting to text and back must give the original date for each of the three sample
            ' days.
            Assert.Equal(Jour, D.ConvertirStringToDate(D.ConvertirDateToString(Jour)))
        Next
    End Sub

    <Fact>
    Public Sub XlsSplitsSheetsAt35000Rows()
        Dim Table As New cEvrorenDataTable
        Table.Columns.Add("No", GetType(Integer))
        ' 35001 data rows, one more than a single sheet holds in this export, so a second sheet
        ' must appear.
        For i = 1 To 35001
            Table.Rows.Add(i)
        Next
        Dim Xls = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".xls")
        Call New DataToExcell().Table2Excell(Xls, Table)
        Using F = File.OpenRead(Xls)
            Dim Classeur = New NPOI.HSSF.UserModel.HSSFWorkbook(F)
            ' Row 0 is the header, so row index 34999 holds value 34999. The integer column is
            ' written as text, which is why StringCellValue is read.
            Assert.Equal("34999", Classeur.GetSheet("Sheet 1").GetRow(34999).GetCell(0).StringCellValue)
            ' Sheet 2 repeats the header in row 0, so row 1 holds 35000 and row 2 holds 35001.
            Assert.Equal("35001", Classeur.GetSheet("Sheet 2").GetRow(2).GetCell(0).StringCellValue)
            Assert.Equal("No", Classeur.GetSheet("Sheet 2").GetRow(0).GetCell(0).StringCellValue)
        End Using
    End Sub

    <Fact>
    Public Sub SimplePinInvoiceSentAndStored()
        Dim Fiche = ClientDb("t_doc_simplepin")
        Dim Client = G_DBConnection.GetDataScalar("SELECT FKClient FROM FicheClient WHERE PKFicheClient = " & Fiche)
        ' Starts a local HTTP service on a free port with the given authorization and token. Its
        ' Url is what the code under test must call.
        Using Service As New SimplePinService(Port.GetAvailablePort(), "Basic ZXZyb3Jlbg==", "jeton")
            ' ConfigSimplePIN holds the URL, authorization and token separated by semicolons.
            ' LoadInfoSimplePIN(1) reads them back from financier 1, which the policy row links
            ' to.
            Sql("t_doc_simplepin", "INSERT INTO Financiers (PKFinancier, Integration, ConfigSimplePIN) VALUES (1, 'SimplePIN', '" & Service.Url & ";Basic ZXZyb3Jlbg==;jeton');" &
                "INSERT INTO Polices (FKFicheClient, PoliceNum, FKMode, FKFinancier) VALUES (" & Fiche & ", 1, 1, 1);" &
                "INSERT INTO Factures (NoFacture, FkFicheClient, PKPolice, NoPolice, MontantTotal, TaxeMontan, TaxeTaux, DateEff, DateEch, DateFact) VALUES " &
                "('F-100', " & Fiche & ", 1, 'P-1', 1000, 90, 9, '2024-01-01', '2025-01-01', '2023-12-15');" &
                "INSERT INTO Operation (NoFacture, FKClient) VALUES ('F-100', " & Fiche & ")")

            ' Sends the invoice and returns the payment link. The link is also saved on the
            ' invoice's Operation row, and each request is logged in SimplePinDemande.
            Dim Lien = nsSimplePim.SimplePINv2.AddNewInvoice(Client, Fiche, "F-100", False)

            Assert.StartsWith(Service.Url & "customer/payment-form?invoiceId=", Lien)
            Assert.Equal(Lien, G_DBConnection.GetDataScalar("SELECT SimplePinUrl FROM Operation WHERE NoFacture = 'F-100'"))
            Dim Demandes = G_DBConnection.GetDataTable("SELECT UrlToUse, Retour FROM SimplePinDemande ORDER BY PKSimplePinDemande")
            ' Three requests in order: a customer lookup, then adding the customer, then adding
            ' the invoice.
            Assert.Equal({"customer/list", "customer/add", "invoice/add"}, Demandes.Rows.Cast(Of DataRow).Select(Function(r) r("UrlToUse").ToString))
            ' The customer id sent is "C", the client file key, "-A", then the client key.
            Assert.Contains("<customer_id>C" & Fiche & "-A" & Client & "</customer_id>", Demandes.Rows(2)("Retour").ToString)
            ' The total sent is MontantTotal plus TaxeMontan, 1000 + 90 = 1090.00, with two
            ' decimals.
            Assert.Contains("<total>1090.00</total>", Demandes.Rows(2)("Retour").ToString)
            ' An invoice number without an invoice row sends nothing and gives no document.
            Assert.Null(nsSimplePim.SimplePINv2.addInvoiceToClient(Client, "F-999", Fiche, False, nsSimplePim.SimplePINv2.LoadInfoSimplePIN(1)))
        End Using
        ' The service gone (no response): a POST gives a FAIL status, a GET Nothing, their messages closed.
        Using t As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
            AddHandler t.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form).Where(Function(f) f.GetType.Name = "MessageBoxForm").ToList.ForEach(Sub(f) f.Close())
            ' The service was disposed with the Using block above, so its URL no longer answers. A
            ' POST reports a status text starting with FAIL instead of throwing.
            Assert.StartsWith("FAIL", nsSimplePim.SimplePINv2.DemandeXML("<a/>", "customer/list", nsSimplePim.SimplePINv2.LoadInfoSimplePIN(1)).DocumentElement.InnerText)
            Assert.Null(nsSimplePim.SimplePINv2.getCountries("FR", nsSimplePim.SimplePINv2.LoadInfoSimplePIN(1)))
        End Using
        ' Instalments of an invoice with cents under a French culture (decimal comma): 1000.50 in four quarters.
        Sql("t_doc_simplepin", "INSERT INTO Versements (PKVersements, HonOnFirst, FraisOnFirst, DescFR, DescEN, TauxInterest, MontantInteret, NbTransaction) VALUES (9, 0, 0, '4 versements', '4 payments', 0, 0, 4);" &
            "INSERT INTO VersementsDetails (FKVersement, VersementNum, Part, IntervalMonth, IntervalDay) VALUES (9, 1, 0.25, 0, 0), (9, 2, 0.25, 1, 0), (9, 3, 0.25, 2, 0), (9, 4, 0.25, 3, 0)")
        ' Every column is typed Object, matching what LoadInfoVersement reads by name from the
        ' invoice row.
        Dim Fa As New DataTable
        For Each c In {"FA_TotalDec", "FA_DateEff", "FA_HonTotal", "FA_FDMOntant", "FA_VersementSelectionne", "FA_ListSelectionVersement", "FA_TaxeMontan", "FA_NePasCorriger"}
            Fa.Columns.Add(c, GetType(Object))
        Next
        ' Instalment plan 9, defined just above, is both the selected plan and the only one
        ' listed. The fees and tax are zero, so only the 1000.50 total is split.
        Fa.Rows.Add(1000.5D, New Date(2024, 1, 1), 0D, 0D, "9", "9", 0D, False)
        Dim Avant = Threading.Thread.CurrentThread.CurrentCulture
        ' Under fr-CA the decimal separator is a comma. The plan has to be computed without
        ' depending on the culture's number format.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-CA")
        Try
            Dim Plan = Versement.LoadInfoVersement(Fa.Rows(0), False)
            ' 1000.50 / 4 = 250.125, rounded to 250.13 for three parts. The first part takes the
            ' remainder, 1000.50 − 3 × 250.13 = 250.11, so the plan adds up exactly.
            Assert.Equal({250.11D, 250.13D, 250.13D, 250.13D}, Plan.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Montant"))))
        Finally
            ' Restored in Finally so a failed assertion cannot leave the French culture on the
            ' thread for other tests.
            Threading.Thread.CurrentThread.CurrentCulture = Avant
        End Try
    End Sub
End Class
