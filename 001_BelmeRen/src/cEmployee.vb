Imports System.Data.SqlClient
Imports BelmeRen.Utils.EvrorenExtension
Imports System.Text.RegularExpressions
Imports System.Linq
Imports System.Windows.Forms
Partial Public Class cEmployee
    Implements ICloneable

    ''' <summary>
    ''' Keeps one employee's database record, preferences and access rights in memory and answers
    ''' questions about them for the rest of the program. LoadEmploye sets ID and the employee
    ''' fields from an Employers row, may ask for a phone station, then calls LoadDroits and
    ''' LoadPreference and reads the SMS flags, so almost every other member expects it to have run
    ''' first. Readers go through small typed helpers over the cached rows m_Data and m_Preference,
    ''' and writers update the cached cell and send an UPDATE through G_DBConnection. Rights checks
    ''' combine SoftwareStatus with the cached rights tables to return a yes/no answer or an SQL
    ''' WHERE fragment of allowed module and branch IDs. The rest covers printer choice, recently
    ''' opened client files and favourites, password helpers, and a signature file stored in chunks.
    ''' </summary>
    Private Function InfoEmployerInt(ByVal ColumnName As String) As Integer
        Dim MyValuetoReturn As Integer = -1
        ' Returns -1 when the employee row has no such column, so callers can tell a missing
        ' column apart from whatever EvrorenCInt yields for a present but empty or unconvertible
        ' cell.
        If m_Data.Table.Columns.Contains(ColumnName) Then MyValuetoReturn = mEvroren.EvrorenCInt(m_Data(ColumnName), 0)
        Return MyValuetoReturn
    End Function

    Public Function InfoEmployerString(ByVal ColumnName As String) As String
        Dim MyValuetoReturn As String = ""
        ' ToString turns a DBNull cell into an empty string, so both a missing column and a null
        ' value come back as "".
        If m_Data.Table.Columns.Contains(ColumnName) Then MyValuetoReturn = m_Data(ColumnName).ToString
        Return MyValuetoReturn
    End Function

    Public Function PasswordVellatix() As String
        Dim MyValuetoReturn As String = ""
        ' Follows the same pattern as InfoEmployerString but with a fixed column name, and returns
        ' "" when the column is absent.
        If m_Data.Table.Columns.Contains("VellatixPassword") Then MyValuetoReturn = m_Data.Item("VellatixPassword").ToString
        Return MyValuetoReturn
    End Function

    Private Function InfoEmployerBool(ByVal ColumnName As String) As Boolean
        Dim MyValuetoReturn As Boolean = False
        ' The cell is converted to Boolean implicitly, so this expects the column, when present,
        ' to hold a value that converts to Boolean; DBNull is not mapped to False here.
        If m_Data.Table.Columns.Contains(ColumnName) Then MyValuetoReturn = m_Data(ColumnName)
        Return MyValuetoReturn
    End Function

    Private Function PreferenceBool(ByVal ColumnName As String) As Boolean
        ' Loads the preference row on first use. The check below covers the case where
        ' LoadPreference leaves m_Preference as Nothing, which happens when G_DBConnection is
        ' Nothing.
        If m_Preference Is Nothing Then LoadPreference()
        Dim MyValuetoReturn As Boolean = False
        If Not IsNothing(m_Preference) Then
            ' Converts the cell implicitly, so a stored 1 or 0 (as written by SavePreferenceBool)
            ' reads back as True or False.
            If m_Preference.Table.Columns.Contains(ColumnName) Then MyValuetoReturn = m_Preference(ColumnName)
        End If
        Return MyValuetoReturn
    End Function

    Private Function PreferenceInt(ByVal ColumnName As String, Optional ByVal defaultIntVal As Integer = -1) As Integer

        If m_Preference Is Nothing Then LoadPreference()
        Dim MyValuetoReturn As Integer = defaultIntVal
        ' The default is returned when the column is missing or when the cell's text is empty,
        ' which includes DBNull. For example, GetTachePrefered(SousType) calls
        ' PreferenceInt("TacheSousType", 26), and a NULL cell gives 26. Otherwise
        ' EvrorenCIntOrDefault receives the same default for text it cannot convert.
        If m_Preference.Table.Columns.Contains(ColumnName) AndAlso Not m_Preference.Item(ColumnName).ToString.IsNullOrEmpty Then MyValuetoReturn = mEvroren.EvrorenCIntOrDefault(m_Preference.Item(ColumnName), defaultIntVal)
        Return MyValuetoReturn
    End Function

    Private Function PreferenceString(ByVal ColumnName As String, Optional ByVal DefaultVal As String = "") As String
        If m_Preference Is Nothing Then LoadPreference()
        Dim MyValuetoReturn As String = DefaultVal
        ' Same rules as PreferenceInt: a missing column, a NULL cell or an empty cell gives
        ' DefaultVal, so a preference reset through UpdatePreferenceNull falls back to the
        ' caller's default.
        If m_Preference.Table.Columns.Contains(ColumnName) AndAlso Not m_Preference.Item(ColumnName).ToString.IsNullOrEmpty Then MyValuetoReturn = m_Preference(ColumnName).ToString
        Return MyValuetoReturn
    End Function

    Private Function PreferenceDbl(ByVal ColumnName As String, Optional ByVal DefaultVal As Double = 0.0) As Double
        If m_Preference Is Nothing Then LoadPreference()
        Dim MyValuetoReturn As Double = DefaultVal
        ' CDbl parses the stored text with the current culture. This matches
        ' SavePreferenceCarteRose, which formats the number with the same culture before storing
        ' it.
        If m_Preference.Table.Columns.Contains(ColumnName) AndAlso Not m_Preference.Item(ColumnName).ToString.IsNullOrEmpty Then MyValuetoReturn = CDbl(m_Preference(ColumnName).ToString)
        Return MyValuetoReturn
    End Function

    Private Function PreferenceObject(Of T)(ByVal ColumnName As String, ByVal DefaultVal As T) As T
        If m_Preference Is Nothing Then LoadPreference()
        Dim MyValuetoReturn As T = DefaultVal
        ' Enum.Parse accepts either a member name or a numeric string. So "Ask" (as saved by
        ' SaveChoixSauvegardeRecu) and a number (as saved by SaveSMSChatSetting through
        ' SavePreferenceInt) both read back as the matching member. An empty or NULL cell gives
        ' DefaultVal.
        If m_Preference.Table.Columns.Contains(ColumnName) AndAlso Not m_Preference.Item(ColumnName).ToString.IsNullOrEmpty Then MyValuetoReturn = CType([Enum].Parse(GetType(T), m_Preference(ColumnName).ToString), T)
        Return MyValuetoReturn
    End Function

    ''' <summary>
    ''' The three wrappers below fix the enum type and its default for PreferenceObject. Each picks
    ''' the member used when the preference has never been set.
    ''' </summary>
    Private Function PreferenceDate(ByVal ColumnName As String) As EvrorenDateFormat
        Return PreferenceObject(ColumnName, EvrorenDateFormat.JJ_MMM_AAAA)
    End Function

    Private Function PreferenceESMS(ByVal ColumnName As String) As e_smsEnter
        Return PreferenceObject(ColumnName, e_smsEnter.Normal)
    End Function

    Private Function PreferenceOpenFC(ByVal ColumnName As String) As PreferenceOuvertureFicheClient
        Return PreferenceObject(ColumnName, PreferenceOuvertureFicheClient.FicheClientEtTache)
    End Function

    Private Function EmployerRightBool(ByVal ColumnVal As String) As Boolean
        Dim MyValuetoReturn As Boolean = False
        ' Reads the column straight from the Employers table on every call instead of from the
        ' cached m_Data. A column that does not exist in the current database (the "DATABASE()"
        ' schema argument) gives False without querying.
        If G_DBConnection.ColumnExistInTable(ColumnVal, "Employers", "DATABASE()") Then
            Dim MyQuery As String = "SELECT `{0}`
FROM Employers
WHERE PKEmployer = {1};"
            ' The column name is placed in backticks and ID is the key, so ID must already be set
            ' by LoadEmploye.
            MyValuetoReturn = G_DBConnection.GetDataScalar(String.Format(MyQuery, ColumnVal, ID))
        End If
        Return MyValuetoReturn
    End Function

    Private Function AdminRightBool(ByVal ColumnVal As String, ByVal FKSucc As Integer, ByVal FKModule As Integer) As Boolean
        Dim MyValuetoReturn As Boolean = False
        If m_DroitAdmin.Columns.Contains(ColumnVal) Then
            ' In consultation mode every admin right stays False except the two named
            ' licence/token columns. Those two fall through to the Else branch, where Consultation
            ' is accepted. In any other status this test is False and the Else branch decides.
            If (SoftwareStatus = e_SoftwareStatus.Consultation AndAlso ColumnVal <> "D_Gestion--Update-Licence") And ColumnVal <> "D_Gestion--Ajout_Token" Then

            Else
                ' With an expired licence, only columns listed in ListOfAdminBaseAcces pass. Full
                ' access passes every column that exists in the table. Any other status, such as
                ' AucuneLicence, leaves the result False.
                If (SoftwareStatus = e_SoftwareStatus.LicenceExpirer AndAlso ListOfAdminBaseAcces.Contains(ColumnVal)) _
                 OrElse SoftwareStatus = e_SoftwareStatus.FullAccess OrElse SoftwareStatus = e_SoftwareStatus.Consultation Then
                    Dim MyList As New List(Of String)
                    ' Builds a DataTable.Select filter. For example, ColumnVal "D_X" with FKSucc 3
                    ' and FKModule -1 gives "`D_X` = 1 AND FKSuccursale = 3". A negative argument
                    ' drops that condition, so -1 means "in any branch" or "in any module".
                    MyList.Add("`" & ColumnVal & "` = 1")
                    If FKSucc >= 0 Then MyList.Add("FKSuccursale = " & FKSucc.ToString)
                    If FKModule >= 0 Then MyList.Add("FKModule = " & FKModule)
                    ' The right is granted when at least one cached admin rights row matches every
                    ' condition.
                    MyValuetoReturn = m_DroitAdmin.Select(Join(MyList.ToArray, " AND ")).Count > 0
                End If
            End If
        End If
        Return MyValuetoReturn
    End Function

    Private Function UserRightBool(ByVal ColumnVal As String, ByVal FKSucc As Integer, ByVal FKModule As Integer) As Boolean
        Dim MyValuetoReturn As Boolean = False
        ' Rights that stay usable when the software is in consultation mode.
        Dim ListeOfReadOnlyAccess As New List(Of String) From {"D_Client_Consultation", "D_Client_Tache", "D_Finance_Historique", "D_Communication_Sans-Papier"}
        ' For this one CodeUtil value the rights in lstTacheRights are granted without looking at
        ' the rights table or the software status.
        If CodeUtil = "T4CH3" AndAlso lstTacheRights.Contains(ColumnVal) Then
            MyValuetoReturn = True
        ElseIf m_DroitUser.Columns.Contains(ColumnVal) Then
            ' With an expired licence only ListOfUserBaseAcces columns pass. Full access passes
            ' any existing column. Consultation passes only ListeOfReadOnlyAccess columns. Other
            ' statuses leave the result False.
            If (SoftwareStatus = e_SoftwareStatus.LicenceExpirer AndAlso ListOfUserBaseAcces.Contains(ColumnVal)) _
                OrElse SoftwareStatus = e_SoftwareStatus.FullAccess _
                OrElse (SoftwareStatus = e_SoftwareStatus.Consultation AndAlso ListeOfReadOnlyAccess.Contains(ColumnVal)) Then
                Dim MyList As New List(Of String)
                ' Same filter construction as AdminRightBool, applied to the cached user rights
                ' table, with negative FK arguments meaning "any".
                MyList.Add("`" & ColumnVal & "` = 1")
                If FKSucc >= 0 Then MyList.Add("FKSuccursale = " & FKSucc.ToString)
                If FKModule >= 0 Then MyList.Add("FKModule = " & FKModule)
                MyValuetoReturn = m_DroitUser.Select(Join(MyList.ToArray, " AND ")).Count > 0
            End If
        End If
        Return MyValuetoReturn
    End Function

    Private Function AvailableModule(ByVal TypeDeDroit As RightType, ByVal ColumnName As String) As String
        Dim MyListToUse As List(Of String)
        ' "1 = 0" is an always-false SQL condition. When the user has no modules, a query built
        ' with this fragment returns no rows instead of failing on an empty IN list.
        Dim MyToReturn As String = "1 = 0"
        If TypeDeDroit = RightType.User Then
            MyListToUse = m_UserAvailableModule
        Else
            MyListToUse = m_AdminAvailableModule
        End If
        If MyListToUse.Count > 0 Then
            ' The Replace removes a trailing comma left by an empty last element. For example,
            ' {"3", ""} joins to "FKModule IN (3,)", which becomes "FKModule IN (3)".
            MyToReturn = (ColumnName & " IN (" & Join(MyListToUse.ToArray, ",") & ")").Replace(",)", ")")
        End If
        Return MyToReturn
    End Function

    Public Function AvailableSuccursale(ByVal TypeDeDroit As RightType, ByVal ColumnName As String) As String
        Dim MyListToUse As List(Of String)
        ' Same always-false fallback as AvailableModule, here for branch IDs taken from the user
        ' or admin list chosen by TypeDeDroit.
        Dim MyToReturn As String = "1 = 0"
        If TypeDeDroit = RightType.User Then
            MyListToUse = m_UserAVailableSuccursale
        Else
            MyListToUse = m_AdminAVailableSuccursale
        End If
        If MyListToUse.Count > 0 Then
            ' For example, ColumnName "F.FKSuccursale" with {"2","5"} gives "F.FKSuccursale IN
            ' (2,5)".
            MyToReturn = (ColumnName & " IN (" & Join(MyListToUse.ToArray, ",") & ")").Replace(",)", ")")
        End If
        Return MyToReturn
    End Function

    Public Function SuccAvailListString() As String
        ' "" & 0 is the string "0", so an employee with no branches still produces a valid list
        ' for the "IN (0,{1})" clause in LoadEmploye's SMS query.
        Dim listelisteReturn As String = "" & 0
        If m_UserAVailableSuccursale.Count > 0 Then
            ' For example, branches {"2","5"} give "2,5".
            listelisteReturn = Join(m_UserAVailableSuccursale.ToArray, ",")
        End If
        Return listelisteReturn
    End Function

    Private Function VerifFCAccessBool(ByVal FKFicheClient As Integer, ByVal ModColName As String) As Boolean
        ' Uses the user module list as an extra WHERE condition. With no modules the fragment is
        ' "1 = 0", the count is 0 and access is denied.
        Dim MyWhereStringToAdd As String = UserAvailableModule(ModColName)
        ' Counts the requested client file only when it lies in one of the user's modules, so the
        ' result is 0 or 1.
        Dim MyNumberFC As Integer = mEvroren.EvrorenCInt(G_DBConnection.GetDataScalar(String.Format("SELECT COUNT(PKFicheClient) FROM FicheClient WHERE PKFicheClient = {0} AND {1}", FKFicheClient.ToString, MyWhereStringToAdd), 0), 0)
        Return MyNumberFC > 0
    End Function

    Private Function WhereProdRightDictio(ByVal MyRightName As String) As Dictionary(Of Integer, ArrayList)
        Dim MyToReturn As New Dictionary(Of Integer, ArrayList)
        Dim MyFindSttring As String = "FKSuccursale = {0} AND {1} = 1"
        ' ToTable(True, ...) yields one row per distinct FKSuccursale value in the producer
        ' rights, which gives one dictionary key per branch.
        Dim DtTabl As DataTable = m_DroitProducteur.DefaultView.ToTable(True, {"FKSuccursale"})
        For Each MyDropRow As DataRow In DtTabl.Rows
            Dim MyNewRangeList As New ArrayList
            ' Selects the rows of this branch where the named right column equals 1; MyRightName
            ' is placed into the filter as is.
            Dim MyRow() As DataRow = m_DroitProducteur.Select(String.Format(MyFindSttring, MyDropRow.Item("FKSuccursale"), MyRightName))
            ' The ArrayList holds one element, the DataRow array, which may be empty. Every
            ' distinct branch therefore gets an entry, and callers must check the inner array's
            ' length to know whether the right is actually held there.
            MyNewRangeList.Add(MyRow)
            If MyNewRangeList.Count > 0 Then MyToReturn.Add(mEvroren.EvrorenCInt(MyDropRow.Item("FKSuccursale"), 0), MyNewRangeList)
        Next
        Return MyToReturn
    End Function

    Private Function WhereUserRightDictio(ByVal MyRightName As String) As Dictionary(Of Integer, ArrayList)
        Dim MyToReturn As New Dictionary(Of Integer, ArrayList)
        Dim MyFindSttring As String = "FKSuccursale = {0} AND {1} = 1"
        ' Same construction as WhereProdRightDictio, over the cached user rights table instead of
        ' the producer rights.
        Dim DtTabl As DataTable = m_DroitUser.DefaultView.ToTable(True, {"FKSuccursale"})
        For Each MyDropRow As DataRow In DtTabl.Rows
            Dim MyNewRangeList As New ArrayList
            Dim MyRow() As DataRow = m_DroitUser.Select(String.Format(MyFindSttring, MyDropRow.Item("FKSuccursale"), MyRightName))
            MyNewRangeList.Add(MyRow)
            If MyNewRangeList.Count > 0 Then MyToReturn.Add(mEvroren.EvrorenCInt(MyDropRow.Item("FKSuccursale"), 0), MyNewRangeList)
        Next
        Return MyToReturn
    End Function

    Private Sub SavePreferenceString(ByVal ColumnName As String, ByVal NewValue As String)
        ' Writes only when the column exists in the loaded preference row. It never calls
        ' LoadPreference, so m_Preference must already be loaded, which LoadEmploye ensures.
        If m_Preference.Table.Columns.Contains(ColumnName) Then
            ' The cached cell is updated first so later Preference* reads see the new value
            ' without reloading the row.
            m_Preference.Item(ColumnName) = NewValue
            ' Uses the quoted template, and the value is passed through MySQLEscape before being
            ' placed between the quotes.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(UpdatePreferenceString, ColumnName, NewValue.MySQLEscape, ID))
        End If
    End Sub

    Private Sub SavePreferenceInt(ByVal ColumnName As String, ByVal NewValue As Integer)
        If m_Preference.Table.Columns.Contains(ColumnName) Then
            m_Preference.Item(ColumnName) = NewValue
            ' Uses the unquoted template, since an integer needs no quoting in SQL.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(UpdatePreferenceValue, ColumnName, NewValue.ToString, ID))
        End If
    End Sub

    Public Sub SavePreferenceBool(ByVal ColumnName As String, ByVal NewValue As Boolean)
        If m_Preference.Table.Columns.Contains(ColumnName) Then
            ' The cache holds 1 or 0 while SQL receives TRUE or FALSE. PreferenceBool's implicit
            ' conversion reads 1 back as True.
            m_Preference.Item(ColumnName) = CInt(IIf(NewValue, 1, 0))
            G_DBConnection.ExecuteNonQueryDistant(String.Format(UpdatePreferenceValue, ColumnName, IIf(NewValue, "TRUE", "FALSE").ToString, ID))
        End If
    End Sub

    Private Sub UpdatePreferenceNull(ByVal ColumnName As String)
        If m_Preference.Table.Columns.Contains(ColumnName) Then
            ' After a reset the cell is DBNull, so the Preference* getters return their defaults.
            ' For example, GetPreferenceNewVehiculeAnnee then returns the current year.
            m_Preference.Item(ColumnName) = DBNull.Value
            G_DBConnection.ExecuteNonQueryDistant(String.Format(UpdatePreferenceValue, ColumnName, "NULL", ID))
        End If
    End Sub

    Private Sub SaveEmployerBool(ByVal ColumnName As String, ByVal NewValue As Boolean)
        ' Writes the Employers table directly and does not touch m_Data. A caller that needs the
        ' in-memory copy updated must do it itself, as SaveLineNumberShowed does with
        ' ShowHeaderRow.
        G_DBConnection.ExecuteNonQueryDistant(String.Format(UpdateEmployerValue, ColumnName, IIf(NewValue, "TRUE", "FALSE").ToString, ID))
    End Sub

    ''' <summary>
    ''' The placeholders are column name, SQL value and employee key.
    ''' </summary>
    Private Const UpdateEmployerValue As String = "UPDATE Employers
