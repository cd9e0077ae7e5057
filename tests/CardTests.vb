Imports System.Reflection
Imports System.Windows.Forms

''' <summary>The 1.09 schema brought up by the upgrade once for the card tests, with the cabinet's client category.</summary>
Public Class CardDb
    Public Const Name As String = "t_card"
    Public ReadOnly User As New cEmployee

    Public Sub New()
        SchemaDb.Create(Name)
        mEvroren.G_DBConnection = TestDb.Connect(Name)
        mEvroren.g_Licence.LoadLicence(1)
        Dim cn = mEvroren.G_DBConnection
        cn.ExecuteNonQueryDistant("INSERT INTO Categories (PKCategorie, Active, DescFR, DescEN, CustomOrder) VALUES (1, 1, 'Client', 'Client', 1)")
        cn.ExecuteNonQueryDistant("UPDATE Employers SET EmailFusion = 'agent@cabinet.test' WHERE CodeUtil = 'TEST'")
        User.LoadEmploye(2)
    End Sub

    ''' <summary>A client file with one client of the given type; returns the client's key and the file's.</summary>
    Public Function Client(TypeClient As String, ByRef Fiche As Integer) As Integer
        Dim cn = mEvroren.G_DBConnection
        Fiche = cn.Insert("FicheClient", New Dictionary(Of String, String) From {{"FKModule", "1"}, {"FKEmploye", "2"}, {"FKSucc", "1"}, {"FKCabinet", "1"}})
        Dim Pk = cn.Insert("Clients", New Dictionary(Of String, String) From {{"FKFicheClient", Fiche.ToString}, {"TypeClient", TypeClient}, {"Nom", "Tremblay"}, {"Prenom", "Luc"},
            {"FKRelIndividu", "1"}, {"FKCategorie", "1"}, {"CodeSalut", "-"}, {"CodeStatut", "-"}, {"Sexe", "M"}, {"FKClientCommunicationList", "1"}, {"Ville", "Québec"}})
        cn.Update("FicheClient", New Dictionary(Of String, String) From {{"FKClient", Pk.ToString}}, "PKFicheClient = " & Fiche)
        Return Pk
    End Function
End Class

