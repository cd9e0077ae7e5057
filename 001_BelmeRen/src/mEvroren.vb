Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.CompilerServices
Imports MySql.Data.MySqlClient
Imports Renci.SshNet

''' <summary>
''' The global module shared by every part. The other parts also call it mDeltek or Mdeltek:
''' those names are project-level import aliases of this module.
''' </summary>
Public Module mEvroren

#Region "Types"
    ''' <summary>
    ''' This is a value type, so changing a field of a copy leaves the original unchanged.
    ''' </summary>
    Public Structure Routine
        Public ChangeTab As Boolean
        Public RoutineType As e_RoutineType
        Public RoutineVariables As String
        Public RoutineDefinition As String
    End Structure

    ''' <summary>
    ''' This is a class, so g_DisplayColors is shared by reference: changing one of its colours
    ''' changes it for every reader.
    ''' </summary>
    Public Class Colors
        Public SelectedColor As Color = Color.LightYellow
        Public ErrorColor As Color = Color.MistyRose
        Public DefaultColor As Color = SystemColors.Window
    End Class

    ''' <summary>
    ''' The Set and Form signatures match the Invoke subs in the Forms region, for example
    ''' g_SetControlControl with InvokeSetControlParent. Those subs can therefore be wrapped in
    ''' these delegates.
    ''' </summary>
    Public Delegate Sub g_FunctionStocker(ByVal Args As Object)
    Public Delegate Sub g_ShowMessage(ByVal Args As Object)
    Public Delegate Sub g_SetControlControl(ByVal Ctrl As Control, ByVal Parent As Control)
    Public Delegate Sub g_SetFormBorderStyle(ByVal frm As Form, ByVal Style As FormBorderStyle)
    Public Delegate Sub g_SetFormBool(ByVal frm As Form, ByVal Value As Boolean)
    Public Delegate Sub g_SetForm(ByVal frm As Form)
    Public Delegate Sub g_SetControlDock(ByVal Ctrl As Control, ByVal Dock As DockStyle)
    Public Delegate Sub g_Action()
#End Region