SET {0} = {1}
WHERE PKEmployer = {2};"

    Private Sub LogFicheClient(ByVal FicheClient As Integer)
        ' Each opening adds a row, and these rows feed GetFicheClientOpenLog's history of recently
        ' opened client files.
        G_DBConnection.ExecuteNonQueryDistant(String.Format(InserNewFicheClientOpenLogQuery, ID, FicheClient))
    End Sub

    ''' <summary>
    ''' Both IDs are written as quoted literals. Only the employee and file IDs are inserted.
    ''' </summary>
    Private Const InserNewFicheClientOpenLogQuery As String = "INSERT INTO `FicheClientOpenLog` (`FKEmployerID`,`FKFicheClientID`) VALUES ('{0}','{1}');"

    Private Sub UpdatePWD(ByVal MyPWD As String)
        ' The PwdIsCiphered flag is set to TRUE in the same statement that writes the new value.
        Dim MyQuery As String = "UPDATE Employers SET Password = '{0}', PwdIsCiphered = TRUE WHERE PKEmployer = {1}"
        G_DBConnection.ExecuteNonQueryDistant(String.Format(MyQuery, MyPWD.MySQLEscape, ID))
    End Sub

    ''' <summary>
    ''' Field initializers run in declaration order, so m_IDLangueCourrante, declared further down,
    ''' is still 0 here. The code starts as the name of e_LangueCode value 0 until IdLangueCourrant
    ''' is set.
    ''' </summary>
    Private m_CodeLangueCourrante As String = CType(m_IDLangueCourrante, e_LangueCode).ToString
    Private m_CodeUtil As String
    ''' <summary>
    ''' The employee's Employers row, assigned by LoadEmploye. The InfoEmployer* helpers read their
    ''' columns from it.
    ''' </summary>
    Public m_Data As DataRow
    ''' <summary>
    ''' The admin, producer and user rights tables are filled by LoadDroits with the rows for this
    ''' employee only.
    ''' </summary>
    Private m_DroitAdmin As cEvrorenDataTable
    Private m_DroitProducteur As cEvrorenDataTable
    Private m_DroitRapport As cEvrorenDataTable
    Private m_DroitUser As cEvrorenDataTable
    ''' <summary>
    ''' The employee's EmployesPreference row. It is loaded lazily by the Preference* getters and
    ''' must be loaded before any Save* helper runs.
    ''' </summary>
    Public m_Preference As DataRow
    ''' <summary>
    ''' -1 means no cabinet. The FKCabinet property falls back to m_FKCurrentCabinet when this is
    ''' below 1.
    ''' </summary>
    Private m_FKCabinet As Integer = -1
    Private m_FKCurrentCabinet As Integer = -1
    ''' <summary>
    ''' Holds whatever value the EmployerLog property was given; nothing else in this class sets it.
    ''' </summary>
    Private m_EmployerLog As Integer
    ''' <summary>
    ''' Stays Nothing until LoadEmploye or VerifyPoste decides on a station. "0" means no station,
    ''' and GetPoste reports "0" for Nothing as well.
    ''' </summary>
    Private m_poste As String
    ''' <summary>
    ''' These defaults apply when the employee row lacks the matching optional column. LoadEmploye
    ''' overwrites them only when the column exists.
    ''' </summary>
    Private PopupTache As Boolean = True
    Private PopupTacheFilter As Boolean = False
    Private PopupTacheFilterList As String = ""
    Private m_ConsultationOnly As Boolean = False
    Private SeeCountDown As Boolean = True
    Private HaveJappix As Boolean = False
    Private m_IDLangueCourrante As Integer = 0
    ''' <summary>
    ''' Kept in step with m_IDLangueCourrante and m_CodeLangueCourrante by the IdLangueCourrant
    ''' setter.
    ''' </summary>
    Private m_LangueCourrante As e_Langue = m_IDLangueCourrante
    Private m_NomComplet As String
    ''' <summary>
    ''' Module and branch IDs stored as strings so they can be joined straight into SQL IN lists.
    ''' LoadDroits fills them without duplicates.
    ''' </summary>
    Private m_UserAvailableModule As New List(Of String)
    Private m_UserAVailableSuccursale As New List(Of String)
    Private m_AdminAvailableModule As New List(Of String)
    Private m_AdminAVailableSuccursale As New List(Of String)
    Private ShowHeaderRow As Boolean = False
    Private _getPrinterName As String
    ''' <summary>
    ''' Rights granted outright by UserRightBool to the special CodeUtil value checked there.
    ''' </summary>
    Private lstTacheRights As New List(Of String) From {"D_Police_Consultation", "D_Client_Consultation", "D_Communication_Client", "D_Communication_Assureur", "D_Finance_Historique", "D_Communication_Sans-Papier"}

    Public Sub LoadDroits()
        ' Each table holds every rights row of this employee, one row per branch/module pair. ID
        ' must already be set.
        m_DroitAdmin = G_DBConnection.GetDataTable("Select * from DroitAdministrateurs where FKEmployer = " & ID, False)
        m_DroitProducteur = G_DBConnection.GetDataTable("Select * from DroitProducteurs where FKEmployer = " & ID, False)
        m_DroitUser = G_DBConnection.GetDataTable("Select * from DroitUtilisateurs where FKEmployer = " & ID, False)
        For Each MyUserRow As DataRow In m_DroitUser.Rows
            ' Only user rights rows whose D_Client_Consultation is true contribute their module
            ' and branch to the lists. AvailableModule and AvailableSuccursale later rely on this
            ' to restrict client-file queries.
            If CBool(MyUserRow.Item("D_Client_Consultation")) Then
                ' The Contains checks stop duplicate IDs when several rows share a module or
                ' branch.
                If Not m_UserAvailableModule.Contains(MyUserRow.Item("FKModule").ToString) Then m_UserAvailableModule.Add(MyUserRow.Item("FKModule").ToString)
                If Not m_UserAVailableSuccursale.Contains(MyUserRow.Item("FkSuccursale").ToString) Then m_UserAVailableSuccursale.Add(MyUserRow.Item("FkSuccursale").ToString)
            End If
        Next
        For Each MyAdminRow As DataRow In m_DroitAdmin.Rows
            ' For admin rows the HasRights column decides whether the module and branch become
            ' available.
            If CBool(MyAdminRow.Item("HasRights")) Then
                If Not m_AdminAvailableModule.Contains(MyAdminRow.Item("FKModule").ToString) Then m_AdminAvailableModule.Add(MyAdminRow.Item("FKModule").ToString)
                If Not m_AdminAVailableSuccursale.Contains(MyAdminRow.Item("FkSuccursale").ToString) Then m_AdminAVailableSuccursale.Add(MyAdminRow.Item("FkSuccursale").ToString)
            End If
        Next
        ' This CodeUtil value is given every branch in Succursales, on top of those found in its
        ' rights. CodeUtil must therefore be set before this runs, which LoadEmploye does.
        If CodeUtil = "T4CH3" Then
            Dim DtSucc As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT ID FROM Succursales", False)
            For Each MyDataRow As DataRow In DtSucc.Rows
                m_UserAVailableSuccursale.Add(MyDataRow.Item("ID").ToString)
            Next

        End If
    End Sub

    Public Sub LoadEmploye(ByVal Data As DataRow)
        ' PKEmployer, TachesSemaine, FKCabinet, Prenom, Nom, CodeUtil and TypeEmployer are read
        ' without a column check, so the row must contain them. The other columns are optional and
        ' guarded by Contains.
        m_Data = Data
        ' ID is set first because LoadDroits, LoadPreference, the SMS query and VerifyPoste all
        ' embed it in their SQL.
        ID = CInt(m_Data.Item("PKEmployer"))
        m_TachesSemaine = CInt(m_Data.Item("TachesSemaine"))
        If (m_Data.Table.Columns.Contains("PopUpTache")) Then
            PopupTache = CBool(m_Data.Item("PopUpTache"))
        End If
        If (m_Data.Table.Columns.Contains("PopupFiltrer")) Then
            ' The filter list is read only together with the filter flag. PopupTacheHisFiltered
            ' needs both the flag and a non-empty list.
            PopupTacheFilter = CBool(m_Data.Item("PopupFiltrer"))
            PopupTacheFilterList = m_Data.Item("FiltrePopup").ToString
        End If

        If m_Data.Table.Columns.Contains("NbFicheClientOuverte") Then
            ' A NULL limit keeps the default of 0.
            If Not IsDBNull(m_Data.Item("NbFicheClientOuverte")) Then
                NbMaxLicence = CInt(m_Data.Item("NbFicheClientOuverte"))
            End If
        End If

        If Not IsDBNull(Data.Item("FKCabinet")) Then
            m_FKCabinet = CInt(Data.Item("FKCabinet"))
        End If

        m_NomComplet = m_Data.Item("Prenom").ToString & " " & m_Data.Item("Nom").ToString
        ' CodeUtil must be set before LoadDroits below, because LoadDroits checks it for the
        ' all-branches case.
        m_CodeUtil = m_Data.Item("CodeUtil").ToString
        If Not IsDBNull(m_Data("FKCabinet")) Then m_FKCabinet = CInt(m_Data("FKCabinet"))
        If Data.Table.Columns.Contains("LineNumberInPDF") Then
            ShowHeaderRow = CBool(Data.Item("LineNumberInPDF"))
        End If
        If (m_Data.Table.Columns.Contains("JappixUser")) Then
            ' Compares only the first three characters, ignoring case. For example, "ABCdef" in
            ' the column and a Windows user name "abcxyz" both give "abc", so chat access is
            ' granted.
            HaveJappix = Left(Data.Item("JappixUser").ToString, 3).ToLower = Left(System.Environment.UserName, 3).ToLower
        End If

        If m_Data.Table.Columns.Contains("ConsultationOnly") Then
            m_ConsultationOnly = CBool(m_Data.Item("ConsultationOnly"))
        End If

        If m_Data.Table.Columns.Contains("ShowCountDown") Then
            SeeCountDown = CBool(m_Data.Item("ShowCountDown"))
        End If

        ' The station prompt appears only with a telephony licence feature, for a "Normal"
        ' employee, when the row has a Poste column and no station is chosen yet. The last
        ' condition keeps a second LoadEmploye call on the same object from asking again.
        If (g_Licence.HasIntegrationTelephonique Or g_Licence.HasAccessToTAPI) _
           AndAlso Data.Item("TypeEmployer").ToString = "Normal" _
           AndAlso m_Data.Table.Columns.Contains("Poste") _
           AndAlso m_poste Is Nothing Then
            Dim mypos As String = m_Data.Item("Poste").ToString
            ' In accounting-only mode the prompt is skipped and m_poste stays Nothing, which
            ' GetPoste reports as "0".
            If Not g_Licence.ComptabilityOnly Then
                ' The stored station is offered as the default answer. InputBox returns an empty
                ' string on Cancel, which leads to "0" below.
                mypos = InputBox("Poste", "Selection du poste", mypos)
                If Not mypos.IsNullOrEmpty Then
                    VerifyPoste(mypos)
                Else
                    m_poste = "0"
                End If
            End If
        ElseIf m_poste Is Nothing Then
            ' Any case not handled above, where no station was already chosen, ends with the "0"
            ' station.
            m_poste = "0"
        End If

        ' The rights must be loaded before the SMS query, because SuccAvailListString reads the
        ' branch list that LoadDroits fills.
        LoadDroits()
        LoadPreference()
        If G_DBConnection.TableExist("SMSConfig", "DATABASE()") Then
            ' Counts active SMS configurations that belong to nobody (0) or to this employee and
            ' that are unrestricted or restricted to one of the employee's branches.
            Dim MyQuery As String = "SELECT COUNT(PKSMSConfig)