''' <summary>The client card (person, company), its addresses, e-mails and phones, and sending an e-mail.</summary>
Public Class CardTests
    Implements IClassFixture(Of CardDb)

    Private ReadOnly Db As CardDb

    Public Sub New(ByVal Db As CardDb)
        Me.Db = Db
        mEvroren.g_Settings("CurrentDBName") = CardDb.Name
        mEvroren.G_DBConnection = TestDb.Connect(CardDb.Name)
    End Sub

    Private Shared Function Find(Of T As Control)(Parent As Control, Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Closes the host (its drop-downs with it) and the dialogs the code left open.</summary>
    Private Shared Sub Done(frm As Form)
        If Not frm.IsDisposed Then frm.Close()
        Answered.ForEach(Sub(f) f.Dispose())
        Answered.Clear()
    End Sub

    Private Shared Function Host(Card As Control) As EvrorenForm
        Dim frm As New EvrorenForm
        frm.Controls.Add(Card)
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    <Fact>
    Public Sub PersonCardLoadsChangesAndSavesWithLog()
        Dim Fiche As Integer
        Dim Pk = Db.Client("Personnel", Fiche)
        Dim Card As New ucPersonne(Db.User, "frmClientPersonnel", "ucPersonne1")
        Using frm = Host(Card)
            Card.PKRelIndividus = 1
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Dim txtNom = Find(Of TextBox)(Card, "txtNom")
            Assert.Equal("Tremblay", txtNom.Text)
            Assert.Equal("Principal", Card.Title)
            txtNom.Text = "Gagnon"
            Find(Of RadioButton)(Card, "radYesAntecedents").Checked = True
            Assert.Equal(Pk, Card.SaveClient(Fiche))
            ' "Oui" reloads as "Oui", and a save with no change logs nothing.
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Assert.True(Find(Of RadioButton)(Card, "radYesAntecedents").Checked)
            Card.SaveClient(Fiche)
            Done(frm)
        End Using
        Assert.Equal("Gagnon", G_DBConnection.GetDataScalar("SELECT Nom FROM Clients WHERE PKClient = " & Pk))
        Assert.Contains("Nom: Tremblay -> Gagnon", G_DBConnection.GetDataScalar("SELECT Description FROM LogUsers WHERE FKType = 3 AND FKFiche = " & Fiche).ToString)
        Assert.Equal(1L, CLng(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LogUsers WHERE FKType = 3 AND FKFiche = " & Fiche)))
    End Sub

    ''' <summary>Runs Act on the first open form of type T, as the user answers it while the caller waits in ShowDialog.</summary>
    Private Shared Function Answer(Of T As Form)(Act As Action(Of T)) As Timer
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f In Application.OpenForms.OfType(Of T).Where(Function(x) x.Visible).ToList
                                    tm.Stop()
                                    Act(f)
                                    Answered.Add(f)
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>Raises a control's own event the way Windows does (mouse click, focus, drop).</summary>
    Private Shared Sub Raise(c As Control, OnEvent As String, e As EventArgs)
        GetType(Control).GetMethod(OnEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>The dialogs the code opened and left undisposed; disposed with the test's host.</summary>
    Private Shared ReadOnly Answered As New List(Of Form)

    ''' <summary>A click on an image button (ucImageButton), which comes from its picture.</summary>
    Private Shared Sub Press(Btn As Control)
        Raise(Btn.Controls("pb"), "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

    ''' <summary>The pixels of a list's row, as the list draws itself, that are not the row's background: its text.</summary>
    Private Shared Function Ink(Lst As ListBox, Row As Integer) As Integer
        Using Bmp As New Drawing.Bitmap(Lst.Width, Lst.Height)
            Lst.DrawToBitmap(Bmp, New Drawing.Rectangle(Drawing.Point.Empty, Lst.Size))
            Dim r = Drawing.Rectangle.Intersect(Lst.GetItemRectangle(Row), New Drawing.Rectangle(Drawing.Point.Empty, Lst.Size))
            Dim Px = (From x In Enumerable.Range(r.Left, r.Width) From y In Enumerable.Range(r.Top, r.Height) Select Bmp.GetPixel(x, y)).ToList
            Return Px.Count - Px.GroupBy(Function(c) c).Max(Function(g) g.Count)
        End Using
    End Function

    <Fact>
    Public Sub CompanyCardRelationChangeAndSecondAddress()
        Dim Fiche As Integer
        Dim Pk = Db.Client("Commercial", Fiche)
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Clients SET FKRelIndividu = 2 WHERE PKClient = " & Pk)
        Dim Card As New ucCompagnie(Db.User, "frmClientCommercial", "ucCompagnie1") With {.User = Db.User}
        Dim Offered As New List(Of String)
        Using frm = Host(Card)
            Card.PKRelIndividus = 2
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Assert.Equal("Conjoint", Card.Title)
            ' Relation change: only the other active relations are offered (not 1, not the current one).
            Using tm = Answer(Of frmPopupDropDown)(Sub(f)
                                                       Dim cbo = Find(Of ComboBox)(f, "cboList")
                                                       Offered.AddRange(cbo.Items.Cast(Of DataRowView).Select(Function(r) r("DescFR").ToString))
                                                       cbo.SelectedValue = 3
                                                       Find(Of Button)(f, "btnOK").PerformClick()
                                                   End Sub)
                ' The button shows only with the admin right, which the test licence does not grant: its click is raised as is.
                Raise(Find(Of Button)(Card, "btChangRel"), "OnClick", EventArgs.Empty)
            End Using
            Assert.Equal({"Enfant"}, Offered)
            Assert.Equal("Enfant", Card.Title)
            ' A second address added and used for invoices.
            Dim Sec = Find(Of ucAddresse)(Card, "txtAdressSec")
            Sec.Rue = "12 rue du Port" : Sec.Ville = "Lévis" : Sec.Province = "QC" : Sec.CPPostal = "G6V 1A1"
            Find(Of TextBox)(Card, "txtPrenom").Text = "Acme inc."
            Card.SaveClient(Fiche)
            Using tm = Answer(Of frmGestionAddresse)(Sub(f)
                                                         Find(Of RadioButton)(f, "factureSecondaire").Checked = True
                                                         Find(Of Button)(f, "btSave").PerformClick()
                                                     End Sub)
                Find(Of Button)(Card, "btGestionAddresse").PerformClick()
            End Using
            Done(frm)
        End Using
        Dim Row = G_DBConnection.GetDataTable("SELECT FKRelIndividu, Prenom, RueSec FROM Clients WHERE PKClient = " & Pk).Rows(0)
        Assert.Equal({"3", "Acme inc.", "12 rue du Port"}, {Row(0).ToString, Row(1).ToString, Row(2).ToString})
        Assert.Contains("FKRelIndividu", G_DBConnection.GetDataScalar("SELECT Description FROM LogUsers WHERE FKType = 3 AND FKFiche = " & Fiche).ToString)
        Assert.True(CBool(G_DBConnection.GetDataScalar("SELECT FactureSec FROM ClientAddressToUse WHERE FKClient = " & Pk)))
    End Sub

    <Fact>
    Public Sub EmailsAndPhonesAddedMadeMainRemoved()
        Dim Fiche As Integer
        Dim Pk = Db.Client("Personnel", Fiche)
        Dim Card As New ucPersonne(Db.User, "frmClientPersonnel", "ucPersonne1")
        Using frm = Host(Card)
            Card.PKRelIndividus = 1
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Find(Of Button)(Card, "btEdit").PerformClick()
            Raise(Find(Of Control)(Find(Of ucEmailCB)(Card, "ucEmailClient"), "lblPopupCalendar"), "OnClick", EventArgs.Empty)
            Dim Phones = frm.OwnedForms.OfType(Of frmPhoneClient).Single
            Dim Mails = frm.OwnedForms.OfType(Of frmEMail).Single
            Dim PhoneLines = Function() Phones.Controls.Find("pnlPhoneDisplay", True)(0).Controls.OfType(Of ucPhoneDisplay).ToList
            Dim MailLines = Function() Mails.Controls.Find("pnlEmailDisplay", True)(0).Controls.OfType(Of ucEmailDisplay).ToList
            ' Two of each: the first added is the main one until another is chosen.
            For Each n In {"4185550101", "4185550102"}
                Press(Find(Of Control)(Phones, "btnAdd"))
                Find(Of TextBox)(PhoneLines().Last, "txtPhone").Text = n
            Next
            For Each m In {"luc@exemple.test", "luc.travail@exemple.test"}
                Press(Find(Of Control)(Mails, "btnAdd"))
                Find(Of TextBox)(MailLines().Last, "txtEMail").Text = m
            Next
            Card.SaveClient(Fiche)
            Assert.Equal("4185550101", G_DBConnection.GetDataScalar("SELECT Number FROM PhoneNumber WHERE Main AND Actif AND FKClient = " & Pk))
            Assert.Equal("luc@exemple.test", G_DBConnection.GetDataScalar("SELECT E.eMail FROM Clients C JOIN eMail E ON E.PKeMail = C.Courriel WHERE C.PKClient = " & Pk))
            ' The second becomes main, the first is removed.
            Find(Of RadioButton)(PhoneLines().Last, "rbMain").Checked = True
            Raise(Find(Of TextBox)(PhoneLines().First, "txtPhone"), "OnGotFocus", EventArgs.Empty)
            Press(Find(Of Control)(Phones, "btnRemove"))
            Find(Of RadioButton)(MailLines().Last, "rbMain").Checked = True
            Raise(Find(Of TextBox)(MailLines().First, "txtEMail"), "OnGotFocus", EventArgs.Empty)
            Press(Find(Of Control)(Mails, "btnRemove"))
            Card.SaveClient(Fiche)
            ' The reloaded card shows the main address.
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Assert.Equal("luc.travail@exemple.test", Find(Of LinkLabel)(Find(Of ucEmailCB)(Card, "ucEmailClient"), "labelAutoLink0").Text)
            Done(frm)
        End Using
        Assert.Equal("4185550102", G_DBConnection.GetDataScalar("SELECT GROUP_CONCAT(Number) FROM PhoneNumber WHERE Actif AND FKClient = " & Pk))
        Assert.True(CBool(G_DBConnection.GetDataScalar("SELECT Main FROM PhoneNumber WHERE Actif AND FKClient = " & Pk)))
        Assert.Equal("luc.travail@exemple.test", G_DBConnection.GetDataScalar("SELECT GROUP_CONCAT(eMail) FROM eMail WHERE Actif AND FKClient = " & Pk))
        Assert.Equal("luc.travail@exemple.test", G_DBConnection.GetDataScalar("SELECT E.eMail FROM Clients C JOIN eMail E ON E.PKeMail = C.Courriel WHERE C.PKClient = " & Pk))
    End Sub

    <Fact>
    Public Sub CompanyNeedsAnEmailWhenTheCabinetRequiresOne()
        Dim Fiche As Integer
        Dim Pk = Db.Client("Commercial", Fiche)
        Dim Card As New ucCompagnie(Db.User, "frmClientCommercial", "ucCompagnie1") With {.User = Db.User}
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cabinets SET EMailRequired = 1")
        Try
            Using frm = Host(Card)
                Card.PKRelIndividus = 1
                Card.LoadPersonne(Pk, e_Mode.Edition)
                Assert.False(Card.Valid)
                G_DBConnection.ExecuteNonQueryDistant("INSERT INTO eMail (eMail, FKClient, FKeMailType, Main, Actif) VALUES ('acme@exemple.test', " & Pk & ", 1, 1, 1)")
                G_DBConnection.ExecuteNonQueryDistant("UPDATE Clients SET Courriel = LAST_INSERT_ID() WHERE PKClient = " & Pk)
                Card.LoadPersonne(Pk, e_Mode.Edition)
                Assert.True(Card.Valid)
                Done(frm)
            End Using
        Finally
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Cabinets SET EMailRequired = 0")
        End Try
    End Sub

    <Fact>
    Public Sub CompanyAgeOnTheBirthdayOfOneBornInALeapYear()
        Dim Card As New ucCompagnie(Db.User, "frmClientCommercial", "ucCompagnie1") With {.User = Db.User}
        Using frm = Host(Card)
            ' Born in 2000 on today's month and day: the birthday has come, so the years are whole.
            Dim Jour = G_DBConnection.GetCurrentDateTime.Date
            Find(Of ucDropDownCalandar)(Card, "ucNaissance").Value = New Date(2000, Jour.Month, Jour.Day)
            Assert.Equal((Jour.Year - 2000).ToString, Find(Of Control)(Card, "txtAge").Text)
            Done(frm)
        End Using
    End Sub

    <Fact>
    Public Sub PhoneWithExtensionDigitsSavedOnce()
        Dim Fiche As Integer
        Dim Pk = Db.Client("Personnel", Fiche)
        Dim Card As New ucPersonne(Db.User, "frmClientPersonnel", "ucPersonne1")
        Using frm = Host(Card)
            Card.PKRelIndividus = 1
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Find(Of Button)(Card, "btEdit").PerformClick()
            Dim Phones = frm.OwnedForms.OfType(Of frmPhoneClient).Single
            Press(Find(Of Control)(Phones, "btnAdd"))
            Find(Of TextBox)(Phones.Controls.Find("pnlPhoneDisplay", True)(0).Controls.OfType(Of ucPhoneDisplay).Last, "txtPhone").Text = "418 555-0101 x22"
            Card.SaveClient(Fiche)
            ' Reloaded and saved with no change: the number is not written again.
            Card.LoadPersonne(Pk, e_Mode.Edition)
            Card.SaveClient(Fiche)
            Done(frm)
        End Using
        Assert.Equal("4185550101", G_DBConnection.GetDataScalar("SELECT GROUP_CONCAT(Number) FROM PhoneNumber WHERE FKClient = " & Pk))
    End Sub

    <Fact>
    Public Sub EmailWithPaperlessAttachmentReachesSmtpServer()
        Dim Fiche As Integer
        Db.Client("Personnel", Fiche)
        Dim Smtp As New SmtpServer
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cabinets SET SmtpEmail = '127.0.0.1;" & Smtp.Port & "'")
        ' A paperless document of the client, converted to PDF when dropped on the attachments.
        Dim Doc = Path.Combine(Path.GetTempPath(), "Offre_" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".txt")
        File.WriteAllText(Doc, "Offre de renouvellement")
        Dim PKFile = G_DBConnection.SaveFileToBD(Doc, "FilesSansPapier", "1", "1", Fiche.ToString, "0", Sub(o) Return, "txt", 2)
        Using Smtp
            Dim frm As New frmCourriel(Db.User, Fiche, 0, "Votre offre", "Bonjour," & vbCrLf & "voici l'offre.", Nothing, "luc@exemple.test")
            frm.Show()
            Application.DoEvents()
            ' A saved message appended to the body (frmMessageSelector).
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO QuickMessage (Type, TexteSujet, MessageFR, MessageEN) VALUES ('Courriel', 'Renouvellement', 'Texte du modele', 'Template text')")
            ' The saved messages and the attachments are listed by name.
            Dim Shown As Integer
            Dim OkWithNoMatch As Boolean
            Using tm = Answer(Of frmMessageSelector)(Sub(f)
                                                         Shown = Ink(Find(Of ListBox)(f, "lstMessage"), 0)
                                                         ' A filter that matches nothing leaves no message to take.
                                                         Find(Of TextBox)(f, "txtFilter").Text = "zzz"
                                                         OkWithNoMatch = Find(Of Button)(f, "btnOk").Enabled
                                                         Find(Of TextBox)(f, "txtFilter").Text = ""
                                                         Find(Of ListBox)(f, "lstMessage").SelectedIndex = 0
                                                         Find(Of Button)(f, "btnOk").PerformClick()
                                                     End Sub)
                Find(Of Button)(frm, "btImportText").PerformClick()
            End Using
            Assert.EndsWith(vbCrLf & "Texte du modele", Find(Of TextBox)(frm, "txtBody").Text)
            Assert.True(Shown > 0)
            Assert.False(OkWithNoMatch)
            Dim lst = Find(Of ListBox)(frm, "lstAttachement")
            Raise(lst, "OnDragDrop", New DragEventArgs(New DataObject(New SansPapierDragDrop(PKFile.ToString, frm, Nothing)), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            Assert.True(Ink(lst, 0) > 0)
            Dim Attached = CType(lst.Items(0), DataRowView)("PathFile").ToString
            Assert.True(File.Exists(Path.ChangeExtension(Attached, ".pdf")))
            Find(Of TextBox)(frm, "txtNomSansPapier").Text = "Courriel offre"
            Find(Of CheckBox)(frm, "cbSaveSansPapier").Checked = True
            Find(Of Button)(frm, "btnEnvoyer").PerformClick()
            Assert.True(frm.IsDisposed)
            Done(frm)
        End Using
        Dim Mail = Assert.Single(Smtp.Messages)
        Assert.Contains("Subject: Votre offre", Mail)
        Assert.Contains(".txt", Mail)
        Assert.Equal(1L, CLng(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM FilesSansPapier WHERE FileName = 'Courriel offre' AND FKFicheClient = " & Fiche)))
        Dim Log = G_DBConnection.GetDataTable("SELECT StatusEnvoyer, IsInError, FKFilesSansPapier FROM LogEmail ORDER BY PKLogEmail DESC LIMIT 1").Rows(0)
        Assert.Equal({"True", "False"}, {CBool(Log(0)).ToString, CBool(Log(1)).ToString})
        Assert.NotEqual(DBNull.Value, Log(2))
        ' With a policy, the insured's address goes to To and the file's client's to CC.
        Dim Fiche2 As Integer
        Dim Pk2 = Db.Client("Personnel", Fiche2)
        Dim Assure = G_DBConnection.Insert("Clients", New Dictionary(Of String, String) From {{"FKFicheClient", Fiche2.ToString}, {"Nom", "Roy"}})
        For Each c In {Pk2, Assure}
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO eMail (eMail, FKClient, FKeMailType, Main, Actif) VALUES ('c" & c & "@exemple.test', " & c & ", 1, 1, 1); UPDATE Clients SET Courriel = LAST_INSERT_ID() WHERE PKClient = " & c)
        Next
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO Polices (FKFicheClient, PoliceNum, FKClient, FKAssure, FKClasse, NoPolice) VALUES (" & Fiche2 & ", 1, " & Pk2 & ", " & Assure & ", 1, 'P-1')")
        Using frm2 As New frmCourriel(Db.User, Fiche2, 1, "Sujet", "Texte")
            Assert.Equal({"c" & Assure & "@exemple.test", "c" & Pk2 & "@exemple.test"}, {Find(Of Control)(frm2, "txtTo").Text, Find(Of Control)(frm2, "txtCC").Text})
        End Using
    End Sub

    <Fact>
    Public Sub OldEmailListAddedRemovedMadeMain()
        ' A third type (a data row), so that each address has a type of its own.
        G_DBConnection.ExecuteNonQueryDistant("DELETE FROM EvrorenPublic.CodeNonCSIO WHERE Groupe = 'TypeEmail' AND Code = 'A'; INSERT INTO EvrorenPublic.CodeNonCSIO (Groupe, Code, DescFR, DescEN) VALUES ('TypeEmail', 'A', 'Autre', 'Other')")
        Dim List As New ucEmails
        Using frm = Host(List)
            List.SetData("M\\\\\luc@exemple.test|||||T\\\\\luc.bureau@exemple.test|||||A\\\\\luc.autre@exemple.test|||||")
            Raise(Find(Of Control)(List, "lblPopupCalendar"), "OnClick", EventArgs.Empty)
            Dim Popup = Application.OpenForms.OfType(Of frmEmails).Single
            Dim Grid = Find(Of DataGridView)(Popup, "dgvEmails")
            ' Added: a fourth row of the first type, its address typed in; the second removed; the new one made main (moved up).
            ' A row is picked by a click on its address, which opens its editor.
            Dim Click = Sub(Row As Integer)
                            Dim At = Grid.GetCellDisplayRectangle(Grid.Columns("Email").Index, Row, False)
                            Raise(Grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, At.X + 5, At.Y + 5, 0))
                        End Sub
            Press(Find(Of Control)(Popup, "btnAdd"))
            Click(3) : Grid.EditingControl.Text = "luc.travail@exemple.test"
            Click(1)
            Press(Find(Of Control)(Popup, "btnRemove"))
            Click(2)
            Press(Find(Of Control)(Popup, "btnUp"))
            Assert.Equal("M\\\\\luc@exemple.test|||||M\\\\\luc.travail@exemple.test|||||A\\\\\luc.autre@exemple.test|||||", List.GetData())
            ' A second move takes the row as shown, now that the list's order is not the table's.
            Click(1)
            Press(Find(Of Control)(Popup, "btnUp"))
            Assert.Equal("M\\\\\luc.travail@exemple.test|||||M\\\\\luc@exemple.test|||||A\\\\\luc.autre@exemple.test|||||", List.GetData())
            ' Moved down, the other address keeps its type; removed, the first leaves the list in the order shown.
            Click(1)
            Press(Find(Of Control)(Popup, "btnDown"))
            Click(1)
            Assert.Equal("M\\\\\luc.travail@exemple.test|||||A\\\\\luc.autre@exemple.test|||||M\\\\\luc@exemple.test|||||", List.GetData())
            ' An address edited in the first row shown, which is not the table's first, is shown by the list at once.
            Click(0) : Grid.EditingControl.Text = "luc.t@exemple.test"
            Click(1)
            Assert.Equal("luc.t@exemple.test", Find(Of Control)(List, "labelAutoLink1").Text)
            Click(0)
            Press(Find(Of Control)(Popup, "btnRemove"))
            Assert.Equal("A\\\\\luc.autre@exemple.test|||||M\\\\\luc@exemple.test|||||", List.GetData())
            ' Read-only, a click on the first address shown opens the mail client on it. Mono's shell runs a
            ' "mailto:<address>" found on the PATH: a stand-in named for this address marks that it was opened.
            List.SetRead_Only(True)
            Dim Bin = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
            Dim Opened = Path.Combine(Bin, "opened")
            Directory.CreateDirectory(Bin)
            File.WriteAllText(Path.Combine(Bin, "mailto:luc.autre@exemple.test"), "#!/bin/sh" & vbLf & "touch '" & Opened & "'" & vbLf)
            Process.Start(New ProcessStartInfo("chmod", "+x '" & Path.Combine(Bin, "mailto:luc.autre@exemple.test") & "'") With {.UseShellExecute = False}).WaitForExit()
            Dim SavedPath = Environment.GetEnvironmentVariable("PATH")
            Environment.SetEnvironmentVariable("PATH", Bin & ":" & SavedPath)
            Try
                Click(0)
                Dim Waited = Stopwatch.StartNew
                Do Until File.Exists(Opened) OrElse Waited.ElapsedMilliseconds > 5000
                    Threading.Thread.Sleep(50)
                Loop
            Finally
                Environment.SetEnvironmentVariable("PATH", SavedPath)
            End Try
            Assert.True(File.Exists(Opened))
            Done(frm)
        End Using
    End Sub
End Class
