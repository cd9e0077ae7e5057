Imports System.Data.SqlServerCe
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>Log in, the base window, translation, search and pickers: the real forms on a 1.09 database.</summary>
Public Class ControlsTests

    ''' <summary>A database made the README's way as the global connection, with the local cache in a file of its own.</summary>
    Private Shared Function Open(ByVal Name As String) As cConnectDatabase
        ' Each call gets a new folder under the temp path, named by a fresh GUID, so the local
        ' cache file and settings file of one test never meet those of another.
        Dim Folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(Folder)
        ' These globals are shared by the whole process, and each Open overwrites them. The
        ' trailing separator lets a file name be appended straight onto the folder.
        mEvroren.g_FolderIntermediaireLocalApp = Folder & Path.DirectorySeparatorChar
        mEvroren.g_LocalDBFilePathname = Path.Combine(Folder, "Evroren.sdf")
        mEvroren.g_LocalConnectionString = "Data Source=" & mEvroren.g_LocalDBFilePathname & ";"
        mEvroren.g_SettingsFilePath = Path.Combine(Folder, "Settings.ini")
        ' The schema is created under the given name before Connect opens it. The connection is
        ' then stored as the global one that the forms use, and also returned to the caller.
        SchemaDb.Create(Name)
        mEvroren.G_DBConnection = TestDb.Connect(Name)
        Return mEvroren.G_DBConnection
    End Function

    ''' <summary>Closes the message box the form raises, as the user would, and keeps its text.</summary>
    Private Shared Function DismissMessages(ByVal Seen As List(Of String)) As Timer
        ' A WinForms timer ticks on the UI thread, so it keeps firing while a modal message box
        ' pumps messages inside a click handler. It checks for such a box every 200 ms.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' ToList copies the open forms first, because closing one changes
                               ' Application.OpenForms while the loop runs.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   ' Only forms whose runtime type is named MessageBoxForm are
                                   ' caught. Their Text is recorded before Close, so the test can
                                   ' check which message appeared.
                                   If f.GetType.Name = "MessageBoxForm" Then Seen.Add(f.Text) : f.Close()
                               Next
                           End Sub
        t.Start()
        ' The caller owns the returned timer and disposes it, usually with Using, to stop the
        ' polling.
        Return t
    End Function

    ''' <summary>The user TEST (French), as the login loads it.</summary>
    Private Shared Function TestUser() As cEmployee
        Dim user As New cEmployee
        ' Employee key 2 is the user the login test also expects in EmployerLog.FKEmploye.
        user.LoadEmploye(2)
        Return user
    End Function

    ''' <summary>Raises a protected On* method of a control, as its mouse or selection would.</summary>
    Private Shared Sub Raise(ByVal ctrl As Object, ByVal OnMethod As String, ByVal e As EventArgs)
        ' The method is looked up by name and by the exact runtime type of e, so a MouseEventArgs
        ' selects OnMouseClick(MouseEventArgs). NonPublic is needed because On* methods are
        ' protected. Invoke throws if no such overload exists.
        ctrl.GetType.GetMethod(OnMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {e.GetType}, Nothing).Invoke(ctrl, {e})
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal frm As Control, ByVal Name As String) As T
        ' The search covers all descendants. Index (0) throws when no control has the name, and
        ' CType throws on a different type, so a renamed or retyped control fails the test at
        ' once.
        Return CType(frm.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>A base window named frmCtlTest whose title has a French and an English text.</summary>
    Private Shared Function BaseWindow(ByVal cn As cConnectDatabase) As EvrorenForm
        ' Clearing the window's rows first leaves the single title row inserted next as the only
        ' text for frmCtlTest.
        cn.ExecuteNonQueryDistant("DELETE FROM EvrorenPublic.Textes WHERE NomForm = 'frmCtlTest'")
        ' MeText is the row for the window's own title. The tests expect Text to take its Francais
        ' value and to switch to Anglais with the language.
        cn.Insert("EvrorenPublic.Textes", New Dictionary(Of String, Object) From {{"NomForm", "frmCtlTest"}, {"NomControl", "MeText"}, {"Francais", "Fenêtre"}, {"Anglais", "Window"}})
        Dim frm As New EvrorenForm With {.Name = "frmCtlTest", .m_user = TestUser()}
        frm.Show()
        ' DoEvents lets the messages queued by Show run before the caller reads the translated
        ' title.
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Runs one statement on the test database, its values as parameters; returns the new key.</summary>
    Private Shared Function Exec(ByVal cn As cConnectDatabase, ByVal Sql As String, Optional ByVal Values As Dictionary(Of String, Object) = Nothing) As Integer
        ' This is a direct MySQL connection to the same database, by name, that cn uses, with the
        ' library bypassed. Allow User Variables lets SQL that contains @ variables run alongside
        ' the @ parameters.
        Using db As New MySql.Data.MySqlClient.MySqlConnection("Server=" & TestDb.Host & ";Database=" & cn.GetDBNameUsed & ";Uid=" & TestDb.User & ";Pwd=" & TestDb.Password & ";SSL Mode=none;Allow User Variables=true")
            db.Open()
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(Sql, db)
            If Values IsNot Nothing Then
                For Each kv In Values
                    ' Each key becomes the parameter @key, which matches the placeholders that
                    ' InsertRow builds.
                    cmd.Parameters.AddWithValue("@" & kv.Key, kv.Value)
                Next
            End If
            cmd.ExecuteNonQuery()
            ' LastInsertedId is a Long, and CInt narrows it to Integer. Callers that run an UPDATE
            ' ignore this value.
            Return CInt(cmd.LastInsertedId)
        End Using
    End Function

    Private Shared Function InsertRow(ByVal cn As cConnectDatabase, ByVal Table As String, ByVal Values As Dictionary(Of String, Object)) As Integer
        ' For example, Clients with keys Prenom and Nom gives INSERT INTO `Clients` (`Prenom`,
        ' `Nom`) VALUES (@Prenom, @Nom). Both joins enumerate the same Keys collection, so the
        ' columns and placeholders line up.
        Return Exec(cn, "INSERT INTO `" & Table & "` (`" & String.Join("`, `", Values.Keys) & "`) VALUES (@" & String.Join(", @", Values.Keys) & ")", Values)
    End Function

    <Fact>
    Public Sub WrongPasswordRefusedThenUserLogsIn()
        Dim cn = Open("t_ctl_login")
        ' DISTINCT keeps one row per cabinet even when it holds several licences, and the login
        ' form is built from these rows.
        Dim Cabinets As cEvrorenDataTable = cn.GetDataTable("SELECT DISTINCT(Cabinets.ID), Cabinets.NomCourtFR FROM Licences, Cabinets WHERE Licences.FKCabinet = Cabinets.ID", False)
        Dim Seen As New List(Of String)
        Using frm As New frmLogin(Cabinets, "Normal", True, True)
            frm.Show()
            Application.DoEvents()
            Dim txtUser = CType(frm.Controls.Find("txtUser", True)(0), TextBox)
            Dim txtPassword = CType(frm.Controls.Find("txtPassword", True)(0), TextBox)
            Dim OK = CType(frm.Controls.Find("OK", True)(0), Button)
            txtUser.Text = "TEST"
            txtPassword.Text = "mauvais"
            ' The wrong password raises a message box that blocks inside PerformClick. The timer
            ' closes it, so the click returns, and Using stops the timer afterwards.
            Using t = DismissMessages(Seen)
                OK.PerformClick()
            End Using
            ' A refused password must show exactly one message, produce no user and write no
            ' EmployerLog row.
            Assert.Equal({"Incorrect"}, Seen)
            Assert.Null(frm.GetUser)
            Assert.Equal(0, CInt(cn.GetDataScalar("SELECT COUNT(*) FROM EmployerLog")))

            ' No timer is set here because a correct password is expected to raise no message box.
            txtPassword.Text = "test"
            OK.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Equal("TEST", frm.GetUser.CodeUtil)
            ' A successful sign-in writes exactly one active log row for employee 2.
            Assert.Equal(1, CInt(cn.GetDataScalar("SELECT COUNT(*) FROM EmployerLog WHERE Actif = 1 AND FKEmploye = 2")))
        End Using

        ' A sign-in kept in the local cache within the last half hour is reused without the dialog.
        Using local As New SqlCeConnection(mEvroren.g_LocalConnectionString)
            local.Open()
            ' The test creates the local table itself, so it holds only the two rows inserted
            ' below.
            Call New SqlCeCommand("CREATE TABLE ClientLogin (UserID INT, LoginDate DATETIME)", local).ExecuteNonQuery()
            ' An earlier sign-in by another user in the same half hour gives way to the latest one.
            Call New SqlCeCommand("INSERT INTO ClientLogin (UserID, LoginDate) VALUES (1, '" & DateTime.Now.AddMinutes(-20).ToMysqlDateTimeString & "')", local).ExecuteNonQuery()
            ' User 2 five minutes ago is the newer row, and it is the one GetUser is expected to
            ' pick.
            Dim Insert As New SqlCeCommand("INSERT INTO ClientLogin (UserID, LoginDate) VALUES (@u, @d)", local)
            Insert.Parameters.Add(New SqlCeParameter With {.ParameterName = "@u", .Value = 2})
            Insert.Parameters.Add(New SqlCeParameter With {.ParameterName = "@d", .Value = DateTime.Now.AddMinutes(-5).ToMysqlDateTimeString})
            Insert.ExecuteNonQuery()
        End Using
        ' Passing False is the call that must find the recent local row and return the TEST user
        ' without showing the dialog.
        Assert.Equal("TEST", EvrorenLogin.GetUser(False).CodeUtil)
    End Sub

    <Fact>
    Public Sub BaseWindowSwitchesLanguageZoomsAndShowsMessage()
        Dim cn = Open("t_ctl_base")
        Using frm = BaseWindow(cn)
            Assert.Equal("Fenêtre", frm.Text)
            ' The language list is bound to DataRowView rows, and their Nom column must read
            ' French first, then English.
            Assert.Equal({"Français", "English"}, frm.tsdbLangues.ComboBox.Items.Cast(Of DataRowView).Select(Function(r) r("Nom").ToString))
            ' Setting SelectedValue raises the selection change that retranslates the window, so
            ' Text becomes the Anglais value.
            frm.tsdbLangues.ComboBox.SelectedValue = CInt(e_Langue.English)
            Assert.Equal("Window", frm.Text)
            Assert.Equal(e_Langue.English, frm.m_LangueCourrante)

            Dim Width = frm.Width
            frm.ToolStripMenuItem4.PerformClick()
            ' This menu item scales the width by 1.28. For example, 300 pixels becomes CInt(384.0)
            ' = 384, and CInt rounds halves to even.
            Assert.Equal(CInt(Width * 1.28), frm.Width)

            ' g_ShowMessages(frm) gives a delegate tied to this window, and invoking it writes to
            ' the status-strip label.
            mEvroren.g_ShowMessages(frm).Invoke("Enregistré")
            Assert.Equal("Enregistré", frm.tsslMessage.Text)

            ' Leaving a text box, check box or combo box puts back its own colour.
            For Each Handler In {"ResetForgroundColor", "ResetRadiosForgroundColor"}
                ' Each of the three control types gets a default colour of black and is turned
                ' red, and both handlers must bring each one back to black.
                For Each c As Control In {New EvrorenTextbox With {.MyDefaultColors = Color.Black}, New EvrorenCheckBox With {.MyDefaultColors = Color.Black}, New EvrorenCombobox With {.MyDefaultColors = Color.Black}}
                    c.ForeColor = Color.Red
                    ' The private handlers are called through reflection with the control as
                    ' sender, as its Leave event would call them.
                    GetType(EvrorenForm).GetMethod(Handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, {c, EventArgs.Empty})
                    Assert.Equal(Color.Black, c.ForeColor)
                Next
            Next

            ' A window whose log parameters were reset (no policy list) still closes its usage-log event.
            Dim Errors As New List(Of Exception)
            ' Exceptions raised while the window closes surface as Application.ThreadException
            ' rather than out of Close. The handler collects them, and it is removed afterwards
            ' because that event is static.
            Dim OnError As Threading.ThreadExceptionEventHandler = Sub(s, ev) Errors.Add(ev.Exception)
            AddHandler Application.ThreadException, OnError
            frm.SetLogParameter()
            frm.Close()
            RemoveHandler Application.ThreadException, OnError
            Assert.Empty(Errors)
        End Using
    End Sub

    <Fact>
    Public Sub LabelsTranslatedAndSaved()
        Dim cn = Open("t_ctl_trad")
        ' Both forms are disposed at the end of the Using, trad first and then frm.
        Using frm = BaseWindow(cn), trad As New frmTraduction(frm)
            trad.Show()
            Application.DoEvents()
            Dim grid = Find(Of DataGridView)(trad, "dgvData")
            ' Row 0 must be the MeText entry, since that row is the only text stored for
            ' frmCtlTest.
            grid.CurrentCell = grid.Rows(0).Cells("Francais")
            grid.Rows(0).Cells("Francais").Value = "Fenêtre principale"
            ' EvrorenButton2 is expected to save the grid, as the database checks after it show.
            Find(Of Button)(trad, "EvrorenButton2").PerformClick()

            Assert.Equal("Fenêtre principale", cn.GetDataScalar("SELECT Francais FROM EvrorenPublic.Textes WHERE NomForm = 'frmCtlTest' AND NomControl = 'MeText'"))
            ' NomBDMod must record the database that made the edit, which is the one this
            ' connection uses.
            Assert.Equal(cn.GetDBNameUsed, cn.GetDataScalar("SELECT NomBDMod FROM EvrorenPublic.Textes WHERE NomForm = 'frmCtlTest'"))
            ' The open window takes the new title without being reopened.
            Assert.Equal("Fenêtre principale", frm.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SearchFindsClientByNameAndByPhone()
        Dim cn = Open("t_ctl_search")
        ' This rights row for employee 2 has D_Client_Consultation set, with FKModule 1 and
        ' FkSuccursale 1.
        InsertRow(cn, "DroitUtilisateurs", New Dictionary(Of String, Object) From {{"FKEmployer", 2}, {"FKModule", 1}, {"FkSuccursale", 1}, {"D_Client_Consultation", 1}})
        ' The preference starts at 1, and the last search turns it off through
        ' chkShowCancelPolicies.
        InsertRow(cn, "EmployesPreference", New Dictionary(Of String, Object) From {{"FKEmploye", 2}, {"SearchShowCancelPolicies", 1}})
        Dim Fiche = InsertRow(cn, "FicheClient", New Dictionary(Of String, Object) From {{"FKCabinet", 1}, {"FKModule", 1}, {"FKSucc", 1}, {"FKEmploye", 2}})
        Dim Client = InsertRow(cn, "Clients", New Dictionary(Of String, Object) From {{"FKFicheClient", Fiche}, {"FKRelIndividu", 1}, {"Prenom", "Julie"}, {"Nom", "Tremblay"}})
        InsertRow(cn, "PhoneNumber", New Dictionary(Of String, Object) From {{"FKClient", Client}, {"FKPhoneNumberType", 1}, {"Number", "5145551234"}, {"Main", 1}})
        ' The second client matches neither the name nor the phone criterion, so each search must
        ' return exactly one row.
        InsertRow(cn, "Clients", New Dictionary(Of String, Object) From {{"FKFicheClient", Fiche + 1}, {"FKRelIndividu", 1}, {"Prenom", "Marc"}, {"Nom", "Gagnon"}})

        ' Each entry is a control name and a text separated by a colon. The name is lower-case and
        ' partial, and the phone is typed with punctuation although it is stored as digits, yet
        ' both must find the client.
        For Each Critere In {"txtNom:julie trem", "txtNoTel:(514) 555-1234"}
            Using frm As New frmRecherche(TestUser(), True)
                Dim Returned As Integer
                ' The event hands back the file key through the captured variable Returned.
                AddHandler frm.ReturnPKFicheClient, Sub(pk) Returned = pk
                frm.Show()
                Application.DoEvents()
                Find(Of TextBox)(frm, Critere.Split(":"c)(0)).Text = Critere.Split(":"c)(1)
                Find(Of Button)(frm, "btnSearch").PerformClick()
                Dim grid = Find(Of DataGridView)(frm, "dgvResult")
                Assert.Equal(1, grid.Rows.Count)
                grid.Rows(0).Selected = True
                Find(Of Button)(frm, "btnOuvrirSelection").PerformClick()
                Assert.Equal(Fiche, Returned)
                ' The opened row must give the same file key through the event, GetSelectedFC and
                ' the client key.
                Assert.Equal(Fiche, frm.GetSelectedFC)
                Assert.Equal(Client, frm.GetPKClient)
            End Using
        Next
        ' Cancelled policies hidden and the OR search type: only the named client is found, not every client with a live policy.
        Dim Fiche2 = InsertRow(cn, "FicheClient", New Dictionary(Of String, Object) From {{"FKCabinet", 1}, {"FKModule", 1}, {"FKSucc", 1}, {"FKEmploye", 2}})
        ' Moving Marc to Fiche2 leaves one client per file.
        Exec(cn, "UPDATE Clients SET FKFicheClient = " & Fiche2 & " WHERE Prenom = 'Marc'")
        For Each f In {Fiche, Fiche2}
            ' Each of the two files gets a policy with FKStatusPolice 1, so both clients have one
            ' and only the name should narrow the result.
            InsertRow(cn, "Polices", New Dictionary(Of String, Object) From {{"FKFicheClient", f}, {"PoliceNum", 1}, {"FKModule", 1}, {"FKStatusPolice", 1}})
        Next
        Using frm As New frmRecherche(TestUser(), True)
            frm.Show()
            Application.DoEvents()
            Find(Of CheckBox)(frm, "chkShowCancelPolicies").Checked = False
            Find(Of ComboBox)(frm, "cbTypeSearch").SelectedIndex = 1
            Find(Of TextBox)(frm, "txtNom").Text = "julie"
            Find(Of Button)(frm, "btnSearch").PerformClick()
            Assert.Equal(1, Find(Of DataGridView)(frm, "dgvResult").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PickersReturnWhatWasPicked()
        Open("t_ctl_pick")
        Using host As New Form
            Dim dateBox As New ucDropDownCalandar
            Dim numBox As New EvrorenNumbox
            host.Controls.AddRange({dateBox, numBox})
            host.Show()
            Application.DoEvents()
            ' Date box typed in, then left: the whole date is completed and shown; 31 February is taken as the month's last day; "t" gives today.
            ' Each key reaches the focused box as the message loop brings it: WM_KEYDOWN, WM_CHAR, WM_KEYUP.
            Dim msk = Find(Of MaskedTextBox)(dateBox, "mskCalandarText")
            ' The lambda types the keys, then moves focus away. It returns the masked text and the
            ' value as yyyy-MM-dd, joined by a space.
            Dim TypeIn = Function(Keys As String)
                             msk.Focus()
                             For Each c In Keys
                                 ' The key-down and key-up messages carry the upper-case character
                                 ' code, because letters and digits share their codes with their
                                 ' virtual keys. WM_CHAR carries the character itself.
                                 For Each m In {Message.Create(msk.Handle, &H100, New IntPtr(AscW(Char.ToUpper(c))), IntPtr.Zero), Message.Create(msk.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero), Message.Create(msk.Handle, &H101, New IntPtr(AscW(Char.ToUpper(c))), IntPtr.Zero)}
                                     ' A message not consumed by pre-processing goes to the window
                                     ' procedure, in the same order the message loop uses.
                                     If msk.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then msk.WindowTarget.OnMessage(m)
                                 Next
                             Next
                             ' Focusing numBox makes the date box lose focus, and that is when it
                             ' completes the date.
                             numBox.Focus()
                             Return msk.Text & " " & dateBox.Value.ToString("yyyy-MM-dd")
                         End Function
            ' All eight digits give day 25, month 12 and year 2026, shown with the French month
            ' abbreviation.
            Assert.Equal("25-Déc-2026 2026-12-25", TypeIn("25122026"))
            ' 2026 is not a leap year, so day 31 of February becomes the 28th.
            Assert.Equal("28-Fév-2026 2026-02-28", TypeIn("31022026"))
            ' Today is taken from the database connection's current date, not from the machine
            ' clock.
            Assert.EndsWith(" " & mEvroren.G_DBConnection.GetCurrentDateTime.ToString("yyyy-MM-dd"), TypeIn("t"))
            ' Date box: the popup calendar's pick becomes the value.
            Raise(Find(Of Label)(dateBox, "lblPopupCalendar"), "OnClick", EventArgs.Empty)
            ' Single throws unless exactly one calendar form is open.
            Dim cal = Application.OpenForms.OfType(Of frmSmallCalendar).Single
            Assert.True(cal.Visible)
            ' The range starts and ends on the same day, as a single click would give.
            Raise(cal.mcPoPupCalendar, "OnDateSelected", New DateRangeEventArgs(#3/15/2026#, #3/15/2026#))
            Assert.Equal(#3/15/2026#, dateBox.Value.Date)
            Assert.Equal("15-Mar-2026", msk.Text)
            ' Picking a date must hide the calendar.
            Assert.False(cal.Visible)

            ' Number box: 1234.5 typed stays 1234.50 when the box shows it as "1,234.50" and reads that back.
            numBox.Text = "1234.5"
            Raise(numBox, "OnLostFocus", EventArgs.Empty)
            ' The text gains a thousands separator and two decimals, while the value keeps 1234.5.
            Assert.Equal({"1,234.50", "1234.5"}, {numBox.Text, numBox.Value.ToString})
            ' A backspace with the caret at the start changes no text; a value set afterwards is still shown.
            numBox.Focus()
            ' The caret is at position 0 with nothing selected.
            numBox.Select(0, 0)
            ' 8 is the Backspace code both as a virtual key and as a character.
            For Each m In {Message.Create(numBox.Handle, &H100, New IntPtr(8), IntPtr.Zero), Message.Create(numBox.Handle, &H102, New IntPtr(8), IntPtr.Zero), Message.Create(numBox.Handle, &H101, New IntPtr(8), IntPtr.Zero)}
                If numBox.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then numBox.WindowTarget.OnMessage(m)
            Next
            numBox.Value = 42
            ' The value of 42 is shown with two decimals, which shows the earlier backspace left
            ' the box able to display values.
            Assert.Equal("42.00", numBox.Text)
            ' So does a minus that picks the credit sign.
            numBox.AfficherSigne = EvrorenNumbox.eAfficherSigne.OuiPlus
            ' &HBD is the Windows virtual-key code of the minus key, and the WM_CHAR message
            ' carries '-' itself.
            For Each m In {Message.Create(numBox.Handle, &H100, New IntPtr(&HBD), IntPtr.Zero), Message.Create(numBox.Handle, &H102, New IntPtr(AscW("-"c)), IntPtr.Zero), Message.Create(numBox.Handle, &H101, New IntPtr(&HBD), IntPtr.Zero)}
                If numBox.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then numBox.WindowTarget.OnMessage(m)
            Next
            numBox.Value = -7
            ' With OuiPlus, -7 is shown as "7.00", with no minus in Text.
            Assert.Equal("7.00", numBox.Text)

            ' Tree view: opens (its image list read from its resources) and shows its nodes, each drawn with its image.
            Dim tree As New EvrorenTreeview
            host.Controls.Add(tree)
            ' The test expects this one call to produce visible checked nodes Polices and then
            ' Modifier.
            tree.CreateNode("Droits_Polices_Modifier", 1)
            Application.DoEvents()
            Assert.Equal({"Polices", "Modifier"}, tree.CheckedNodes.Where(Function(nd) nd.IsVisible).Select(Function(nd) nd.Text))

            ' Filtered drop-down: a click in the list picks the row.
            Dim Villes As New DataTable
            ' Columns added by name alone are String columns, so ID holds "1" and "2" as text.
            Villes.Columns.Add("ID")
            Villes.Columns.Add("Nom")
            Villes.Columns.Add("ForeColor")
            Villes.Rows.Add("1", "Montréal", "")
            Villes.Rows.Add("2", "Québec", "")
            Dim filter As New ucFilterCombobox
            host.Controls.Add(filter)
            Application.DoEvents()
            filter.DataSource = Villes
            filter.DisplayMember = "Nom"
            filter.ValueMember = "ID"
            filter.SearchMember = "Nom"
            ' The button named btnPopupCalendar opens the drop-down list form.
            Find(Of Button)(filter, "btnPopupCalendar").PerformClick()
            Dim list = Application.OpenForms.OfType(Of frmDropDownList).Single
            Dim lb = Find(Of ListBox)(list, "ListBox1")
            lb.SelectedIndex = 1
            ' Setting SelectedIndex alone is not the pick; the left click at (5, 5) is what must
            ' commit the row.
            Raise(lb, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.Equal("Québec", filter.SelectedText)
            ' SelectedValue is the string "2" because the ID column is a String column.
            Assert.Equal("2", filter.SelectedValue)
        End Using

        ' Colour picker: the sliders give the colour, OK closes.
        Using picker As New frmColorPicker(10, 20, 30)
            Dim Seen As Color
            AddHandler picker.ColorChanged, Sub(c) Seen = c
            picker.Show()
            Find(Of TrackBar)(picker, "tbR").Value = 200
            Find(Of Button)(picker, "EvrorenButton2").PerformClick()
            Assert.Equal(DialogResult.OK, picker.DialogResult)
            Assert.Equal({200, 20, 30}, {picker.R, picker.G, picker.B})
            ' The event must report the new colour as fully opaque, with alpha 255.
            Assert.Equal(Color.FromArgb(255, 200, 20, 30), Seen)
        End Using

        ' Two-layer list: the first list filters the second, OK returns both picks.
        Dim Groupes As New cEvrorenDataTable
        Groupes.Columns.Add("PKGroupe", GetType(Integer))
        Groupes.Columns.Add("Nom")
        Groupes.Rows.Add(1, "Auto")
        Groupes.Rows.Add(2, "Habitation")
        Dim Genres As New cEvrorenDataTable
        Genres.Columns.Add("PKGenre", GetType(Integer))
        Genres.Columns.Add("FKGroupe", GetType(Integer))
        Genres.Columns.Add("Nom")
        Genres.Rows.Add(10, 1, "Promenade")
        Genres.Rows.Add(20, 2, "Propriétaire")
        ' Genres link to Groupes through FKGroupe, and group 2 has the two genres 20 and 21.
        Genres.Rows.Add(21, 2, "Locataire")
        Using selector As New frm2LayerListSelector(TestUser(), Groupes, Genres, "PKGroupe", "Nom", "PKGroupe", "PKGenre", "Nom", "FKGroupe")
            selector.Show()
            Application.DoEvents()
            ' Index 1 is group 2, so the second list must shrink to that group's two genres.
            Find(Of ListBox)(selector, "lbFilter").SelectedIndex = 1
            Dim lbSelector = Find(Of ListBox)(selector, "lbSelector")
            Assert.Equal(2, lbSelector.Items.Count)
            lbSelector.SelectedIndex = 1
            Find(Of Button)(selector, "btOk").PerformClick()
            Assert.Equal(DialogResult.OK, selector.DialogResult)
            ' Both picks come back as strings, the group key and the genre key.
            Assert.Equal("2", selector.GetFilterInfo)
            Assert.Equal("21", selector.GetSelectedInfo)
        End Using
    End Sub

End Class