#Region "Globals"
    ''' <summary>
    ''' Nothing until it is set. GetTraduction checks for that and returns the key, but Log,
    ''' GetPreferedVille and GetPreferedProvince need it set.
    ''' </summary>
    Public G_DBConnection As cConnectDatabase
    ''' <summary>
    ''' g_LoadSettings fills this and g_Settings_Save writes it back. Keys are trimmed and values
    ''' are kept exactly as read.
    ''' </summary>
    Public g_Settings As New Dictionary(Of String, String)
    ''' <summary>The settings file: a plain ini file of Key=Value lines.</summary>
    Public g_SettingsFilePath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Evroren", "Settings.ini")
    Public g_Config As New c_Config
    Public g_Licence As New cLicences
    ''' <summary>
    ''' EvrorenCDate returns this for null or unreadable input, so callers compare against it to
    ''' mean no date.
    ''' </summary>
    Public g_DateNull As Date = New Date(1753, 1, 1)
    Public g_PKAgence As Integer = 1
    Public g_PKDirect As Integer = 2
    Public g_CodeAgence As String = "A"
    Public g_CodeDirect As String = "D"
    Public g_DistantConnectionString As String = ""
    Public g_TablesCache As New Dictionary(Of String, cEvrorenDataTable)
    Public g_FileLifeInMonth As Integer = 96
    Public g_UploadChunk As Integer = 1048576
    Public g_UploadTick As Integer = 0
    ''' <summary>
    ''' Initializing these fields calls FolderOf, so the three folders are created the first time
    ''' any member of the module is used.
    ''' </summary>
    Public g_FolderIntermediaireTemp As String = FolderOf(Path.GetTempPath(), "Evroren")
    Public g_FolderIntermediaireLocalApp As String = FolderOf(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Evroren")
    Public g_FolderIntermediaireUser As String = FolderOf(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Evroren")
    ''' <summary>The local cache (a SQL Server Compact file) in the local application folder.</summary>
    Public g_LocalDBFilePathname As String = g_FolderIntermediaireLocalApp & "Evroren.sdf"
    ''' <summary>
    ''' Built once, when the module initializes. Changing g_LocalDBFilePathname afterwards does not
    ''' change this string.
    ''' </summary>
    Public g_LocalConnectionString As String = "Data Source=" & g_LocalDBFilePathname & ";"
    Public g_DisplayColors As New Colors
    Public g_RapportAlternateCOlor As Color = Color.AliceBlue
    Public g_DateDisplayFrormat As EvrorenDateFormat = EvrorenDateFormat.JJ_MMM_AAAA
    Public g_DateEditFormat As EvrorenDateFormat = EvrorenDateFormat.JJ_mm_AAAA
    ''' <summary>Field templates (J day, m month number, M month name, A year, "-" between fields) and field order, indexed by EvrorenDateFormat.</summary>
    Public FormatsString() As String = {"JJ-MMM-AAAA", "JJ-mm-AAAA", "mm-JJ-AAAA", "AAAA-mm-JJ"}
    ''' <summary>
    ''' Each entry gives the field order of the FormatsString entry at the same index, for example
    ''' index 3 pairs "AmJ" with "AAAA-mm-JJ".
    ''' </summary>
    Public FormatsSplit() As String = {"JMA", "JmA", "mJA", "AmJ"}
    Public g_valFlotTitre(,) As String
    Public g_Messages As New DataTable("Messages")
    Public g_DisplayedMessage As New DataTable("Messages")
    ''' <summary>The languages the code knows (e_Langue), as the language list of EvrorenForm binds them: Nom, PKLangue.</summary>
    Public g_Langue As DataTable = LangueTable()
    Public g_ShowMessages As New Dictionary(Of EvrorenForm, g_ShowMessage)
    ''' <summary>
    ''' Maps a key to its open form. GS_OpenForm adds entries and frm_FormClosing removes them.
    ''' </summary>
    Public g_OpenForms As New Dictionary(Of String, Form)
    Public g_frmErrorLogger As frmErrorLogguer
    Public ShowTaskListFuction As g_Action
    Public SSH As SshClient
    Public ForwardSSH As ForwardedPortLocal
    Public NbCconnection As Integer = 0

    ''' <summary>
    ''' CreateDirectory leaves an existing folder as it is. The trailing separator lets callers
    ''' append a file name by plain concatenation, as g_LocalDBFilePathname does.
    ''' </summary>
    Private Function FolderOf(ByVal Parent As String, ByVal Name As String) As String
        Dim Folder As String = Path.Combine(Parent, Name) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>
    ''' One row per e_Langue member: Nom holds the member name and PKLangue its numeric value.
    ''' Enum.GetValues returns the members sorted by value.
    ''' </summary>
    Private Function LangueTable() As DataTable
        Dim Table As New DataTable("Langue")
        Table.Columns.Add("Nom")
        Table.Columns.Add("PKLangue", GetType(Integer))
        For Each Langue As e_Langue In [Enum].GetValues(GetType(e_Langue))
            Table.Rows.Add(Langue.ToString, CInt(Langue))
        Next
        Return Table
    End Function
#End Region