FROM SMSConfig 
WHERE FKEmployer IN (0,{0}) 
  AND Actif
  AND IFNULL(FKSuccursaleAcces,0) IN (0,{1});"
            ' The employee's SMS flags are read only when at least one configuration applies.
            ' Otherwise they keep their False defaults.
            If CInt(G_DBConnection.GetDataScalar(String.Format(MyQuery, ID, SuccAvailListString), 0)) > 0 Then
                If m_Data.Table.Columns.Contains("SMSSeeUnasigned") Then SMSUnasigned = CBool(m_Data.Item("SMSSeeUnasigned"))
                If m_Data.Table.Columns.Contains("SMSSeeOthers") Then SMSOthers = CBool(m_Data.Item("SMSSeeOthers"))
                If m_Data.Table.Columns.Contains("AccesSMS") Then SMSAccess = CBool(m_Data.Item("AccesSMS"))
                If m_Data.Table.Columns.Contains("SMSAdmin") Then SMSAdmin = CBool(m_Data.Item("SMSAdmin"))
            Else
                ' With no applicable configuration, SMS access is switched off on the shared
                ' licence object, which affects every later check of g_Licence.
                If g_Licence.HasAccessToSMS Then g_Licence.SetAccessToSMS = False
            End If
        End If
    End Sub

    Private Sub VerifyPoste(ByRef Poste As String)
        ' Because of COUNT(*) with no GROUP BY, the query returns exactly one row even when the
        ' station does not exist. Rows(0) below can therefore be read without checking the row
        ' count.
        Const VerifyPosteExistQuery As String = "SELECT COUNT(*) AS NbPoste, IFNULL(B.FKEmployer,0) AS FKUser, CONCAT(TRIM(IFNULL(E.Prenom,'')), ' ', TRIM(IFNULL(E.Nom,''))) AS NomEmployer
FROM B2B2CPoste AS B 
LEFT JOIN Employers AS E 
  ON E.PKEmployer = B.FKEmployer 
WHERE Actif AND NoPoste = '{0}'"
        If g_Licence.HasIntegrationTelephonique Or g_Licence.HasAccessToTAPI Then
            Dim PosteCopy As String = Poste
            Dim EscapedPoste As String = PosteCopy.MySQLEscape
            Dim Table As DataTable = G_DBConnection.GetDataTable(String.Format(VerifyPosteExistQuery, EscapedPoste), False)
            ' A count of 0 means no active station has that number.
            If mEvroren.EvrorenCInt(Table.Rows(0)("NbPoste"), 0) > 0 Then
                Dim MyRow As DataRow = Table.Rows(0)
                Dim isDone As Boolean = False
                ' A free station (FKUser 0) or one already assigned to this employee is taken
                ' without asking.
                If CInt(MyRow.Item("FKUser")) = 0 Or CInt(MyRow.Item("FKUser")) = ID Then
                    m_poste = Poste
                    isDone = True
                ElseIf cMessageBox.Show(String.Format("Poste utilisé par: {0}. Êtes-vous certain de vouloir vous connecter?",
                                               Table.AsEnumerable.ElementAtOrDefault(0).Item("NomEmployer")), MessageBoxButtons.OKCancel, Me.LangueCourrante) = DialogResult.OK Then
                    m_poste = Poste
                    isDone = True
                Else
                    ' A refused station leaves this employee on station "0" and does not touch the
                    ' station's assignment.
                    m_poste = "0"
                End If
                If isDone Then
                    ' The station row is reassigned to this employee, so whoever held it before
                    ' shows up as replaced on the next check.
                    G_DBConnection.ExecuteNonQueryDistant(String.Format("UPDATE B2B2CPoste SET FKEmployer = {0} WHERE NoPoste = '{1}'", ID, EscapedPoste))
                End If
            Else
                MsgBox("Poste Inexistant")
                m_poste = "0"
            End If
        End If
    End Sub

    Public Shared Function Exist(ByVal userName As String, ByVal password As String, ByVal succursalle As Integer) As Boolean
        ' BINARY makes the code and password comparisons case-sensitive. This overload also
        ' requires the employee to belong to the given cabinet.
        Dim result As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE BINARY CodeUtil='" & userName.MySQLEscape & "' AND BINARY Password='" & password.MySQLEscape & "' AND FKCabinet='" & succursalle & "';", False)
        Return result.Rows.Count > 0
    End Function

    Public Shared Function Exist(ByVal userName As String, ByVal password As String) As Boolean
        ' Same check without the cabinet condition; any matching row counts.
        Dim result As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE BINARY CodeUtil='" & userName.MySQLEscape & "' AND BINARY Password='" & password.MySQLEscape & "';", False)
        Return result.Rows.Count > 0
    End Function

    ''' <summary>
    ''' The placeholders are column, value and employee key. This variant quotes the value for text,
    ''' and the next one leaves it unquoted for numbers, booleans and NULL.
    ''' </summary>
    Private Const UpdatePreferenceString As String = "UPDATE EmployesPreference
SET {0} = '{1}'
WHERE FKEmploye = {2};"

    Private Const UpdatePreferenceValue As String = "UPDATE EmployesPreference
SET {0} = {1}
WHERE FKEmploye = {2};"

    Public Sub LoadPreference()
        Const QUERY_SELECT_USER_BY_ID As String = "SELECT * FROM EmployesPreference WHERE FKEmploye = {0}"

        ' With no database connection nothing is loaded and m_Preference stays as it was, possibly
        ' Nothing.
        If Not IsNothing(G_DBConnection) Then
            Dim table As DataTable = G_DBConnection.GetDataTable(String.Format(QUERY_SELECT_USER_BY_ID, ID), False)
            ' Creates a preference row holding only the employee key, leaving the other columns to
            ' their table defaults, then reads it back. The getters then find a row, and missing
            ' values fall back to their defaults.
            If table.Rows.Count = 0 Then
                G_DBConnection.ExecuteNonQueryDistant(String.Format("INSERT INTO EmployesPreference(`FKEmploye`) VALUES ({0});", ID))
                table = G_DBConnection.GetDataTable(String.Format(QUERY_SELECT_USER_BY_ID, ID), False)
            End If

            If Not table.Rows.Count = 0 Then
                ' Only the first row is cached. Every Save* helper updates this DataRow and the
                ' matching database row.
                m_Preference = table.Rows(0)
            End If
        End If
    End Sub

    Public Function GetPrinter(ByVal printing As PrintingDocument) As String
        If m_Preference Is Nothing Then LoadPreference()

        ' Get Default
        Dim strDefaultPrinter As String = String.Empty
        Dim strPrinter As String = String.Empty
        Dim printerSettings = New Printing.PrinterSettings
        ' Finds the Windows default printer by trying each installed name. This is the answer when
        ' no saved printer matches.
        For Each strPrinter In Drawing.Printing.PrinterSettings.InstalledPrinters
            printerSettings.PrinterName = strPrinter
            If printerSettings.IsDefaultPrinter Then
                strDefaultPrinter = strPrinter
                Exit For
            End If
        Next
        Dim SavedPrinter As String = String.Empty

        If Not m_Preference Is Nothing Then

            ' Get Saved
            Select Case printing
                Case PrintingDocument.Facture
                    savedPrinter = m_Preference.Item("ImprimanteFacture").ToString
                Case PrintingDocument.CarteRose
                    savedPrinter = m_Preference.Item("ImprimanteCarteRose").ToString
                Case PrintingDocument.Rapport
                    savedPrinter = m_Preference.Item("ImprimanteRapport").ToString
                Case PrintingDocument.PapierBlanc
                    savedPrinter = m_Preference.Item("ImprimantePapierBlanc").ToString
                Case PrintingDocument.ReleveDeCompte
                    savedPrinter = m_Preference.Item("ImprimanteReleveDeCompte").ToString
                Case PrintingDocument.Etiquette
                    savedPrinter = m_Preference.Item("ImprimanteEtiquette").ToString
            End Select
        End If


        ' Verify Saved Exists
        Dim found As Boolean = False
        If IsDBNull(savedPrinter) Then
            savedPrinter = String.Empty
        ElseIf Not String.IsNullOrEmpty(savedPrinter) Then
            Dim printMatch As String = String.Empty
            Dim printFound As String = String.Empty
            Dim shortPrinterMatch As String = String.Empty
            Dim j As Integer
            ' Checks every installed printer against the saved name in three ways. An exact name
            ' is preferred, then a printer whose name starts with the saved text, then one whose
            ' name contains it. For each kind, the last printer in the list that matches it is the
            ' one kept.
            For j = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                If Drawing.Printing.PrinterSettings.InstalledPrinters(j) = savedPrinter Then
                    found = True
                    printFound = Drawing.Printing.PrinterSettings.InstalledPrinters(j)
                ElseIf Len(savedPrinter) > 0 AndAlso
                    Left(Drawing.Printing.PrinterSettings.InstalledPrinters(j), Len(savedPrinter)) = savedPrinter Then
                    found = True
                    shortPrinterMatch = Drawing.Printing.PrinterSettings.InstalledPrinters(j)
                ElseIf Drawing.Printing.PrinterSettings.InstalledPrinters(j).Contains(savedPrinter) Then
                    found = True
                    printMatch = Drawing.Printing.PrinterSettings.InstalledPrinters(j)
                End If
            Next

            ' Applies the priority order: the prefix match overrides the substring match, and the
            ' exact match overrides both.
            If shortPrinterMatch <> String.Empty Then printMatch = shortPrinterMatch
            If printFound <> String.Empty Then printMatch = printFound
            If Not String.IsNullOrEmpty(printMatch) Then savedPrinter = printMatch
        End If

        ' For example, a saved "Office" with installed "Office (session 2)" gives a prefix match,
        ' and that printer is returned. If nothing matches, found stays False and the default
        ' printer is returned, which is an empty string when no printer is the default.
        If Not String.IsNullOrEmpty(savedPrinter) Then
            If found Then strDefaultPrinter = savedPrinter
        End If
        Return strDefaultPrinter
    End Function

    Public Function GetEtiquetteDossier() As Integer
        ' The -1 default is returned when no label has been chosen yet.
        Return PreferenceInt("EtiquetteDossier", -1)
    End Function

    Public Function GetEtiquetteCourrier() As Integer
        Return PreferenceInt("EtiquetteCourrier", -1)
    End Function

    Public Function GetEtiquetteFicheClient() As Integer
        Return PreferenceInt("EtiquetteFicheClient", -1)
    End Function

    Public Function getPreferenceMenuSansPapier() As Boolean
        Return PreferenceBool("AfficherMenuOuverture")
    End Function

    Public Function getpreferenceDescriptionSansPapier() As Boolean
        Return PreferenceBool("BigDescriptionSansPapier")
    End Function

    Public Function GetPreferenceAutoExpendSouscription() As Boolean
        Return PreferenceBool("AutoExpendSouscription")
    End Function

    Public Function GetPreferenceAutoExpendPersonne() As Boolean
        Return PreferenceBool("AutoExpendPersonne")
    End Function

    Public Function GetPreferenceFicheClientAvecRemarqueClient() As Integer
        Return PreferenceInt("FicheClientAvecRemarqueClient", -1)
    End Function

    Public Function GetPreferenceFacturationAvecTache() As Boolean
        Return PreferenceBool("FacturationAvecTache")
    End Function

    Public Function getPreferenceRafraichirTachePopup() As Boolean
        Return PreferenceBool("RafraichirTache")
    End Function

    Public Function GetPreferenceAutoShowFinancementSurEncaissement() As Boolean
        Return PreferenceBool("AutoShowFinancementSurEncaissement")
    End Function

    Public Function GetPreferenceAutoShowFinancementSurReleveDeCompte() As Boolean
        Return PreferenceBool("AutoShowFinancementSurReleveDeCompte")
    End Function

    Public Function GetSMSChatSetting() As e_smsEnter
        Return PreferenceObject("SMSChatSetting", e_smsEnter.Normal)
    End Function

    Public Sub SavePrinterPreference(ByVal printerName As String, ByVal printing As PrintingDocument)
        ' Doubles each backslash in the printer name before it is saved.
        printerName = printerName.Replace("\", "\\")
        Dim column As String
        Dim UserName As String = System.Environment.UserName
        ' For a name containing "SESSION" in any case, everything after the last closing
        ' parenthesis is dropped. For example, "Printer (from PC1) in session 3" becomes "Printer
        ' (from PC1)". GetPrinter's prefix match can then find the printer even when the session
        ' part changes.
        If printerName.ToUpper.Contains("SESSION") Then
            Dim lastIndexOf = printerName.LastIndexOf(")")
            printerName = printerName.Substring(0, lastIndexOf + 1)
        ElseIf printerName.Contains("Client/" & UserName) Then
            Dim lastindex = printerName.LastIndexOf("Client/" & UserName)
            printerName = printerName.Substring(0, lastindex)
        End If
        ' Each document kind is mapped to the same preference column that GetPrinter reads.
        Select Case printing
            Case PrintingDocument.Facture
                column = "ImprimanteFacture"
            Case PrintingDocument.CarteRose
                column = "ImprimanteCarteRose"
            Case PrintingDocument.Rapport
                column = "ImprimanteRapport"
            Case PrintingDocument.PapierBlanc
                column = "ImprimantePapierBlanc"
            Case PrintingDocument.ReleveDeCompte
                column = "ImprimanteReleveDeCompte"
            Case PrintingDocument.Etiquette
                column = "ImprimanteEtiquette"
        End Select
        SavePreferenceString(column, printerName)
    End Sub

    Public Function GetTachePreferedFilter(ByVal type As ActivityType) As Integer
        ' Type and SousType have defaults of -1 and 2. Any other ActivityType leaves the Select
        ' with no Return, so the function gives Integer's default of 0.
        Select Case type
            Case ActivityType.Type
                Return PreferenceInt("TacheTypeFilter", -1)
            Case ActivityType.SousType
                Return PreferenceInt("TacheSousTypeFilter", 2)
        End Select
    End Function

    Public Function GetTacheAutoType() As String
        Return PreferenceString("TacheAutoType", "")
    End Function


    Public Function GetApplyFilterOnList() As Boolean
        Return PreferenceBool("FilterTacheList")
    End Function

    Public Function GetTachePrefered(ByVal type As ActivityType) As Integer
        ' The defaults differ from the filter getter's (2 and 26). Any other ActivityType gives 0.
        Select Case type
            Case ActivityType.Type
                Return PreferenceInt("TacheType", 2)
            Case ActivityType.SousType
                Return PreferenceInt("TacheSousType", 26)
        End Select
    End Function

    Public Sub SaveTacheAutoType(ByVal NewType As String)
        SavePreferenceString("TacheAutoType", NewType)
    End Sub

    Public Sub SaveTypePreference(ByVal type As ActivityType, ByVal prefered As Integer)
        Dim column As String
        ' Uses the same column names that GetTachePrefered reads, so the saved value comes back
        ' from it.
        Select Case type
            Case ActivityType.Type
                column = "TacheType"
            Case ActivityType.SousType
                column = "TacheSousType"
        End Select
        SavePreferenceInt(column, prefered)
    End Sub

    Public Sub SaveTypePreferenceFilter(ByVal type As ActivityType, ByVal prefered As Integer)
        Dim column As String
        ' Uses the filter columns read by GetTachePreferedFilter.
        Select Case type
            Case ActivityType.Type
                column = "TacheTypeFilter"
            Case ActivityType.SousType
                column = "TacheSousTypeFilter"
        End Select
        SavePreferenceInt(column, prefered)
    End Sub

    Public Function GetSelectedDisplay() As Integer
        Return PreferenceInt("FicheClientDisplay", -1)
    End Function

    Public Function GetSelectedDisplayRecherche() As Integer
        Return PreferenceInt("RechercheDisplay", -1)
    End Function

    Public Sub SaveSelectedDisplay(ByVal value As Integer)
        SavePreferenceInt("FicheClientDisplay", value)
    End Sub

    Public Sub SaveSMSChatSetting(ByVal value As e_smsEnter)
        ' Stores the enum's numeric value. GetSMSChatSetting reads it back through Enum.Parse,
        ' which accepts numeric strings.
        SavePreferenceInt("SMSChatSetting", value)
    End Sub

    Public Sub SaveSelectedDisplayRecherche(ByVal value As Integer)
        SavePreferenceInt("RechercheDisplay", value)
    End Sub

    Public Function GetPreferenceAfficherTacheCompleted() As Boolean
        Return PreferenceBool("AfficherTacheCompleted")
    End Function

    Public Sub SavePreferenceAfficherTacheCompleted(ByVal afficherTacheCompleted As Boolean)
        SavePreferenceBool("AfficherTacheCompleted", afficherTacheCompleted)
    End Sub

    Public Sub SavePreferencePathSignatureEmail(ByVal PathEmail As String)
        SavePreferenceString("PathSignatureEmail", PathEmail)
    End Sub

    Public Sub SavePreferenceTacheFC(ByVal TacheFC As String)
        SavePreferenceString("TacheOrderFC", TacheFC)
    End Sub

    Public Function GetPreference(ByVal NomCol As String) As Boolean
        ' Reads any preference column by name as a Boolean. An unknown column gives False.
        Return PreferenceBool(NomCol)
    End Function
    Public Function GetPreferenceInteger(ByVal NomCol As String) As Integer
        ' A missing or empty column gives 0 here, where PreferenceInt's own default is -1.
        Return PreferenceInt(NomCol, 0)
    End Function

    Public Function GetPreferenceText(ByVal NomCol As String) As String
        Return PreferenceString(NomCol)
    End Function

    Public Function GetPreferenceAfficherTacheLog() As Boolean
        Return PreferenceBool("AfficherTacheLog")
    End Function

    Public Function GetPreferenceIgnoreAddNumberToFC() As Boolean
        Return PreferenceBool("IgnoreMissingNumberSearch")
    End Function

    Public Function GetPreferenceHideAppelIntern() As Boolean
        Return PreferenceBool("HideAppelInterne")
    End Function

    Public Function GetPreferenceLignePoliceFont() As String
        Return PreferenceString("FontLignePolice", "")
    End Function

    Public Function GetSearchShowCancelPolicies() As Boolean
        Return PreferenceBool("SearchShowCancelPolicies")
    End Function

    Public Function GetSearchCheckStatus() As List(Of Integer)
        Return PreferenceObject("SearchCheckedStatus", New List(Of Integer))
    End Function

    Public Sub SavePrefereceAppendTacheNote(ByVal AppendTacheNote As Boolean)
        SavePreferenceBool("AppendTacheNote", AppendTacheNote)
    End Sub

    Public Sub SavePrefereceAfficherTacheLog(ByVal afficherTacheLog As Boolean)
        SavePreferenceBool("AfficherTacheLog", afficherTacheLog)
    End Sub

    Public Sub SavePreferenceIgnoreAddNumberToFC(ByVal NoSearch As Boolean)
        SavePreferenceBool("IgnoreMissingNumberSearch", NoSearch)
    End Sub

    Public Sub SavePreferenceHideAppelIntern(ByVal cacherAppelIn As Boolean)
        SavePreferenceBool("HideAppelInterne", cacherAppelIn)
    End Sub

    Public Sub SaveAffichageDatePreferece(ByVal format As EvrorenDateFormat)
        ' Stores the member name, which FormatEditDate parses back through PreferenceDate. The
        ' default is JJ_MMM_AAAA when nothing is stored.
        SavePreferenceString("FormatEditDate", format.ToString)
    End Sub

    Public Sub SaveSelectionEtiquetteCourrier(ByVal value As Integer)
        SavePreferenceInt("EtiquetteCourrier", value)
    End Sub

    Public Sub SaveSelectionEtiquetteDossier(ByVal value As Integer)
        SavePreferenceInt("EtiquetteDossier", value)
    End Sub

    Public Sub SaveSelectionEtiquetteFicheClient(ByVal value As Integer)
        SavePreferenceInt("EtiquetteFicheClient", value)
    End Sub

    Public Sub SaveSelectionImpressionRecu(ByVal Reponse As Boolean)
        SavePreferenceBool("ImpressionRecu", Reponse)
    End Sub

    Public Sub SavePreferenceAutoShowFinancementSurEncaissement(ByVal reponse As Boolean)
        SavePreferenceBool("AutoShowFinancementSurEncaissement", reponse)
    End Sub

    Public Sub SavePreferenceAutoShowFinancementSurReleveDeCompte(ByVal reponse As Boolean)
        SavePreferenceBool("AutoShowFinancementSurReleveDeCompte", reponse)
    End Sub

    Public Function GetImpressionRecuChoix() As Boolean
        Return PreferenceBool("ImpressionRecu")
    End Function

    Public Function GetPreferenceOuvertureFicheClient() As PreferenceOuvertureFicheClient
        Return PreferenceOpenFC("PreferenceOuvertureFicheClient")
    End Function

    Public Function GetPreferenceRenommerDocumentFusion() As Boolean
        Return PreferenceBool("CummunicationChangeNameOnSave")
    End Function

    Public Function GetPreferenceRenommerDocumentRecu() As Boolean
        Return PreferenceBool("RecuChangeNameOnSave")
    End Function

    Public Function GetChoixSauvegardeRecu() As e_HasPopup
        Return PreferenceObject("SauvegardeRecu", e_HasPopup.Ask)
    End Function

    Public Function GetChoixSauvegardeFusion() As e_HasPopup
        Return PreferenceObject("sauvegardefusion", e_HasPopup.Ask)
    End Function

    Public Function GetChoixCarteRose() As e_HasPopup
        Return PreferenceObject("DiffereCarteRose", e_HasPopup.Ask)
    End Function

    Public Sub SavePreferenceText(ByVal NomCol As String, ByVal ValeurText As String)
        SavePreferenceString(NomCol, ValeurText)
    End Sub

    Public Sub SavePreferenceOuvertureFicheClient(ByVal prefered As PreferenceOuvertureFicheClient)
        ' The name stored here is what GetPreferenceOuvertureFicheClient parses back, with
        ' FicheClientEtTache as the default.
        SavePreferenceString("PreferenceOuvertureFicheClient", prefered.ToString)
    End Sub

    Public Sub SavePreferenceRenommerDocumentFusion(ByVal RenommerDoc As Boolean)
        SavePreferenceBool("CummunicationChangeNameOnSave", RenommerDoc)
    End Sub

    Public Sub SaveChoixSauvegardeRecu(ByVal prefered As e_HasPopup)
        ' Stores the member name. GetChoixSauvegardeRecu parses it back and defaults to Ask when
        ' the cell is empty.
        SavePreferenceString("SauvegardeRecu", prefered.ToString)
    End Sub

    Public Sub SavePreferenceRenommerRecu(ByVal RenommerDoc As Boolean)
        SavePreferenceBool("RecuChangeNameOnSave", RenommerDoc)
    End Sub

    Public Sub SaveChoixSauvegardeFusion(ByVal prefered As e_HasPopup)
        SavePreferenceString("SauvegardeFusion", prefered.ToString)
    End Sub

    Public Sub SaveTAFPath(ByVal Path As String)
        SavePreferenceString("TAFPath", Path)
    End Sub

    Public Sub SaveChoixCarteRose(ByVal prefered As e_HasPopup)
        SavePreferenceString("DiffereCarteRose", prefered.ToString)
    End Sub

    Public Sub SavePrefereceAutoExpendSouscription(ByVal autoExpendSouscription As Boolean)
        SavePreferenceBool("AutoExpendSouscription", autoExpendSouscription)
    End Sub

    Public Sub SavePrefereceAutoExpendPersonne(ByVal autoExpendPersonne As Boolean)
        SavePreferenceBool("AutoExpendPersonne", autoExpendPersonne)
    End Sub

    Public Sub SavePrefereceFicheClientAvecRemarqueClient(ByVal RemarqueClient As Integer)
        SavePreferenceInt("FicheClientAvecRemarqueClient", RemarqueClient)
    End Sub

    Public Sub SavePrefereceFacturationAvecTache(ByVal FacturationAvecTache As Boolean)
        SavePreferenceBool("FacturationAvecTache", FacturationAvecTache)
    End Sub

    Public Sub SavePreferenceCarteRose(ByVal CarteRoseDeltaY As Double)
        ' The fixed format pads the value. For example, 1.5 is stored as "000000001.50", and
        ' GetCarteRoseDeltaY's CDbl reads it back as 1.5 using the same culture.
        SavePreferenceString("CarteRoseDeltaY", CarteRoseDeltaY.ToString("000000000.00"))
    End Sub

    Public Function GetCacherOperationRenverse() As Boolean
        Return PreferenceBool("CacherOperationRenverse")
    End Function

    Public Sub SaveCacherOperationRenverse(ByVal cacherOperationRenverse As Boolean)
        SavePreferenceBool("CacherOperationRenverse", cacherOperationRenverse)
    End Sub

    Public Sub SavePreferenceLignePoliceFont(ByVal fontString As String)
        SavePreferenceString("FontLignePolice", fontString)
    End Sub

    ''' <summary>
    ''' Holds the colour handed to the property setter until SaveBackFormColor writes it to
    ''' preferences.
    ''' </summary>
    Private m_GetBackFormColor As Color = Color.FromArgb(0, 0, 0, 0)

    Public Property GetBackFormColor() As Color
        Get
            ' The getter reads the preference row, with the opaque colour 255,247,238,212 as
            ' default, and never returns m_GetBackFormColor.
            Dim MyPreference As Object = PreferenceObject("GetBackFormColor", Color.FromArgb(255, 247, 238, 212))
            If MyPreference Is Nothing Then Return Nothing
            Return MyPreference
        End Get
        Set(ByVal value As Color)
            ' Setting only changes the field. Nothing is stored until SaveBackFormColor runs.
            m_GetBackFormColor = value
        End Set
    End Property

    Public Sub SaveBackFormColor()
        ' Stores the colour as "A,R,G,B" text. For example, Color.FromArgb(255, 10, 20, 30) is
        ' stored as "255,10,20,30".
        SavePreferenceString("GetBackFormColor", m_GetBackFormColor.A.ToString & "," & m_GetBackFormColor.R.ToString & "," & m_GetBackFormColor.G.ToString & "," & m_GetBackFormColor.B.ToString)
    End Sub

    Public Function GetMonoFicheClient() As Boolean
        Return PreferenceBool("MonoFicheClient")
    End Function

    Public Sub SavePrefereceMonoFicheClient(ByVal MonoFicheClient As Boolean)
        SavePreferenceBool("MonoFicheClient", MonoFicheClient)
    End Sub

    Public Function GetGrossirVELVOVO() As Boolean
        Return PreferenceBool("GrossirVELVOVO")
    End Function

    Public Sub SavePrefereceGrossirVELVOVO(ByVal GrossirVELVOVO As Boolean)
        SavePreferenceBool("GrossirVELVOVO", GrossirVELVOVO)
    End Sub

    Public Sub SavePreferenceMenuSansPapier(ByRef AfficherMenu As Boolean)
        SavePreferenceBool("AfficherMenuOuverture", AfficherMenu)
    End Sub

    Public Sub SavePreferenceDescriptionSansPapier(ByRef GrosDescription As Boolean)
        SavePreferenceBool("BigDescriptionSansPapier", GrosDescription)
    End Sub

    Public Function GetChoixOuvrirCQSuNouveauClientEtQuotation() As e_HasPopup
        Return PreferenceObject("PartirCQSurNouveauClientEtQuotation", e_HasPopup.Ask)
    End Function

    Public Sub SaveChoixOuvrirCQSuNouveauClientEtQuotation(ByVal prefered As e_HasPopup)
        SavePreferenceString("PartirCQSurNouveauClientEtQuotation", prefered.ToString)
    End Sub

    Public Function GetPDFMarge() As Marge
        Return PreferenceObject("", New Marge)
    End Function

    Public Sub SaveLineNumberShowed(ByVal ShowLineNumber As Boolean)
        ' Updates the in-memory flag as well, because SaveEmployerBool writes only to the database
        ' and ShowLineNumber reads this field.
        ShowHeaderRow = ShowLineNumber
        SaveEmployerBool("LineNumberInPDF", ShowLineNumber)
    End Sub

    Public Sub SavePDFMarge(ByVal marge As Marge)
        ' Only the margins that have a value are saved, so a side left Nothing keeps its previous
        ' value in the database.
        If marge.Haut.HasValue Then SavePreferenceInt("PdfMargeHaut", mEvroren.EvrorenCInt(marge.Haut.Value, 0))
        If marge.Bas.HasValue Then SavePreferenceInt("PdfMargeBas", mEvroren.EvrorenCInt(marge.Bas.Value, 0))
        If marge.Droite.HasValue Then SavePreferenceInt("PdfMargeDroite", mEvroren.EvrorenCInt(marge.Droite.Value, 0))
        If marge.Gauche.HasValue Then SavePreferenceInt("PdfMargeGauche", mEvroren.EvrorenCInt(marge.Gauche.Value, 0))
    End Sub

    Public Function GetPreferenceAppendTache() As Boolean
        Return PreferenceBool("AppendTacheNote")
    End Function

    Public Function GetPreferenceAfficheTacheAuDemarrage() As Boolean
        Return PreferenceBool("AfficheTacheDemarrage")
    End Function

    Public Function GetFilterTachePreference() As Boolean
        Return PreferenceBool("FilterTacheList")
    End Function


    Public Function GetPreferenceAfficheChatAuDemarrage() As Boolean
        Return PreferenceBool("AfficheChatDemarrage")
    End Function

    Public Sub SavePreferenceAfficheTacheAuDemarrage(ByVal afficheTacheDemerrage As Boolean)
        SavePreferenceBool("AfficheTacheDemarrage", afficheTacheDemerrage)
    End Sub

    Public Sub SaveFilterTachePreference(ByVal FilterTask As Boolean)
        SavePreferenceBool("FilterTacheList", FilterTask)
    End Sub

    Public Sub SavePreferenceAfficheChatAuDemarrage(ByVal afficheChatDemerrage As Boolean)
        SavePreferenceBool("AfficheChatDemarrage", afficheChatDemerrage)
    End Sub

    Public Sub SavePreferenceAfficherLaCouleurDeTacheDansTelecommande(ByVal afficherLaCouleurDeTacheDansTelecommande As Boolean)
        SavePreferenceBool("AfficherLaCouleurDeTacheDansTelecommande", afficherLaCouleurDeTacheDansTelecommande)
    End Sub

    Public Function GetPreferenceAfficherLaCouleurDeTacheDansTelecommande() As Boolean
        Return PreferenceBool("AfficherLaCouleurDeTacheDansTelecommande")
    End Function

    Public Function GetPreferenceNewVehiculeMarque() As String
        ' "Inconnue" is returned when no make has been saved or after
        ' ResetPreferenceNewVehiculeMarque.
        Return PreferenceString("NewVehiculeMarque", "Inconnue")
    End Function

    Public Sub SavePreferenceNewVehiculeMarque(ByVal newVehiculeMarque As String)
        SavePreferenceString("NewVehiculeMarque", newVehiculeMarque)
    End Sub

    Public Function GetPreferenceNewVehiculeAnnee() As Integer
        ' The default is evaluated on each call, so an unset or reset year follows the current
        ' year.
        Return PreferenceInt("NewVehiculeAnnee", Now.Year)
    End Function

    Public Sub SavePreferenceNewVehiculeAnnee(ByVal newVehiculeAnnee As Integer)
        SavePreferenceInt("NewVehiculeAnnee", newVehiculeAnnee)
    End Sub

    Public Sub ResetPreferenceNewVehiculeMarque()
        UpdatePreferenceNull("NewVehiculeMarque")
    End Sub

    Public Sub ResetPreferenceNewVehiculeAnnee()
        UpdatePreferenceNull("NewVehiculeAnnee")
    End Sub

    Public Sub SaveSearchShowCancelPolicies(ByVal showCanceledPolicies As Boolean)
        SavePreferenceBool("SearchShowCancelPolicies", showCanceledPolicies)
    End Sub

    Private _RafraichirTache As Boolean

    ''' <summary>
    ''' The property is in memory only and starts False in the constructor. The stored preference is
    ''' written by SaveRafraichirTache and read by getPreferenceRafraichirTachePopup, not by this
    ''' property.
    ''' </summary>
    Public Property RafraichirTache() As Boolean
        Get
            Return _RafraichirTache
        End Get
        Set(ByVal value As Boolean)
            _RafraichirTache = value
        End Set
    End Property

    Public Sub SaveRafraichirTache(ByVal RefreshTache As Boolean)
        SavePreferenceBool("RafraichirTache", RefreshTache)
    End Sub

    Public Sub SaveSearchCheckStatus(ByVal checkedItem As List(Of Integer))
        ' For example, {1, 4} is stored as "1,4".
        SavePreferenceString("SearchCheckedStatus", String.Join(",", checkedItem))
    End Sub

    ''' <summary>
    ''' Lists up to 40 client files opened by this employee. All favourites come first, then
    ''' non-favourites opened in the last month, each group ordered by most recent opening. The
    ''' LIMIT applies to the combined UNION result. Favourites get a non-'0' ForeColor and a leading
    ''' "*" in the label, for example "*123 - First Last (time)". The outer joins attach client
    ''' names and drop files whose client row is missing.
    ''' </summary>
    Private Const SelectNewFicheClientOpenLogQuery As String = "SELECT  CONCAT(IF(ForeColor = '0', '','*'), CAST(A.FKFIcheClientID AS CHAR), ' - ', TRIM(CONCAT(IFNULL(Clients.Prenom, ''),
' ', IFNULL(Clients.Nom, ''), ' (',LastOpen,')'))) AS ClientFullName, A.`FKEmployerID`, A.`FKFicheClientID`, ForeColor, Commentaire
FROM
(SELECT CAST(MAX(`Date`) AS DATETIME) AS LastOpen,
FO.FKEmployerID,
FO.FKFicheClientID,
1 AS isFavori,
'255,0,100,0' AS ForeColor,
IFNULL(EF.Commentaire,'') AS Commentaire
FROM FicheClientOpenLog AS FO
JOIN EmployerFicheClientFavoris AS EF
  ON FO.`FKEmployerID` = EF.`FKEmployerID`
  AND FO.`FKFicheClientID` = EF.`FKFicheClientID`
WHERE FO.FKEmployerID = {0}
GROUP BY FO.FKFicheClientID
UNION ALL
SELECT CAST(MAX(`Date`) AS DATETIME) AS LastOpen,
FO.FKEmployerID,
FO.FKFicheClientID,
0 AS isFavori,
'0' AS ForeColor,
IFNULL(EF.Commentaire,'') AS Commentaire
FROM FicheClientOpenLog AS FO
LEFT JOIN EmployerFicheClientFavoris AS EF
  ON FO.`FKEmployerID` = EF.`FKEmployerID`
  AND FO.`FKFicheClientID` = EF.`FKFicheClientID`
WHERE FO.FKEmployerID = {0}
  AND EF.`PKEmployerFicheClientFavoris` IS NULL
  AND FO.`Date` >= (NOW() - INTERVAL 1 MONTH)
GROUP BY FO.FKFicheClientID
ORDER BY isFavori DESC, LastOpen DESC
LIMIT 40) AS A
JOIN FicheClient
  ON FicheClient.PKFicheClient = A.FKFicheClientID