#Region "Conversions"
    ''' <summary>
    ''' IsNumeric accepts text such as "12.5". CInt rounds half to even, so "12.5" gives 12 and
    ''' "13.5" gives 14. A number outside the Integer range passes the check, but CInt then throws
    ''' OverflowException.
    ''' </summary>
    Public Function EvrorenCInt(ByVal Value As Object, Optional ByVal [Default] As Integer = 0) As Integer
        If Value Is Nothing OrElse IsDBNull(Value) OrElse Not IsNumeric(Value) Then Return [Default]
        Return CInt(Value)
    End Function

    ''' <summary>
    ''' The same as EvrorenCInt, except that the default must be given.
    ''' </summary>
    Public Function EvrorenCIntOrDefault(ByVal Value As Object, ByVal [Default] As Integer) As Integer
        Return EvrorenCInt(Value, [Default])
    End Function

    ''' <summary>
    ''' Text such as "abc", Nothing or DBNull returns Default instead of throwing.
    ''' </summary>
    Public Function EvrorenCDec(ByVal Value As Object, Optional ByVal [Default] As Decimal = 0) As Decimal
        If Value Is Nothing OrElse IsDBNull(Value) OrElse Not IsNumeric(Value) Then Return [Default]
        Return CDec(Value)
    End Function

    ''' <summary>
    ''' Nothing, DBNull or text that IsDate rejects yields g_DateNull rather than an exception.
    ''' </summary>
    Public Function EvrorenCDate(ByVal Value As Object) As Date
        If Value Is Nothing OrElse IsDBNull(Value) OrElse Not IsDate(Value) Then Return g_DateNull
        Return CDate(Value)
    End Function

    ''' <summary>
    ''' HH is the 24-hour clock, so 2:05 PM is written as 14:05:00.
    ''' </summary>
    Public Function SqlDateTime(ByVal Value As Date) As String
        Return Value.ToString("yyyy-MM-dd HH:mm:ss")
    End Function
#End Region

#Region "Settings"
    ''' <summary>
    ''' Reads the settings file into g_Settings. Reload clears what is loaded first; CreateIfMissing
    ''' writes an empty file where there is none.
    ''' </summary>
    Public Sub g_LoadSettings(ByVal Reload As Boolean, ByVal CreateIfMissing As Boolean)
        ' Without Reload the file is merged in: keys read from it overwrite loaded values, and all
        ' other loaded keys stay.
        If Reload Then g_Settings.Clear()
        If Not File.Exists(g_SettingsFilePath) Then
            ' This writes whatever g_Settings already holds, which is empty only if nothing was
            ' loaded before.
            If CreateIfMissing Then g_Settings_Save()
            Return
        End If
        For Each Line As String In File.ReadAllLines(g_SettingsFilePath)
            Dim i As Integer = Line.IndexOf("="c)
            ' An index of -1 skips lines without "=", and 0 skips lines whose key would be empty.
            ' Lines starting with ";" or "[" are skipped, so sections are flattened into one set
            ' of keys.
            If i <= 0 OrElse Line.StartsWith(";") OrElse Line.StartsWith("[") Then Continue For
            ' Only the key is trimmed: "Port = 25" stores key "Port" with value " 25". A key that
            ' appears again later overwrites the earlier value.
            g_Settings(Line.Substring(0, i).Trim) = Line.Substring(i + 1)
        Next
    End Sub

    Public Sub g_Settings_Save()
        Directory.CreateDirectory(Path.GetDirectoryName(g_SettingsFilePath))
        ' The file is rewritten from g_Settings alone, so comments and section lines that were in
        ' it are lost.
        File.WriteAllLines(g_SettingsFilePath, g_Settings.Select(Function(kv) kv.Key & "=" & kv.Value).ToArray)
    End Sub
#End Region

#Region "Translation"
    ''' <summary>The text of Key on FormName in EvrorenPublic.Textes; the key itself when there is none.</summary>
    Public Function GetTraduction(ByVal Key As String, ByVal FormName As String, Optional ByVal Langue As e_LangueCode = e_LangueCode.FR) As String
        ' With no connection the key itself is the text.
        If G_DBConnection Is Nothing Then Return Key
        ' The first entry whose code equals Key and whose text is not empty wins. Entries with
        ' empty text are passed over, and Key is returned if none remain.
        For Each Texte As cLangue In G_DBConnection.LoadingLangue(StripName(FormName))
            If Texte.Code = Key Then
                ' The cast goes by numeric value, so e_LangueCode and e_Langue must number their
                ' languages alike.
                Dim Txt As String = Texte.TextLng(CType(Langue, e_Langue))
                If Not String.IsNullOrEmpty(Txt) Then Return Txt
            End If
        Next
        Return Key
    End Function

    ''' <summary>A control's custom string already loaded in its language, else the form's text.</summary>
    <Extension()>
    Public Function GetTraduction(ByVal FormName As String, ByVal CustomString As Dictionary(Of String, String), ByVal Key As String, ByVal Langue As e_LangueCode) As String
        ' A custom string wins even when it is empty. The database is read only when Key is
        ' absent.
        If CustomString IsNot Nothing AndAlso CustomString.ContainsKey(Key) Then Return CustomString(Key)
        Return GetTraduction(Key, FormName, Langue)
    End Function

    ''' <summary>A control's texts on FormName (Textes rows "ControlName.Child") set on its children, in French; children named in Skip keep theirs.</summary>
    Public Sub GetTraduction(ByVal Ctl As Control, ByVal ControlName As String, ByVal FormName As String, ByVal Skip As List(Of String))
        If G_DBConnection Is Nothing Then Exit Sub
        For Each Texte As cLangue In G_DBConnection.LoadingLangue(StripName(FormName), ControlName)
            ' Each code is expected as "ControlName.Child". With ControlName "ucX", the code
            ' "ucX.txtNom" gives "txtNom", so every code must be longer than ControlName plus one
            ' character.
            Dim Child As String = Texte.Code.Substring(ControlName.Length + 1)
            ' The search covers all descendants, and only the first match is set. Skip must not be
            ' Nothing.
            Dim Found As Control() = Ctl.Controls.Find(Child, True)
            ' Texts are always set in French, whatever the user's language.
            If Not Skip.Contains(Child) AndAlso Found.Length > 0 Then Found(0).Text = Texte.TextLng(e_Langue.Français)
        Next
    End Sub