JOIN Clients
  ON Clients.PKClient = FicheClient.FKClient
WHERE A.FKEmployerID = {0}
ORDER BY isFavori DESC, LastOpen DESC"

    Public Function GetFicheClientOpenLog() As DataTable
        ' ID fills every {0} in the query, so only this employee's history and favourites are
        ' returned.
        Return G_DBConnection.GetDataTable(String.Format(SelectNewFicheClientOpenLogQuery, ID.ToString), False)
    End Function

    Public Sub InsertFicheClientOpenLog(ByVal PkFicheClient As Integer)
        LogFicheClient(PkFicheClient)
    End Sub

    Public Function IsShortCutFicheClientVisible(ByVal btnName As String) As Boolean
        ' The column name is built from a fixed prefix and the button name. For example, "Btn1"
        ' reads "ShortCutFicheClientDisplayBtn1", and a button with no such column is hidden
        ' (False).
        Return PreferenceBool("ShortCutFicheClientDisplay" & btnName)
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies field references, so the clone shares m_Data, m_Preference, the
        ' rights tables and the ID lists with the original. Changes made through one object are
        ' seen by the other.
        Return MemberwiseClone()
    End Function

    Public Shared Function ValidatePassword(ByVal password As String) As Boolean
        ' The lookaheads require at least six characters, one digit, one ASCII letter, and one
        ' character from the bracketed symbol set. For example, "abc12!" matches, but "abcdef" (no
        ' digit) and "ab1!" (too short) do not.
        Dim pattern As String = ".*(?=.{6,})(?=.*\d)(?=.*[a-zA-Z])(?=.*[\[\]!""#$%&'()*+,./:;<=>?\\@^_`{|}~-±]).*"
        Return System.Text.RegularExpressions.Regex.IsMatch(password, pattern)
    End Function

    Public Sub ChangePassword(ByVal passowrd As String)
        UpdatePWD(passowrd)
    End Sub

    Public Shared Function GeneratePassword() As String

        ' generate the letters
        Dim myToReturn As String = String.Empty

        Using myRo As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
            Dim i As Integer = 0
            ' Runs five times. Each pass adds one character with a code from 65 to 122, which
            ' covers A–Z, a–z and the six symbols between them, and then one digit from the
            ' current tick count. The result is always ten characters.
            Do
                myToReturn &= ChrW(NextSecureRandom(myRo, 65, 123))
                Dim ticks As String = DateTime.Now.Ticks.ToString
                ' The index runs from 0 to Length-2, because NextSecureRandom excludes its upper
                ' bound, so the last tick digit is never picked.
                myToReturn &= ticks.ToCharArray()(NextSecureRandom(myRo, 0, ticks.Length - 1)).ToString
                i += 1
            Loop Until i = 5
        End Using

        ' return the newly created pwd
        Return myToReturn

    End Function

    Private Shared Function NextSecureRandom(ByVal rng As System.Security.Cryptography.RandomNumberGenerator, ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Dim buffer(3) As Byte
        rng.GetBytes(buffer)
        ' Turns four random bytes into an unsigned value and reduces it modulo (max - min). The
        ' result lies in [minValue, maxValue - 1]; for example, (65, 123) gives 65 to 122. Equal
        ' bounds would divide by zero.
        Return minValue + CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(maxValue - minValue))
    End Function

    Public Sub LoadEmploye(ByVal userID As Integer)
        Dim Table As DataTable = G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE PKEmployer = " & userID.ToString, False)
        ' An unknown ID leaves the object unchanged instead of clearing it.
        If Table.Rows.Count > 0 Then
            LoadEmploye(Table.Rows(0))
        End If
    End Sub

    Public Function IsInFicheClientFavorites(ByVal ficheClientID As Integer) As Boolean
        Dim req As String = "SELECT COUNT(*) FROM EmployerFicheClientFavoris WHERE FKEmployerID = " & ID & " AND FKFicheClientID =" & ficheClientID
        ' Any count of one or more counts as a favourite, so duplicate favourite rows still give
        ' True.
        Return mEvroren.EvrorenCInt(G_DBConnection.GetDataScalar(req).ToString, 0) >= 1
    End Function

    Public Sub AddToFicheClientFavorites(ByVal ficheClientID As Integer, ByRef connexion As cConnectDatabase)
        Dim values As New Dictionary(Of String, String) From {
            {"FKEmployerID", ID.ToString},
            {"FKFicheClientID", ficheClientID.ToString}
         }

        ' InputBox returns an empty string on Cancel or empty input, and the favourite is then
        ' added without a comment. Longer input is cut to its first 50 characters.
        Dim input As String = InputBox("Ajout d'un commentaire (50 caractères maximum)", "Commentaire").ToString
        If input <> String.Empty Then values.Add("Commentaire", Left(input.ToString, 50))

        G_DBConnection.Insert("EmployerFicheClientFavoris", values)
    End Sub

    Public Sub DeleteFicheClientFavorites(ByVal ficheClientID As Integer)
        ' Removes every favourite row for this employee and file, so duplicates are removed as
        ' well.
        G_DBConnection.ExecuteNonQueryDistant("DELETE FROM EmployerFicheClientFavoris WHERE FKEmployerID = " & ID & " AND FKFicheClientID =" & ficheClientID)
    End Sub

    Private m_TachePopup As Boolean? = Nothing
    Public ReadOnly Property TachePopup() As Boolean
        Get
            ' The value is read from the database once per instance and then cached. Later changes
            ' to the column are not seen until a new cEmployee is built.
            If Not m_TachePopup.HasValue Then
                m_TachePopup = G_DBConnection.GetDataScalar("SELECT PopupTacheTel FROM Employers WHERE PKEmployer = " & ID & ";", True)
            End If
            ' When no value was obtained, the popup is treated as enabled (True).
            Return m_TachePopup.GetValueOrDefault(True)
        End Get
    End Property

    Public ReadOnly Property GetCarteRoseDeltaY() As Double
        Get
            ' 0.0 is used when no offset has been saved.
            Return PreferenceDbl("CarteRoseDeltaY")
        End Get
    End Property

    Public Function LaSignature() As Byte()
        Dim dt As DataTable = G_DBConnection.GetDataTable("SELECT EmployerSignatureID, Name
FROM EmployerSignature
WHERE EmployerID = " & ID.ToString, False)

        Dim SignatureId As Integer
        Dim signature As Byte() = Nothing
        ' Only the first signature row of the employee is used. The file is rebuilt from its
        ' chunks.
        If dt.Rows.Count > 0 Then
            SignatureId = Integer.Parse(dt.Rows.Item(0)("EmployerSignatureID").ToString)

            ' Chunks are ordered by their ID, which follows the insertion order used by
            ' SaveSignature, so concatenating them restores the original bytes.
            Dim chunkData As DataTable = G_DBConnection.GetDataTable("SELECT *
FROM  EmployerSignatureChunk
WHERE EmployerSignatureID = " & SignatureId & "
ORDER BY EmployerSignatureChunkID ", False)

            ' A signature row with no chunks gives an empty array, not Nothing. Nothing means the
            ' employee has no signature at all.
            signature = New Byte() {}
            For Each chunk As DataRow In chunkData.Rows
                signature = signature.Concat(CType(chunk.Item("FileData"), Byte())).ToArray
            Next
            Return signature
        End If
        Return Nothing
    End Function

    Public Shared Function GetCurrentConnectedUsers() As cEvrorenDataTable
        ' Returns one row per employee flagged as logged in, with their latest login time as
        ' formatted text and a comma-separated list of the distinct client files they currently
        ' hold open.
        Dim result As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT PKEmployer, CONCAT(Prenom, ' ', Nom) AS NomComplet,
DATE_FORMAT(MAX(EL.LogOuverture), '%Y-%m-%d %h:%i') AS LogOuverture,
GROUP_CONCAT(DISTINCT PKFicheClient) AS ListeFicheClient
FROM Employers AS E
LEFT JOIN EmployerLog AS EL
  ON EL.FKEmploye = E.PKEmployer
LEFT JOIN FicheClient AS FC
  ON FC.FKEmployerOuvertPar = E.PKEmployer
WHERE E.`CurrentlyLoggedIn` = '1'
GROUP BY PKEmployer;", False)
        ' The fixed table name lets callers recognise this table by NomDataTableConnectedUser.
        result.TableName = NomDataTableConnectedUser
        Return result
    End Function

    Public Const NomDataTableConnectedUser As String = "ListeEmployerConnecte"


    Public Function DoesHeHasThisRights(ByVal champ As String) As Boolean
        ' Unlike the user and admin checks, which use the cached rights tables, this reads a
        ' column of the Employers table fresh on each call.
        Return EmployerRightBool(champ)
    End Function

    Public Function GetSignature() As String
        Dim signature As String = String.Empty
        Dim bytes() = Me.LaSignature
        If bytes IsNot Nothing Then
            ' Gives "" when the employee has no signature. An existing signature with no chunks
            ' encodes to "" as well.
            signature = Convert.ToBase64String(bytes, Base64FormattingOptions.None)
        End If
        Return signature
    End Function

    Public Function GetSignaturePath() As String
        Dim path As String = String.Empty
        Dim bytes() = Me.LaSignature
        If bytes IsNot Nothing Then
            ' Asks for a file name not yet in use in the temporary folder, because
            ' FileMode.CreateNew below throws if the file already exists.
            path = GetFileNameUnsed("signature", g_FolderIntermediaireTemp, ".png", False)

            ' Write the file
            Using fileStream As New System.IO.FileStream(path, System.IO.FileMode.CreateNew)
                fileStream.Write(bytes, 0, bytes.Length)
                fileStream.Flush()
                fileStream.Close()
            End Using
        End If
        ' An empty string tells the caller that no file was written.
        Return path
    End Function

    Public Shared Function SaveSignature(ByVal pathToFile As String, ByRef userID As Integer) As Integer
        Dim ImportedDocumentID As Integer = 0
        ' Reads raw bytes through the reader's underlying stream; the reader's text decoding is
        ' not used.
        Using oFileStream = New System.IO.StreamReader(pathToFile).BaseStream
            Const maxSize As Integer = 1024 * 1024
            Dim TotalRead As Integer = 0
            Dim Read As Integer = 0

            Using command As New MySql.Data.MySqlClient.MySqlCommand

                ' Runs on its own MySQL connection instead of G_DBConnection, so that
                ' LAST_INSERT_ID below returns the ID generated on this same connection.
                Using Connection As New MySql.Data.MySqlClient.MySqlConnection(G_DBConnection.GetCOnnString)
                    Connection.Open()
                    command.Connection = Connection
                    If command.Connection.State <> ConnectionState.Open Then
                        command.Connection.Open()
                    End If

                    Dim FileLength As Integer = CInt(oFileStream.Length)
                    Dim fileSize As Long = CInt(oFileStream.Length)
                    Dim cbytesInsert As Integer
                    Dim RowNumber As Integer = 0
                    Dim ByteArray() As Byte
                    Dim MaxTotal As Integer = CInt(Math.Ceiling(FileLength / maxSize)) + 1
                    Dim FileLoadingDate As Date = DateTime.Now
                    Dim myTable As String = "EmployerSignature"
                    Try
                        command.Parameters.Clear()
                        command.CommandText = "Select EmployerSignatureID from " & myTable & " where EmployerID = " & userID.ToString
                        Dim myReader As MySql.Data.MySqlClient.MySqlDataReader = command.ExecuteReader
                        Dim SignatureIds As New List(Of Integer)
                        If myReader.HasRows Then
                            While myReader.Read
                                SignatureIds.Add(Integer.Parse(myReader("EmployerSignatureID").ToString))
                            End While
                        End If
                        myReader.Close()
                        ' The empty-file check comes after the existing IDs are read but before
                        ' anything is deleted, so an empty file leaves the current signature in
                        ' place.
                        If FileLength = 0 Then Throw New InvalidFileException("The provided file is empty", pathToFile)

                        ' Any previous signature rows of this employee and their chunks are
                        ' deleted first, leaving at most the one being inserted.
                        For Each SignatureID As Integer In SignatureIds
                            command.Parameters.Clear()
                            command.CommandText = "DELETE FROM " & myTable & " WHERE EmployerSignatureID = @EmployerSignatureID"
                            command.Parameters.AddWithValue("@EmployerSignatureID", SignatureID)
                            command.ExecuteNonQuery()

                            command.Parameters.Clear()
                            command.CommandText = "DELETE FROM " & myTable & "Chunk WHERE EmployerSignatureID = @EmployerSignatureID"
                            command.Parameters.AddWithValue("@EmployerSignatureID", SignatureID)
                            command.ExecuteNonQuery()
                        Next
                        ' Only the last segment of the path, split on either slash, is stored as
                        ' the signature's name.
                        Dim TabName = pathToFile.Split(New String() {"/", "\"}, StringSplitOptions.None)
                        Dim FileName As String = TabName(TabName.Count - 1)

                        command.Parameters.Clear()
                        command.CommandText = "INSERT INTO " & myTable & " (EmployerID, Name, UpdateDate) VALUES (" & userID.ToString & ", @Name, '" & DateTime.Now.ToMysqlDateString() & "')"
                        command.Parameters.AddWithValue("@Name", FileName)
                        command.ExecuteNonQuery()

                        command.Parameters.Clear()
                        command.CommandText = "SELECT LAST_INSERT_ID()"
                        ' This ID links every chunk inserted below to the new signature row, and
                        ' it is the value returned.
                        ImportedDocumentID = CInt(command.ExecuteScalar())

                        ' Sends the file in 1 MiB chunks. For example, a 2.5 MiB file becomes
                        ' chunks of 1 MiB, 1 MiB and 0.5 MiB. Each chunk row stores the whole
                        ' file's length as FileSize.
                        Do While FileLength > 0
                            ' Seeks to the start of the current chunk before each read, based on
                            ' how many chunks have already been sent.
                            oFileStream.Position = RowNumber * maxSize

                            If FileLength > maxSize Then
                                ReDim ByteArray(0 To maxSize - 1)
                                cbytesInsert = oFileStream.Read(ByteArray, 0, maxSize)
                            Else
                                ReDim ByteArray(0 To FileLength - 1)
                                cbytesInsert = oFileStream.Read(ByteArray, 0, FileLength)
                            End If

                            ' Stops if the stream returns no more bytes, so the loop cannot spin
                            ' when the file is shorter than its reported length.
                            If cbytesInsert = 0 Then Exit Do
                            TotalRead += cbytesInsert
                            FileLength -= cbytesInsert
                            command.Parameters.Clear()
                            command.CommandText = "Insert Into EmployerSignatureChunk (EmployerSignatureID,FileSize,FileData) Values (@EmployerSignatureID,@FileSize,@FileData)"
                            command.Parameters.AddWithValue("@EmployerSignatureID", ImportedDocumentID)
                            command.Parameters.AddWithValue("@FileSize", fileSize)
                            command.Parameters.AddWithValue("@FileData", ByteArray)
                            command.ExecuteNonQuery()
                            ' Waits one second after each chunk insert, so a large file takes at
                            ' least one second per MiB to save.
                            System.Threading.Thread.Sleep(1000)
                            RowNumber += 1
                        Loop

                        command.Parameters.Clear()
                    Catch ex As Exception

                        Throw ex
                    End Try
                    If command.Connection.State = ConnectionState.Open Then command.Connection.Close()
                    Return ImportedDocumentID
                End Using
            End Using
        End Using
    End Function


    Public Function SaveSignature(ByRef connexion As cConnectDatabase, ByVal pathToFile As String) As Integer
        ' Stores the file for this employee's ID. The connection argument is not used by this
        ' overload.
        Return SaveSignature(pathToFile, Me.ID)
    End Function


    Public Event MesDroitsOnChanger()

    Public Sub ForcerLeReloadDesDroit()
        ' Raising the event is all this method does. Any reload of rights is left to the handlers
        ' attached to MesDroitsOnChanger.
        RaiseEvent MesDroitsOnChanger()
    End Sub

    ''' <summary>
    ''' Tells AvailableModule and AvailableSuccursale which cached ID lists to use.
    ''' </summary>
    Public Enum RightType
        Admin
        User
    End Enum

    Public Function getPreferencePathSignatureEmail() As String
        Return PreferenceString("PathSignatureEmail")
    End Function

    Public Function getPreferencePathTAF() As String
        Return PreferenceString("TAFPath")
    End Function

    Public Function GetPreferenceTacheFCString() As String
        ' The default template has eight placeholders separated by " - ".
        Return PreferenceString("TacheOrderFC", "{0} - {1} - {2} - {3} - {4} - {5} - {6} - {7}")
    End Function

    Public Function GetPreferenceTacheFCList() As List(Of String)
        Dim MyStringVariable As New List(Of String)
        Dim MyStartString As String = GetPreferenceTacheFCString()
        ' Splits on every hyphen and trims the parts. The default template gives {"{0}", ...,
        ' "{7}"}, and a stored part that itself contains a hyphen is split as well.
        For Each sPart As String In MyStartString.Split("-"c)
            MyStringVariable.Add(sPart.Trim)
        Next
        Return MyStringVariable
    End Function

    Public Function GetPreferenceChiffreNegatifEntreParenthese() As Boolean
        Return PreferenceBool("ChiffreNegatifEntreParenthese")
    End Function

    Public Function GetCCEMail() As Boolean
        Return PreferenceBool("ShowCCEmail")
    End Function

    Public Function getPreferenceOrderBy() As Integer
        Return PreferenceInt("FKTacheListOrderBy", 1)
    End Function

    Public Sub SavePreferenceOrderBy(ByVal PrefOrderBy As Integer)
        SavePreferenceInt("FKTacheListOrderBy", PrefOrderBy)
    End Sub

    Public Sub SavePrefereceChiffreNegatifEntreParenthese(ByVal ChiffreNegatifEntreParenthese As Boolean)
        SavePreferenceBool("ChiffreNegatifEntreParenthese", ChiffreNegatifEntreParenthese)
    End Sub

    Public Sub SavePreferenceShowCCEmail(ByVal CCEmail As Boolean)
        SavePreferenceBool("ShowCCEmail", CCEmail)
    End Sub


    Public Sub SavePreferenceTacheNewNow(ByVal NewValue As Boolean)
        SavePreferenceBool("TacheNewNow", NewValue)
    End Sub


    Public Sub SavePreferenceTacheSansSujet(ByVal NewValue As Boolean)
        SavePreferenceBool("TacheSansSujet", NewValue)
    End Sub

    Public Sub SavePreferenceTacheSansPapierDrop(ByVal NewValue As Boolean)
        SavePreferenceBool("TacheSansPapierDrop", NewValue)
    End Sub

    Public Sub SavePreferenceTacheCompletAfficheNow(ByVal NewValue As Boolean)
        SavePreferenceBool("TacheCompletAfficheNow", NewValue)
    End Sub

    Public Sub SavePreferenceClientVeriferOnOuverture(ByVal NewValue As Boolean)
        SavePreferenceBool("ClientVeriferOnOuverture", NewValue)
    End Sub

    Public Sub SavePreferenceFCavecTermePolice(ByVal NewValue As Boolean)
        SavePreferenceBool("FCavecTermePolice", NewValue)
    End Sub

    Public Sub SavePreferenceFCOrderColVie(ByVal NewValue As Boolean)
        SavePreferenceBool("FCOrderColVie", NewValue)
    End Sub

    Public Sub SavePreferenceFCFullScreen(ByVal NewValue As Boolean)
        SavePreferenceBool("FCFullScreen", NewValue)
    End Sub

    Public Sub SavePreferenceIntegrationSearchFocus(ByVal NewValue As Boolean)
        SavePreferenceBool("IntegrationSearchFocus", NewValue)
    End Sub

    Public Sub SavePreferenceIntegTelephone(ByVal NewValue As Integer)
        SavePreferenceInt("IntegTelephone", NewValue)
    End Sub

    Public Function getRechercheSansPapierAPI() As SansPapierApiSearch
        ' The default "0" parses to the enum member with value 0. A stored name or number is
        ' parsed the same way as in PreferenceObject.
        Return [Enum].Parse(GetType(SansPapierApiSearch), PreferenceString("UtilitaireSansPapierSearch", "0"))
    End Function

    ''' <summary>
    ''' User rights that remain available once the licence has expired, as checked in UserRightBool.
    ''' </summary>
    Private ReadOnly ListOfUserBaseAcces As New List(Of String) From {"D_Voir-Historique-des-cheques", "D_Voir-Factures", "D_Taches_Voir-Tous", "D_Police_Consultation", "D_Finance_Historique", "D_Client_Consultation"}
    ''' <summary>
    ''' Admin rights that remain available once the licence has expired. AdminRightBool grants an
    ''' admin right under an expired licence only when its column is in this list.
    ''' </summary>
    Private ReadOnly ListOfAdminBaseAcces As New List(Of String)

    Private ZeroColor As Color = Color.FromArgb(0, 0, 0, 0)


    Public Sub New()
        ' -1 marks an object not yet loaded. LoadEmploye replaces it with the real key, which all
        ' the queries need.
        ID = -1
        IDLicenceCourrant = -1
        LoginStatus = e_UserLoginStatus.NotActive
        SoftwareStatus = e_SoftwareStatus.AucuneLicence
        UserLevel = e_UserLevel.Normal
        RafraichirTache = False
    End Sub

    Public Property EmployerLog As Integer
        Get
            Return m_EmployerLog
        End Get
        Set(ByVal value As Integer)
            m_EmployerLog = value
        End Set
    End Property

    Public ReadOnly Property GetPoste As String
        Get
            ' A station that was never chosen is reported as "0", the same value used for "no
            ' station".
            If m_poste Is Nothing Then Return "0"
            Return m_poste
        End Get
    End Property

    Public Property IdLangueCourrant As Integer
        Get
            Return m_IDLangueCourrante
        End Get
        Set(ByVal value As Integer)
            ' Keeps the numeric ID, the e_Langue value and the code string in step. The code
            ' becomes the name of the e_LangueCode member with this number; a number with no
            ' member gives its digits as text.
            m_IDLangueCourrante = value
            m_LangueCourrante = m_IDLangueCourrante
            m_CodeLangueCourrante = CType(m_IDLangueCourrante, e_LangueCode).ToString
        End Set
    End Property

    Public ReadOnly Property TitreFusion() As String
        Get
            Return InfoEmployerString("TitreFusion")
        End Get
    End Property

    Public ReadOnly Property GetLangueCode() As e_LangueCode
        Get
            ' Only "FR" maps to FR. Any other code, including a bare number, is treated as
            ' English.
            Select Case CodeLangueCourrante
                Case "FR"
                    Return e_LangueCode.FR
                Case Else
                    Return e_LangueCode.EN
            End Select

        End Get
    End Property

    Public ReadOnly Property TitreFusionAbrege() As String
        Get
            Return InfoEmployerString("TitreFusionAbrege")
        End Get
    End Property

    Public ReadOnly Property Telephone() As String
        Get
            Return InfoEmployerString("TelBur")
        End Get
    End Property

    Public ReadOnly Property getInGLGestion() As String
        Get
            Return InfoEmployerString("FKLstAccesGL")
        End Get
    End Property

    Public ReadOnly Property EmailFusion() As String
        Get
            Return InfoEmployerString("EmailFusion")
        End Get
    End Property

    Public Function GetDataEmployer(ByVal ColDroit As String) As Boolean
        ' Reads a Boolean column from the cached employee row. A missing column gives False.
        Return InfoEmployerBool(ColDroit)
    End Function

    Public ReadOnly Property FCavecTermePolice() As Boolean
        Get
            Return PreferenceBool("FCavecTermePolice")
        End Get
    End Property

    Public ReadOnly Property ClientVeriferOnOuverture() As Boolean
        Get
            Return PreferenceBool("ClientVeriferOnOuverture")
        End Get
    End Property

    Public ReadOnly Property FormatEditDate() As EvrorenDateFormat
        Get
            Return PreferenceDate("FormatEditDate")
        End Get
    End Property

    Public ReadOnly Property NiveauAccesRecevable() As Integer
        Get
            ' -1 means the employee row has no such column.
            Return InfoEmployerInt("NiveauAccesRecevable")
        End Get
    End Property

    Public ReadOnly Property CodeLangueCourrante() As String
        Get
            Return m_CodeLangueCourrante
        End Get
    End Property

    Public ReadOnly Property CodeUtil() As String
        Get
            Return m_CodeUtil
        End Get
    End Property

    Public ReadOnly Property FKCabinet() As Integer
        Get
            ' A value below 1 means the employee has no cabinet of its own. The current cabinet is
            ' then used if one is set; otherwise a message is shown and -1 returned.
            If m_FKCabinet < 1 Then
                If m_FKCurrentCabinet > 0 Then
                    Return m_FKCurrentCabinet
                Else
                    MessageBox.Show("Veuillez selectionner un cabinet --- Fonction a implanter")
                    Return -1
                End If
            Else
                Return m_FKCabinet
            End If

        End Get
    End Property

    Private _ID As Integer

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Private _IDLicenceCourrant As Integer

    Public Property IDLicenceCourrant() As Integer
        Get
            Return _IDLicenceCourrant
        End Get
        Set(ByVal value As Integer)
            _IDLicenceCourrant = value
        End Set
    End Property

    Public ReadOnly Property LangueCourrante() As e_Langue
        Get
            Return m_LangueCourrante
        End Get
    End Property

    Private _LoginStatus As e_UserLoginStatus

    Public Property LoginStatus() As e_UserLoginStatus
        Get
            Return _LoginStatus
        End Get
        Set(ByVal value As e_UserLoginStatus)
            _LoginStatus = value
        End Set
    End Property

    Public ReadOnly Property NomComplet() As String
        Get
            Return m_NomComplet
        End Get
    End Property

    Private _SoftwareStatus As e_SoftwareStatus

    Public Property SoftwareStatus() As e_SoftwareStatus
        Get
            Return _SoftwareStatus
        End Get
        Set(ByVal value As e_SoftwareStatus)
            _SoftwareStatus = value
        End Set
    End Property

    Private SMSAccess As Boolean = False
    Private SMSUnasigned As Boolean = False
    Private SMSOthers As Boolean = False
    Private SMSAdmin As Boolean = False

    Public ReadOnly Property HasSMSAccess() As Boolean
        Get
            Return SMSAccess
        End Get
    End Property

    Public ReadOnly Property HisAdminSMS() As Boolean
        Get
            Return SMSAdmin
        End Get
    End Property

    Public ReadOnly Property ShowUnasignedSMS() As Boolean
        Get
            Return SMSUnasigned
        End Get
    End Property

    Public ReadOnly Property ShowOthersSMS() As Boolean
        Get
            Return SMSOthers
        End Get
    End Property

    Private NbMaxLicence As Integer = 0

    Public ReadOnly Property GetMaxNbFCOuverte() As Integer
        Get
            Return NbMaxLicence
        End Get
    End Property

    Public ReadOnly Property PathSgnature As String
        Get
            Return getPreferencePathSignatureEmail()
        End Get
    End Property

    Public ReadOnly Property AccessChat() As Boolean
        Get
            Return HaveJappix
        End Get
    End Property

    Public ReadOnly Property CanSeeCountDown() As Boolean
        Get
            Return SeeCountDown
        End Get
    End Property

    Public ReadOnly Property ConsultationOnly() As Boolean
        Get
            Return m_ConsultationOnly
        End Get
    End Property

    Public ReadOnly Property ShowPopupTache() As Boolean
        Get
            Return PopupTache
        End Get
    End Property

    Public ReadOnly Property PopupTacheHisFiltered() As Boolean
        Get
            ' True only when filtering is switched on and there is a non-empty filter list.
            If Not PopupTacheFilter OrElse PopupTacheFilterList.IsNullOrEmpty Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property GetTacheFilter() As String
        Get
            Return PopupTacheFilterList
        End Get
    End Property

    Private m_TachesSemaine As Integer

    Public Property TachesSemaine() As Integer
        Get
            Return m_TachesSemaine
        End Get
        Set(ByVal value As Integer)
            m_TachesSemaine = value
        End Set
    End Property

    Private _UserLevel As e_UserLevel

    Public Property UserLevel() As e_UserLevel
        Get
            Return _UserLevel
        End Get
        Set(ByVal value As e_UserLevel)
            _UserLevel = value
        End Set
    End Property

    Public ReadOnly Property ShowLineNumber As Boolean
        Get
            Return ShowHeaderRow
        End Get
    End Property

    Public Function BuildWhereStringForThisAdminRight(ByVal Right As String) As String
        Dim MyToReturn As String = ""
        ' Picks the admin rows where this right is non-zero. The right name is placed into the
        ' filter inside backticks.
        Dim MyTab() As DataRow = m_DroitAdmin.Select("`" & Right & "` <> 0")
        For Each MyRow As DataRow In MyTab
            ' A row with both keys gives "(FKModule = m AND FKSuccursale = s) OR". A row with a
            ' branch but no module gives "FKSuccursale = s OR". Rows without a branch add nothing.
            If Not IsDBNull(MyRow.Item("FKModule")) And Not IsDBNull(MyRow.Item("FKSuccursale")) Then
                MyToReturn &= " (FKModule = " & MyRow.Item("FKModule").ToString & " AND FKSuccursale = " & MyRow.Item("FKSuccursale").ToString & ") OR "
            ElseIf IsDBNull(MyRow.Item("FKModule")) And Not IsDBNull(MyRow.Item("FKSuccursale")) Then
                MyToReturn &= " FKSuccursale = " & MyRow.Item("FKSuccursale").ToString & " OR "
            End If
        Next
        ' The trailing clause closes the last OR and also matches records whose module or branch
        ' is 0. For example, rows (2,5) and (null,7) give "( (FKModule = 2 AND FKSuccursale = 5)
        ' OR FKSuccursale = 7 OR (FKModule = 0 OR FKSuccursale = 0) )".
        MyToReturn &= " (FKModule = 0 OR FKSuccursale = 0)"
        Return "( " & MyToReturn & " )"
    End Function

    Public Function BuildWhereStringForThisProductorRight(ByVal Right As String) As String
        Dim MyToReturn As String = ""
        ' Same construction as BuildWhereStringForThisAdminRight, over the producer rights table.
        Dim MyTab() As DataRow = m_DroitProducteur.Select("`" & Right & "` <> 0")
        For Each MyRow As DataRow In MyTab
            If Not IsDBNull(MyRow.Item("FKModule")) And Not IsDBNull(MyRow.Item("FKSuccursale")) Then
                MyToReturn &= " (FKModule = " & MyRow.Item("FKModule").ToString & " AND FKSuccursale = " & MyRow.Item("FKSuccursale").ToString & ") OR "
            ElseIf IsDBNull(MyRow.Item("FKModule")) And Not IsDBNull(MyRow.Item("FKSuccursale")) Then
                MyToReturn &= " FKSuccursale = " & MyRow.Item("FKSuccursale").ToString & " OR "
            End If
        Next
        MyToReturn &= " (FKModule = 0 OR FKSuccursale = 0)"
        Return "( " & MyToReturn & " )"
    End Function

    Public Function BuildWhereStringForThisUserRight(ByVal Right As String) As String
        Dim MyToReturn As String = ""
        ' Same construction again, over the user rights table.
        Dim MyTab() As DataRow = m_DroitUser.Select("`" & Right & "` <> 0")
        For Each MyRow As DataRow In MyTab
            If Not IsDBNull(MyRow.Item("FKModule")) And Not IsDBNull(MyRow.Item("FKSuccursale")) Then
                MyToReturn &= " (FKModule = " & MyRow.Item("FKModule").ToString & " AND FKSuccursale = " & MyRow.Item("FKSuccursale").ToString & ") OR "
            ElseIf IsDBNull(MyRow.Item("FKModule")) And Not IsDBNull(MyRow.Item("FKSuccursale")) Then
                MyToReturn &= " FKSuccursale = " & MyRow.Item("FKSuccursale").ToString & " OR "
            End If
        Next
        ' The padding spaces after the closing clause do not change the SQL.
        MyToReturn &= " (FKModule = 0 OR FKSuccursale = 0)                                                                                                                                                       "
        Return "( " & MyToReturn & " )"
    End Function

    Public Function DoesHeHasThisAdminRights(ByVal Right As String, Optional ByVal FKSuccursal As Integer = -1, Optional ByVal FKModule As Integer = -1) As Boolean
        ' Leaving a key at -1 means the right counts if held in any branch or module.
        Return AdminRightBool(Right, FKSuccursal, FKModule)
    End Function

    Public Function GetSuccursaleAvailableForRigth(ByVal right As String) As List(Of String)
        ' Collects the branches where the user holds this right, from the user rights table only,
        ' without duplicates.
        Dim lstOfAvailable = GetAvalableForRigth(right, "FKSuccursale")
        Return lstOfAvailable.Distinct().ToList
    End Function

    Public Function GetModuleAvailableForRigth(ByVal right As String) As List(Of String)

        Dim lstOfAvailable = GetAvalableForRigth(right, "FKModule")
        Return lstOfAvailable.Distinct().ToList
    End Function

    Private Function GetAvalableForRigth(ByVal rigth As String, ByVal columnName As String) As List(Of String)
        Dim lstOfAvailable As New List(Of String)
        For Each Userrow As DataRow In m_DroitUser.Rows
            ' Reads the right column as an integer, so any non-zero value counts as held.
            If CInt(Userrow.Item(rigth)) <> 0 Then
                lstOfAvailable.Add(Userrow.Item(columnName).ToString)
            End If
        Next
        Return lstOfAvailable.ToList
    End Function


    Public Function DoesHeHasThisUserRights(ByVal Right As String, Optional FKSuccursal As Integer = -1, Optional ByVal FKModule As Integer = -1) As Boolean
        Return UserRightBool(Right, FKSuccursal, FKModule)
    End Function

    Public Function UserAvailableModule(ByVal ColumnName As String) As String
        ' Gives "1 = 0" when the user has no client-consultation module, so queries return
        ' nothing.
        Return AvailableModule(RightType.User, ColumnName)
    End Function

    Public Function UserAvailableSuccursales(ByVal ColumnName As String) As String
        ' Unlike AvailableSuccursale, this returns "" when the list is empty, so callers must not
        ' append it after AND without checking.
        If m_UserAVailableSuccursale.Count > 0 Then
            Return ColumnName & " IN (" & Join(m_UserAVailableSuccursale.ToArray, ",") & ")"
        End If
        Return ""
    End Function

    Public Function AdminAvailableModule(ByVal ColumnName As String, ByVal ColumnChoosen As String) As String
        ' The shared DefaultView's filter is changed only for the loop and then restored, so other
        ' code reading m_DroitAdmin.DefaultView sees its previous filter.
        Dim OldFilter As String = m_DroitAdmin.DefaultView.RowFilter
        m_DroitAdmin.DefaultView.RowFilter = "`" & ColumnChoosen & "` = 1"
        Dim MyModuleList As New List(Of String)
        For Each MyRow As DataRowView In m_DroitAdmin.DefaultView
            If Not MyModuleList.Contains(MyRow.Item("FKModule").ToString) Then MyModuleList.Add(MyRow.Item("FKModule").ToString)
        Next
        m_DroitAdmin.DefaultView.RowFilter = OldFilter
        If MyModuleList.Count = 0 Then Return "1 = 0"
        ' For example, modules {"2","4"} give "ColumnName IN (2,4)".
        Return ColumnName & " IN (" & Join(MyModuleList.ToArray, ",") & ")"
    End Function

    Public Function AdminAvailableSuccursales(ByVal ColumnName As String, ByVal ColumnChoosen As String) As String
        Dim OldFilter As String = m_DroitAdmin.DefaultView.RowFilter
        m_DroitAdmin.DefaultView.RowFilter = "`" & ColumnChoosen.ToString & "` = 1"
        Dim MySuccList As New List(Of String)
        For Each MyRow As DataRowView In m_DroitAdmin.DefaultView
            If Not MySuccList.Contains(MyRow.Item("FKSuccursale").ToString) Then MySuccList.Add(MyRow.Item("FKSuccursale").ToString)
        Next
        m_DroitAdmin.DefaultView.RowFilter = OldFilter
        If MySuccList.Count > 0 Then
            ' Builds an OR chain with no parentheses. For example, {"3","5"} give "F = 3 OR F =
            ' 5", so callers must wrap it before combining it with AND.
            Return ColumnName & " = " & Join(MySuccList.ToArray, " OR " & ColumnName & " = ")
        End If
        Return "1 = 0"
    End Function

    Public Function UserAvailableSuccursalesDroit(ByVal ColumnWhere As String, ByVal ColumnDroit As String, ByVal WithFrontAND As Boolean) As String
        ' The -10000 entry keeps the IN list non-empty even when the user holds the right nowhere,
        ' so the SQL stays valid and matches no real branch.
        Dim List As New List(Of String) From {"-10000"}
        ' The bare column name is the filter, so only rows where that right column is true are
        ' kept.
        For Each MyRow As DataRow In m_DroitUser.Select("`" & ColumnDroit & "`")
            If Not List.Contains(MyRow.Item("FKSuccursale").ToString) Then List.Add(MyRow.Item("FKSuccursale").ToString)
        Next
        ' For example, branches 2 and 5 with WithFrontAND True give " AND FC.X in (-10000, 2, 5)
        ' ".
        Return IIf(WithFrontAND, " AND ", " ").ToString & ColumnWhere & " in (" & Join(List.ToArray, ", ") & ") "
    End Function

    Public Function HasAccesToFC(ByRef FKFicheClient As Integer) As Boolean
        ' Filters on the FicheClient table's FKModule column, using the modules where the user has
        ' client consultation rights.
        Return VerifFCAccessBool(FKFicheClient, "FKModule")
    End Function

    Public Function WhereDoesHeHasThisProductorRight(ByVal Right As String) As Dictionary(Of Integer, ArrayList)
        ' See WhereProdRightDictio: each branch maps to a one-element list holding the matching
        ' producer rows, which may be empty.
        Return WhereProdRightDictio(Right)
    End Function

    Public Function WhereDoesHeHasThisUserRight(ByVal Right As String) As Dictionary(Of Integer, ArrayList)
        Return WhereUserRightDictio(Right)
    End Function

End Class