#End Region

#Region "Forms"
    ''' <summary>Removes the key suffix that GS_OpenForm adds to a form's name.</summary>
    Public Function StripName(ByVal Name As String) As String
        ' "frmFiche|42" gives "frmFiche". A name without "|" comes back unchanged, and Nothing
        ' gives "".
        If Name Is Nothing Then Return ""
        Dim i As Integer = Name.IndexOf("|"c)
        Return If(i >= 0, Name.Substring(0, i), Name)
    End Function

    Public Sub GS_OpenForm(ByVal frm As Form, ByVal Key As String, ByVal Show As Boolean)
        ' If a live form is already registered under Key, frm is neither registered nor shown; the
        ' existing form is activated instead. A disposed entry is replaced.
        If g_OpenForms.ContainsKey(Key) AndAlso Not g_OpenForms(Key).IsDisposed Then
            If Show Then g_OpenForms(Key).Activate()
            Return
        End If
        g_OpenForms(Key) = frm
        ' "|Key" is appended so StripName can recover the plain name. For example, Name "frmFiche"
        ' with Key "42" becomes "frmFiche|42".
        If Key <> frm.Name Then frm.Name = frm.Name & "|" & Key
        AddHandler frm.FormClosing, AddressOf frm_FormClosing
        If Show Then frm.Show()
    End Sub

    Public Sub frm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' The keys are copied into a list first, because removing from the dictionary while
        ' enumerating it would throw. Every key that points to the closing form is removed.
        For Each Key As String In g_OpenForms.Where(Function(kv) kv.Value Is sender).Select(Function(kv) kv.Key).ToList
            g_OpenForms.Remove(Key)
        Next
    End Sub

    ''' <summary>
    ''' Each of these subs sets a single property, matching one of the delegates declared at the top
    ''' of the module.
    ''' </summary>
    Public Sub InvokeSetControlParent(ByVal Ctrl As Control, ByVal Parent As Control)
        Ctrl.Parent = Parent
    End Sub

    Public Sub InvokeSetFormBorderStyle(ByVal frm As Form, ByVal Style As FormBorderStyle)
        frm.FormBorderStyle = Style
    End Sub

    Public Sub InvokeFormTopLevel(ByVal frm As Form, ByVal Value As Boolean)
        frm.TopLevel = Value
    End Sub

    Public Sub InvokeFormShow(ByVal frm As Form)
        frm.Show()
    End Sub

    Public Sub InvokeSetControlDock(ByVal Ctrl As Control, ByVal Dock As DockStyle)
        Ctrl.Dock = Dock
    End Sub
#End Region

#Region "Dates and files"
    ''' <summary>The same with the language code as text (FR, EN), as the date controls keep it.</summary>
    Public Function FormatDateToString(ByVal Format As EvrorenDateFormat, ByVal Value As Date, ByVal Separator As String, ByVal LangCode As String) As String
        ' Any code other than "EN", including Nothing, is treated as French.
        Return FormatDateToString(Format, Value, Separator, If(LangCode = "EN", e_LangueCode.EN, e_LangueCode.FR))
    End Function

    Public Function FormatDateToString(ByVal Format As EvrorenDateFormat, ByVal Value As Date, ByVal Separator As String, ByVal LangCode As e_LangueCode) As String
        ' Case Else covers AAAA_mm_JJ and any other value, which are all written year first.
        Select Case Format
            Case EvrorenDateFormat.JJ_MMM_AAAA
                ' The month as its three letters in g_DateData, which the date box's mask shows and reads back.
                Return Value.ToString("dd") & Separator & g_DateData.mData.Tables("Month").Rows(Value.Month - 1)("Desc" & LangCode.ToString).ToString & Separator & Value.ToString("yyyy")
            Case EvrorenDateFormat.JJ_mm_AAAA
                Return Value.ToString("dd") & Separator & Value.ToString("MM") & Separator & Value.ToString("yyyy")
            Case EvrorenDateFormat.mm_JJ_AAAA
                Return Value.ToString("MM") & Separator & Value.ToString("dd") & Separator & Value.ToString("yyyy")
            Case Else
                Return Value.ToString("yyyy") & Separator & Value.ToString("MM") & Separator & Value.ToString("dd")
        End Select
    End Function

    ''' <summary>Base + Ext in Folder, with a counter added until the name is free (or the old file removed when KeepOld is False).</summary>
    Public Function GetFileNameUnsed(ByVal Base As String, ByVal Folder As String, ByVal Ext As String, ByVal KeepOld As Boolean) As String
        ' The folder is created first, so File.Exists and the returned path refer to a folder that
        ' exists.
        Directory.CreateDirectory(Folder)
        Dim Candidate As String = Path.Combine(Folder, Base & Ext)
        Dim i As Integer = 0
        While File.Exists(Candidate)
            ' When KeepOld is False, the existing file is deleted and the original name is
            ' returned. If the deletion fails with an IOException, the loop moves on to a numbered
            ' name; other exceptions propagate.
            If Not KeepOld Then
                Try
                    File.Delete(Candidate)
                    Exit While
                Catch ex As IOException
                End Try
            End If
            ' The counter starts at 0 and is appended without a separator: if "rapport.pdf"
            ' exists, the next tries are "rapport0.pdf", then "rapport1.pdf".
            Candidate = Path.Combine(Folder, Base & i.ToString & Ext)
            i += 1
        End While
        Return Candidate
    End Function
#End Region

#Region "Database helpers"
    ''' <summary>A line in LogUsers: who did what to which file and policy; a field's old -> new pair is written as its two values.</summary>
    Public Sub Log(ByVal UserID As Integer, ByVal Type As Integer, ByVal FKFiche As Integer, ByVal PoliceNum As Integer, ByVal Values As Dictionary(Of String, Object))
        ' One line per entry, "Key: value". A Dictionary(Of String, String) value is written as
        ' its pairs joined by ", ", so {"Prix": {"10": "12"}} becomes "Prix: 10 -> 12".
        Dim Description As String = String.Join(vbNewLine, Values.Select(Function(kv) kv.Key & ": " & If(TypeOf kv.Value Is Dictionary(Of String, String),
            String.Join(", ", CType(kv.Value, Dictionary(Of String, String)).Select(Function(p) p.Key & " -> " & p.Value)), Convert.ToString(kv.Value))))
        ' All columns are passed as text. The policy number goes into FKPolice.
        Dim Row As New Dictionary(Of String, String) From {{"FKUser", UserID.ToString}, {"FKType", Type.ToString}, {"FKFiche", FKFiche.ToString},
            {"FKPolice", PoliceNum.ToString}, {"Description", Description}, {"TimeLog", Now.ToMysqlDateTimeString()}}
        G_DBConnection.Insert("LogUsers", Row)
    End Sub

    Public Function GetPreferedVille() As String
        ' Reads the Succursales row with the lowest ID. A Nothing or DBNull scalar becomes an
        ' empty string through Convert.ToString.
        Return Convert.ToString(G_DBConnection.GetDataScalar("SELECT Ville FROM Succursales ORDER BY ID LIMIT 1"))
    End Function

    Public Function GetPreferedProvince() As String
        Return Convert.ToString(G_DBConnection.GetDataScalar("SELECT Province FROM Succursales ORDER BY ID LIMIT 1"))
    End Function

    ''' <summary>Each policy of the client takes the due date of its first open task.</summary>
    Public Sub UpdatePoliceTaskDate(ByVal PKFicheClient As Integer)
        ' This opens its own connection from g_DistantConnectionString instead of using
        ' G_DBConnection. Using closes it even if the update throws.
        Using cn As New MySqlConnection(g_DistantConnectionString)
            cn.Open()
            ' Only open tasks (ArchiveTache = 0) are counted, matched by client and policy number.
            ' A policy with no open task gets a NULL TaskDate.
            Dim cmd As New MySqlCommand("UPDATE Polices P SET P.TaskDate = (SELECT MIN(T.DatePour) FROM Taches T WHERE T.FKFicheClient = P.FKFicheClient AND T.FKPolice = P.PoliceNum AND T.ArchiveTache = 0) WHERE P.FKFicheClient = @Fiche", cn)
            cmd.Parameters.AddWithValue("@Fiche", PKFicheClient)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>A new paperless document restarts the client's retention.</summary>
    Public Sub UpdatePoliceSansPapier(ByVal PKFicheClient As String)
        ' An empty or non-numeric key becomes 0 through EvrorenCInt.
        UpdateSansPapier.ResetSansPapierExpireDate(Now, EvrorenCInt(PKFicheClient))
    End Sub

    ''' <summary>Support request: a new message in the PC's mail program, naming the requester.</summary>
    Public Sub SupportContact(ByVal User As cEmployee)
        ' The mailto has no recipient. The subject is escaped, so user 7 gives "Support%207".
        Process.Start("mailto:?subject=" & Uri.EscapeDataString("Support " & User.ID.ToString))
    End Sub
#End Region

#Region "Mail and codes"
    Public Function SendEmail(ByVal [From] As String, ByVal [To] As String, ByVal Subject As String, ByVal Body As String, ByVal Files As IEnumerable(Of String), ByVal SmtpHost As String, ByVal SmtpPort As String) As Boolean
        ' Any failure returns False and the exception is discarded. This includes a Files value of
        ' Nothing, a missing attachment, a bad address or an SMTP error.
        Try
            Using Message As New MailMessage([From], [To], Subject, Body)
                For Each FilePath As String In Files
                    Message.Attachments.Add(New Attachment(FilePath))
                Next
                ' A port that is not numeric falls back to 25. Disposing the message also disposes
                ' its attachments, which releases the files.
                Using Client As New SmtpClient(SmtpHost, EvrorenCInt(SmtpPort, 25))
                    Client.Send(Message)
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>File, policy and employer code joined in one reference: F{fiche}P{police}E{code}.</summary>
    Public Function GenerateCPCode(ByVal FicheClient As Long, ByVal PoliceNum As Integer, ByVal CodeEmployer As String) As String
        ' 1234, 5 and "AUTO" give "F1234P5EAUTO". ExtractFromCPCode splits such a code back into
        ' its parts.
        Return "F" & FicheClient.ToString & "P" & PoliceNum.ToString & "E" & CodeEmployer
    End Function

    Public Sub ExtractFromCPCode(ByVal Code As String, ByRef FicheClient As String, ByRef PoliceNum As String, ByRef TypePolice As String)
        ' The E that follows the policy digits starts the employer code, and everything after it
        ' is taken, even further Es: "F1234P5EAUTO" gives "1234", "5" and "AUTO".
        Dim m = Text.RegularExpressions.Regex.Match(Code, "^F(\d+)P(\d+)E(.*)$")
        ' When the code does not match, the three ByRef arguments keep the values they came in
        ' with.
        If Not m.Success Then Return
        FicheClient = m.Groups(1).Value
        PoliceNum = m.Groups(2).Value
        TypePolice = m.Groups(3).Value
    End Sub
#End Region

End Module
