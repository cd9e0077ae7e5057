Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Net
Imports System.Text
Imports MySql.Data.MySqlClient
Imports Renci.SshNet
Imports System.Security.Cryptography
Imports System.Threading

Public Class cConnectDatabase
	''' <summary>
	''' Database name given to the first constructor. GetDBNameUsed returns it, and the constructor
	''' compares it with two names to decide whether to skip the local database setup.
	''' </summary>
	Private m_bd As String
	Private m_Ip As String
	''' <summary>
	''' Every local (SQL Server CE) operation on m_SqlConn in this instance waits on this mutex. Its
	''' name includes the tick count at construction, so two instances normally get different named
	''' mutexes and do not block each other. A thread that already owns a Mutex can acquire it
	''' again, and InternalUpdateDataTableLocalWithCommand depends on this when it reloads through
	''' GetDataTableLocalWithCommands. Each WaitOne needs its own ReleaseMutex.
	''' </summary>
	Private m_MutexExecuteLocal As System.Threading.Mutex = New System.Threading.Mutex(False, "Local" & DateTime.Now.Ticks)
	Private m_Pass As String
	''' <summary>
	''' Local connection created by checkConnectionToLocalDatabase but not opened there.
	''' SqlConn_Open opens it for commands. The SQL CE adapters open and close it themselves during
	''' Fill and Update.
	''' </summary>
	Private m_SqlConn As SqlCeConnection
	''' <summary>
	''' Assigned only when the local database file did not exist at connection time. Close and
	''' CheckDBLocal use it in that case.
	''' </summary>
	Private m_SqlEngine As SqlCeEngine
	Private m_User As String

	''' <summary>
	''' Remote connection string used by every remote method. When a connection is built,
	''' WithVariableString is always appended after it.
	''' </summary>
	Private MyConnectionString As String
	Private WithVariableString As String = String.Empty
	''' <summary>
	''' Template for the four Address...Secondaire methods: {0} is the ClientAddressToUse column to
	''' read and {1} is the client key. The join returns a row only for clients whose TypeClient is
	''' 'Commercial'.
	''' </summary>
	Private QuerryAddressSecondaire As String = "SELECT CA.{0}
FROM ClientAddressToUse AS CA
  JOIN Clients AS C
ON C.`PKClient` = CA.`FKClient`
WHERE CA.FKClient = {1}
  AND C.TypeClient = 'Commercial'"

	Private Const IpCheck As String = "127.0.0.1;port="

	Public ReadOnly Property GetDBNameUsed As String
		Get
			Return m_bd
		End Get
	End Property

	''' <summary>
	''' Builds the remote connection string, creates or reuses the shared SSH tunnel first when
	''' needed, then tests the remote server and prepares the local database. NbCconnection counts
	''' live instances so that Close drops the tunnel only after the last instance closes.
	''' OverwriteSSH asks for a fresh tunnel. PortToUse is the local port used when no settings are
	''' loaded.
	''' </summary>
	Public Sub New(ByVal Ip As String, ByVal user As String, ByVal pass As String, ByVal bd As String, Optional OverwriteSSH As Boolean = False, Optional PortToUse As Integer = 3308)
		NbCconnection = NbCconnection + 1

		m_Ip = Ip
		m_User = user
		m_Pass = pass
		m_bd = bd

		If Ip.ToLowerInvariant = cConnectDatabase.IpCheck.ToLowerInvariant Then
			If SSH IsNot Nothing Then
				' When a tunnel already exists and a rebuild is requested, it is kept only if no
				' settings are loaded and its first forwarded port already equals PortToUse. In
				' every other case the client and the forward are disposed and SSH is cleared, so
				' the block below opens a new tunnel.
				If OverwriteSSH Then
					Dim continueSSH As Boolean = True
					If g_Settings.Count = 0 Then
						If CType(SSH.ForwardedPorts.ElementAtOrDefault(0), ForwardedPortLocal).Port = PortToUse Then
							continueSSH = False
						End If
					End If
					If continueSSH Then
						SSH.Disconnect()
						SSH.Dispose()
						SSH = Nothing
						ForwardSSH.Stop()
						ForwardSSH.Dispose()
					End If
				End If
			End If
			If SSH Is Nothing Then
				Dim LocalPort As Integer
				' With settings loaded a free local port is picked. Without settings the fixed
				' PortToUse is taken, which is the value the keep test above compares against.
				If g_Settings.Count > 0 Then
					LocalPort = Port.GetAvailablePort()
				Else
					LocalPort = PortToUse
				End If
				m_Ip += LocalPort.ToString()
				CreateSSHConnection(LocalPort)
			Else
				' Reuses the existing tunnel: its bound local port is appended to the server
				' address, so every instance talks through the same forward.
				Dim LocalPort As UInteger
				LocalPort = ForwardSSH.BoundPort
				m_Ip += LocalPort.ToString()
			End If
		End If

		' Written to the shared g_DistantConnectionString, which checkConnectionToDistantDatabase
		' reads right after. "default command timeout=0" removes the Connector/NET command timeout
		' for commands built from this string.
		g_DistantConnectionString = "Database=" + m_bd + ";server=" + m_Ip + ";User Id=" + m_User + ";Password=" _
																+ m_Pass + ";default command timeout=0;Charset=utf8;"

		' SSL is turned off for traffic through the tunnel. Direct connections ask for SSL when
		' the server offers it.
		If Ip.ToLowerInvariant = cConnectDatabase.IpCheck.ToLowerInvariant Then
			g_DistantConnectionString += "SSL Mode=none;"
		Else
			g_DistantConnectionString += "SSL Mode=Preferred;"
		End If

		MyConnectionString = g_DistantConnectionString


		' The result is not kept. A failed test only shows a message box, and construction
		' continues.
		checkConnectionToDistantDatabase()

		' These two database names skip the local SQL Server CE setup, so m_SqlConn stays Nothing
		' for them. Methods that test m_SqlConn, such as TableExist, then answer False.
		If m_bd <> "Cautionnement" And m_bd <> "DemoCautionnement" Then
			checkConnectionToLocalDatabase()
		End If

	End Sub
	''' <summary>
	''' Returns the string remote calls use, including the user-variable option while it is set.
	''' </summary>
	Public ReadOnly Property GetCOnnString As String
		Get
			Return MyConnectionString & WithVariableString
		End Get
	End Property
	Public Sub CreateSSHConnection(portToUse As Integer)
		If SSH Is Nothing Then
			Dim address As IPAddress
			Dim addressStr As String
			Dim addresses As IPAddress()
			If g_Settings.Count > 0 Then
				addresses = Dns.GetHostAddresses(g_Settings("RepositorySSHIp").ToString())
				Dim pAddress As IPAddress = Nothing
				If addresses.Count > 0 Then
					For Each address In addresses
						If address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
							addressStr = address.ToString()
							pAddress = address
						End If
					Next
					If pAddress IsNot Nothing Then
						SSH = New SshClient(pAddress.ToString(), g_Settings("RepositorySSHPort"), g_Settings("RepositorySSHUserName").ToString(), g_Settings("RepositorySSHPasswords").ToString())
						' Sends an SSH keep-alive every 60 seconds, so an idle tunnel is not
						' dropped between queries.
						SSH.KeepAliveInterval = New TimeSpan(0, 0, 60)
						SSH.Connect()
						ForwardSSH = New ForwardedPortLocal("127.0.0.1", portToUse, g_Settings("RepositorySSHFowardIP"), g_Settings("RepositorySSHFowardPort"))
						SSH.AddForwardedPort(ForwardSSH)
						ForwardSSH.Start()
					End If
				End If
			Else
				addresses = Dns.GetHostAddresses("192.168.111.15")
				SSH = New SshClient("192.168.111.15", 22, "sshuser", "YOUR_SSH_PASSWORD")
				SSH.KeepAliveInterval = New TimeSpan(0, 0, 60)
				SSH.Connect()
				ForwardSSH = New ForwardedPortLocal("127.0.0.1", portToUse, "127.0.0.1", portToUse)
				SSH.AddForwardedPort(ForwardSSH)
				ForwardSSH.Start()
			End If
		End If
	End Sub
	''' <summary>
	''' Uses a ready-made connection string. If it names a port but no SSL mode, "SSL Mode=none;" is
	''' put in front of the shared g_DistantConnectionString, not in front of MyConnectionString.
	''' That shared string is what the connection test below opens. The remote and local checks both
	''' always run here.
	''' </summary>
	Public Sub New(ByVal ConnectionString As String)
		NbCconnection = NbCconnection + 1

		MyConnectionString = ConnectionString

		If MyConnectionString.ToUpper.Contains("PORT") And Not MyConnectionString.ToUpper.Contains("SSL MODE") Then
			g_DistantConnectionString = "SSL Mode=none;" & g_DistantConnectionString
		End If
		checkConnectionToDistantDatabase()
		checkConnectionToLocalDatabase()

	End Sub

	''' <summary>
	''' Loads the label texts for one form. Each call builds a new connection object, from the
	''' settings when present or from G_DBConnection's string otherwise, and closes it at the end.
	''' Closing decrements NbCconnection; if the count reaches zero the shared tunnel is torn down.
	''' frmName is escaped, and Nothing is treated as an empty name.
	''' </summary>
	Public Function LoadingLangue(ByVal frmName As String) As List(Of cLangue)

		Dim dt As cEvrorenDataTable
		Dim dr As DataRow
		Dim AllLangueControle As List(Of cLangue)
		Dim cn As cConnectDatabase
		If g_Settings.Count > 0 Then
			' This constructor call may itself create a tunnel, and it runs the remote and local
			' connection checks again.
			cn = New cConnectDatabase(g_Settings("CurrentIP"), g_Settings("CurrentDBUserName"), g_Settings("CurrentDBUserPass"), g_Settings("CurrentDBName"), False, 3308)
		Else
			cn = New cConnectDatabase(G_DBConnection.GetCOnnString)
		End If
		AllLangueControle = New List(Of cLangue)()


		' GetDataTable returns an empty table when the query fails, so in that case the loop adds
		' nothing and an empty list comes back.
		dt = cn.GetDataTable("SELECT Francais, Anglais, NomControl FROM EvrorenPublic.Textes WHERE NomForm='" & MySqlHelper.EscapeString(If(frmName, "")) & "';", False)

		For Each dr In dt.Rows
			AllLangueControle.Add(New cLangue(dr("Francais").ToString(), dr("Anglais").ToString(), dr("NomControl").ToString()))

		Next

		dt.Clear()
		dt.Dispose()
		dt = Nothing


		cn.Close()
		cn = Nothing
		Return AllLangueControle

	End Function

	''' <summary>
	''' Uses the existing G_DBConnection instead of opening a new connection. It matches controls
	''' whose NomControl starts with MasterControl followed by a dot; for MasterControl "grp" the
	''' pattern is 'grp.%'. Both values are escaped. When G_DBConnection is Nothing, an empty list
	''' is returned.
	''' </summary>
	Public Function LoadingLangue(ByVal frmName As String, ByVal MasterControl As String) As List(Of cLangue)
		Dim dt As cEvrorenDataTable
		Dim dr As DataRow
		Dim AllLangueControle As New List(Of cLangue)


		If IsNothing(G_DBConnection) = False Then
			dt = G_DBConnection.GetDataTable("SELECT Francais, Anglais, NomControl FROM EvrorenPublic.Textes WHERE NomForm='" & MySqlHelper.EscapeString(If(frmName, "")) & "' and NomControl like '" & MySqlHelper.EscapeString(If(MasterControl, "")) & ".%';", False)

			For Each dr In dt.Rows
				AllLangueControle.Add(New cLangue(dr("Francais").ToString(), dr("Anglais").ToString(), dr("NomControl").ToString()))

			Next

			dt.Clear()
			dt.Dispose()
			dt = Nothing
		End If


		Return AllLangueControle
	End Function

	''' <summary>
	''' Decrements the live-instance count, releases the local engine and connection, and tears down
	''' the shared SSH tunnel once the count is zero or below. Other instances route through that
	''' tunnel, so each constructor call must be matched by exactly one Close.
	''' </summary>
	Public Sub Close()
		NbCconnection = NbCconnection - 1

		If m_SqlEngine IsNot Nothing Then
			m_SqlEngine.Dispose()
		End If

		If m_SqlConn IsNot Nothing Then
			m_SqlConn.Close()
			m_SqlConn.Dispose()

		End If

		' The forward is removed from the client before it disconnects. ForwardSSH is disposed but
		' not cleared; the constructor checks only SSH when deciding to build a new tunnel.
		If SSH IsNot Nothing AndAlso NbCconnection <= 0 Then
			SSH.RemoveForwardedPort(ForwardSSH)
			ForwardSSH.Dispose()
			SSH.Disconnect()
			SSH.Dispose()
			SSH = Nothing
		End If
	End Sub

	Private Delegate Sub SetTextboxSelectDelegate(ByVal Target As TextBox)
	''' <summary>
	''' Moves the caret to the end of the status box and scrolls to it. When called from a worker
	''' thread, it re-invokes itself on the control's UI thread through Invoke.
	''' </summary>
	Private Sub SetTextboxSelect(ByVal Target As TextBox)
		If Target.InvokeRequired Then
			Dim Redirect As New SetTextboxSelectDelegate(AddressOf SetTextboxSelect)
			Target.Invoke(Redirect, New Object() {Target})
		Else
			Target.Select(Target.Text.Length, 0)
			Target.ScrollToCaret()
		End If
	End Sub

	Private Delegate Sub SetTextboxTextDelegate(ByVal Target As TextBox, ByVal text As String)

	''' <summary>
	''' Appends status text on the UI thread. The box is kept ending in one space: with text "ab "
	''' and input "cd", the last character is dropped and the result is "abcd ". A box holding fewer
	''' than two characters just gets the input plus a space. Input that contains a line break grows
	''' the box by 13 pixels and moves its top up by 13, so the bottom edge stays in place.
	''' </summary>
	Private Sub SetTextboxText(ByVal Target As TextBox, ByVal text As String)
		If Target.InvokeRequired Then
			Dim Redirect As New SetTextboxTextDelegate(AddressOf SetTextboxText)
			Target.Invoke(Redirect, New Object() {Target, text})
		Else
			Target.SuspendLayout()
			If text.IndexOf(vbCrLf) > -1 Then
				Target.Height += 13
				Target.Top -= 13
			End If

			If Target.Text.Length < 2 Then
				Target.Text += text & " "
			Else
				Target.Text = Target.Text.Substring(0, Target.Text.Length - 1) & text & " "
			End If

			Target.ResumeLayout()
		End If
	End Sub

	''' <summary>
	''' Returns True when there is no tunnel, when it is still connected, or when it reconnects. It
	''' returns False and shows a message only when the reconnect attempt throws.
	''' </summary>
	Public Function IfSSHNeededReConnect() As Boolean
		IfSSHNeededReConnect = True
		Try
			If Not IsNothing(SSH) Then
				If Not (SSH.IsConnected) Then
					SSH.Connect()
				End If

			End If
		Catch ex As Exception
			MessageBox.Show("Incapable de ce connecter SSH ", "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			IfSSHNeededReConnect = False
		End Try
	End Function

	''' <summary>
	''' Tests whatever the shared remote connection string currently holds.
	''' </summary>
	Public Function checkConnectionToDistantDatabase() As Boolean
		Return checkConnectionToDistantDatabase(g_DistantConnectionString)

	End Function

	''' <summary>
	''' Stores the given string as the shared remote string, then opens and closes a throwaway
	''' connection. If opening fails, it shows a message box and returns False. No connection stays
	''' open afterwards.
	''' </summary>
	Private Function checkConnectionToDistantDatabase(ConnectionString As String) As Boolean
		checkConnectionToDistantDatabase = True

		g_DistantConnectionString = ConnectionString
		Using m_MyOpenConnection As New MySqlConnection(g_DistantConnectionString)

			Try
				m_MyOpenConnection.Open()

			Catch ex As Exception
				MessageBox.Show("Incapable de ce connecter", "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				checkConnectionToDistantDatabase = False

			Finally
				m_MyOpenConnection.Close()
				m_MyOpenConnection.Dispose()
			End Try
		End Using

	End Function

	''' <summary>
	''' Replaces the local connection object using g_LocalConnectionString. When the file at
	''' g_LocalDBFilePathname does not exist, SqlCeEngine creates the database first. The new
	''' connection is left closed, and the function never sets False.
	''' </summary>
	Private Function checkConnectionToLocalDatabase(ConnectionString As String) As Boolean
		checkConnectionToLocalDatabase = True

		If m_SqlConn IsNot Nothing Then
			m_SqlConn.Close()
			m_SqlConn.Dispose()
		End If

		If File.Exists(g_LocalDBFilePathname) Then
			m_SqlConn = New SqlCeConnection(g_LocalConnectionString)
		Else
			m_SqlEngine = New SqlCeEngine(g_LocalConnectionString)
			m_SqlEngine.CreateDatabase()
			m_SqlConn = New SqlCeConnection(g_LocalConnectionString)
		End If

	End Function

	Private Sub MyOpenConnectionOpen()
	End Sub

	''' <summary>
	''' Brings a trigger in line with TriggerDefinition. The stored action_statement is compared
	''' with the definition after tabs become CRLF when ChangeTab is set; because the parameter is
	''' ByRef, the caller's string changes too. An equal definition returns -1 without running
	''' anything. A different definition puts a DROP in front of the CREATE in the same batch. A
	''' missing trigger is simply created. The result is the row count from ExecuteNonQueryDistant,
	''' or -2 if the batch failed.
	''' </summary>
	Public Function GenerateTrigger(ByRef TableName As String, ByRef TriggersName As String, ByRef TriggersState As String, ByRef TriggerDefinition As String, Optional ByRef ChangeTab As Boolean = True) As Integer
		' {0} is the trigger name, {1} the timing and event placed before ON, {2} the table and
		' {3} the body.
		Dim TriggerQuerry As String = "CREATE TRIGGER `{0}` {1} ON `{2}` 
    FOR EACH ROW {3};"
		Dim Reload As Boolean = False

		' TriggersName is placed directly between single quotes, so it must not contain a quote
		' character.
		Dim Query = "SELECT trigger_schema, trigger_name, action_statement FROM information_schema.triggers WHERE trigger_schema = DATABASE() AND trigger_name = '{0}' LIMIT 1;"
		Dim dt As cEvrorenDataTable = GetDataTable(String.Format(Query, TriggersName))
		If dt.Rows.Count > 0 Then
			Dim value As String = dt.Rows(0).Item("action_statement").ToString()
			If ChangeTab Then
				TriggerDefinition = TriggerDefinition.Replace(vbTab, vbCrLf)
			End If
			If value <> TriggerDefinition Then
				TriggerQuerry = "DROP TRIGGER `{0}`;" & vbCrLf & vbCrLf & TriggerQuerry
				Reload = True
			End If
		Else
			Reload = True
		End If

		If Reload Then
			Return ExecuteNonQueryDistantWithVariable(String.Format(TriggerQuerry, TriggersName, TriggersState, TableName, TriggerDefinition), ChangeTab)
		End If
		Return -1

	End Function

	''' <summary>
	''' For each routine in the dictionary, reads the server's current definition with SHOW CREATE,
	''' cuts it to start at the first BEGIN, and compares it with RoutineDefinition. A routine that
	''' differs is dropped and recreated; a routine that is missing is created. Both use a DEFINER
	''' built from Licences.ConnectionName. SHOW CREATE on a routine that does not exist fails
	''' inside GetDataTable, which swallows the error and returns an empty table, so that case falls
	''' into the create branch.
	''' </summary>
	Public Sub GenerateRoutineDictio(ByRef DictioInfoRoutine As Dictionary(Of String, Routine))
		Dim CreationDefiner As String = G_DBConnection.GetDataScalar("SELECT ConnectionName FROM Licences LIMIT 1;", "").ToString()
		Dim allKey As New List(Of String)(DictioInfoRoutine.Keys)

		Dim dictiString As String = "'" & Join(allKey.ToArray(), "','") & "'"

		' {0} receives the DEFINER clause plus FUNCTION or PROCEDURE, {1} the routine name, {2}
		' RoutineVariables placed right after the quoted name, and {3} the body.
		Dim CreationProc As String = "CREATE {0} `{1}`{2} 
{3}"
		Dim GetMetaData As String = "SHOW CREATE {0} {1};"
		Dim currentType As String


		For Each elem As KeyValuePair(Of String, Routine) In DictioInfoRoutine
			Dim TableFound As Boolean = False
			Dim currentroutine As Routine = elem.Value
			Select Case currentroutine.RoutineType
				Case e_RoutineType.Fonction
					currentType = "FUNCTION"
				Case e_RoutineType.StoredProc
					currentType = "PROCEDURE"
			End Select
			Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format(GetMetaData, currentType, elem.Key), False)
			If dt.Rows.Count > 0 Then
				Dim value As String

				Select Case currentType
					Case "FUNCTION"
						' SHOW CREATE names its definition column "Create Function" or "Create
						' Procedure" depending on the routine kind.
						value = dt.Rows(0).Item("Create Function").ToString()
					Case "PROCEDURE"
						value = dt.Rows(0).Item("Create Procedure").ToString()
				End Select

				If Not StringExtension.IsNullOrEmpty(value) Then
					' InStr is 1-based and Substring is 0-based, hence the -1. If BEGIN starts at
					' position 40, Substring(39) keeps the text from BEGIN on. This drops the
					' CREATE header and parameter list so only the body is compared. When BEGIN is
					' absent, InStr returns 0 and Substring(-1) throws.
					value = value.Substring(InStr(value, "BEGIN") - 1)
				End If
				' The comparison text gets the same tab-to-CRLF conversion that
				' ExecuteNonQueryDistantWithVariable applies when it creates the routine.
				If currentroutine.ChangeTab Then
					currentroutine.RoutineDefinition = currentroutine.RoutineDefinition.Replace(vbTab, vbCrLf)
				End If

				If value <> currentroutine.RoutineDefinition Then

					Dim RecreationStatement As String = "DROP {0} IF EXISTS `{1}`;"

					' The drop runs without user variables; the recreate below goes through the
					' user-variable path.
					ExecuteNonQueryDistant(String.Format(RecreationStatement, currentType, elem.Key))

					TableFound = True
				End If

			Else
				TableFound = True

			End If

			If TableFound Then
				' After the first formatting, CreationDefiner already contains DEFINER, so later
				' iterations reuse it unchanged. For example, ConnectionName "app" becomes
				' "DEFINER=`app`@`%` " and is placed before FUNCTION or PROCEDURE.
				If Not StringExtension.IsNullOrEmpty(CreationDefiner) Then
					If Not CreationDefiner.Contains("DEFINER") Then
						CreationDefiner = String.Format("DEFINER=`{0}`@`%` ", CreationDefiner)
					End If

				End If

				ExecuteNonQueryDistantWithVariable(String.Format(CreationProc, CreationDefiner & currentType, elem.Key, currentroutine.RoutineVariables, currentroutine.RoutineDefinition), currentroutine.ChangeTab)
			End If

		Next

	End Sub

	''' <summary>
	''' Runs one statement with AllowUserVariables on, after turning tabs into CRLF when ChangeTab
	''' is set. WithVariableString is then set back to empty, not to its earlier value;
	''' GetDataTableWithVariable restores the earlier value instead.
	''' </summary>
	Public Function ExecuteNonQueryDistantWithVariable(ByVal Query As String, Optional ByRef ChangeTab As Boolean = True) As Integer
		WithVariableString = "AllowUserVariables=true;"
		If ChangeTab Then
			Query = Query.Replace(vbTab, vbCrLf)
		End If

		ExecuteNonQueryDistantWithVariable = ExecuteNonQueryDistant(Query)
		WithVariableString = String.Empty
	End Function

	''' <summary>
	''' Opens a fresh connection for each call. Returns the affected row count, or -2 when execution
	''' fails, after logging the query and message through SaveQuerryError. A failure to open the
	''' connection is not caught and reaches the caller.
	''' </summary>
	Public Function ExecuteNonQueryDistant(ByVal Query As String) As Integer

		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			m_MyOpenConnection.Open()
			Dim MyOpenCmd As New MySqlCommand(Query, m_MyOpenConnection)
			Try
				ExecuteNonQueryDistant = MyOpenCmd.ExecuteNonQuery()
			Catch ex As Exception
				SaveQuerryError(Query, ex.Message)
				ExecuteNonQueryDistant = -2
			End Try

			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()

		End Using

	End Function
	''' <summary>
	''' Appends the failing SQL and its message to a per-day text file under
	''' g_FolderIntermediaireLocalApp, in folders by year then month. The path looks like
	''' ...\&lt;year&gt;\&lt;month&gt;\&lt;day&gt;.txt, and month and day are not zero-padded. The
	''' folder is created when missing. Each entry starts with the time from ToMysqlTimeString.
	''' </summary>
	Private Sub SaveQuerryError(Querry As String, ErrorMsg As String)
		Dim FileName As String
		Dim FileFolder As String = g_FolderIntermediaireLocalApp & Now.Year & "\" & Now.Month & "\"

		FileName = Now.Day & ".txt"
		If Not Directory.Exists(FileFolder) Then
			Directory.CreateDirectory(FileFolder)
		End If
		Thread.Sleep(250)
		Dim pathcompleteError As String = FileFolder & FileName
		IO.File.AppendAllText(pathcompleteError, vbCrLf & Now.ToMysqlTimeString() & vbCrLf & Querry & vbCrLf & ErrorMsg & vbCrLf)
	End Sub


	''' <summary>
	''' Calls a stored procedure, adding each dictionary entry as a parameter by name. It returns
	''' the first column of the first result row through EvrorenCInt, with 0 as the second argument.
	''' When execution throws, the call and a flattened parameter list are logged, and the function
	''' returns 0, the value of an unassigned Integer result. Parameters may be Nothing, in which
	''' case no parameters are added.
	''' </summary>
	Public Function ExecuteStoredProcedure(ByVal sSql As String, ByVal Parameters As Dictionary(Of String, Object)) As Integer

		Dim t As New MySqlCommand()
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			t.CommandType = CommandType.StoredProcedure
			t.CommandText = sSql
			If Not IsNothing(Parameters) Then
				For Each p As KeyValuePair(Of String, Object) In Parameters
					t.Parameters.AddWithValue(p.Key, p.Value)
				Next
			End If
			t.Connection = m_MyOpenConnection
			m_MyOpenConnection.Open()

			Try
				ExecuteStoredProcedure = EvrorenCInt(t.ExecuteScalar(), 0)
			Catch ex As Exception
				SaveQuerryError(sSql + vbCrLf + Parameters.ToStringFlatDicti(), ex.Message)
			End Try
			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()

		End Using

	End Function
	''' <summary>
	''' Returns ExecuteScalar's value. That value is Nothing when the query yields no rows and
	''' DBNull when the first value is NULL. Any execution error also becomes DBNull.Value, so
	''' callers cannot tell an error from a NULL. The two-argument overload maps both cases to a
	''' default.
	''' </summary>
	Public Function GetDataScalar(ByVal sSql As String) As Object
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			Dim sqlComm As New MySqlCommand(sSql, m_MyOpenConnection)
			m_MyOpenConnection.Open()
			Try
				GetDataScalar = sqlComm.ExecuteScalar()
			Catch ex As Exception
				GetDataScalar = DBNull.Value
			End Try

			sqlComm.Dispose()
			sqlComm = Nothing


			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()

		End Using

	End Function


	''' <summary>
	''' Reads the current date and time from the MySQL server rather than the local clock. Errors
	''' are not caught here.
	''' </summary>
	Public Function GetCurrentDateTime() As DateTime
		Dim Query As String = "SELECT NOW();"
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			Dim sqlComm As New MySqlCommand(Query, m_MyOpenConnection)
			m_MyOpenConnection.Open()

			GetCurrentDateTime = CDate(sqlComm.ExecuteScalar())

			sqlComm.Dispose()
			sqlComm = Nothing


			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()

		End Using

	End Function

	''' <summary>
	''' Calls GetDataScalar with False as the default. A client without a row, a non-commercial
	''' client, or a NULL column all give False. Otherwise the column value is converted to Boolean
	''' on return.
	''' </summary>
	Public Function AddressRecuSecondaire(ByVal FKClients As Integer) As Boolean
		Return GetDataScalar(String.Format(QuerryAddressSecondaire, "RecuSec", FKClients), False)
	End Function
	Public Function AddressFactureSecondaire(ByVal FKClients As Integer) As Boolean
		Return GetDataScalar(String.Format(QuerryAddressSecondaire, "FactureSec", FKClients), False)
	End Function
	Public Function AddressCommunicationSecondaire(ByVal FKClients As Integer) As Boolean
		Return GetDataScalar(String.Format(QuerryAddressSecondaire, "CommunicationSec", FKClients), False)
	End Function
	Public Function AddressChequeSecondaire(ByVal FKClients As Integer) As Boolean
		Return GetDataScalar(String.Format(QuerryAddressSecondaire, "ChequeSec", FKClients), False)
	End Function


	''' <summary>
	''' Formats the server's current time with DateSelberix, passing 0 as the second argument;
	''' GetDateEN passes 1.
	''' </summary>
	Public Function GetDateFR() As String
		Return GetDataScalar("SELECT DateSelberix(NOW(),0)").ToString()
	End Function

	Public Function GetDateEN() As String
		Return GetDataScalar("SELECT DateSelberix(NOW(),1)").ToString()
	End Function



	''' <summary>
	''' Maps both no row (Nothing) and NULL or error (DBNull) to DefaultValue. Any other value is
	''' returned unchanged, including an empty string.
	''' </summary>
	Public Function GetDataScalar(ByVal sSql As String, DefaultValue As Object) As Object

		Dim value As Object = GetDataScalar(sSql)
		If IsDBNull(value) Then
			Return DefaultValue
		End If

		If IsNothing(value) Then
			Return DefaultValue
		End If
		Return value
	End Function

	Public Function GetDataScalarNumeric(ByVal sSql As String) As Double
		Return GetDataScalarNumeric(sSql, 0)
	End Function
	''' <summary>
	''' Falls back to DefaultValue for no row, NULL, an error, blank text, or anything IsNumeric
	''' rejects. For example, "12.5" gives 12.5, while "abc" or "  " gives the default.
	''' </summary>
	Public Function GetDataScalarNumeric(ByVal sSql As String, DefaultValue As Double) As Double

		Dim value As Object = GetDataScalar(sSql)
		If IsDBNull(value) Then
			Return DefaultValue
		End If

		If IsNothing(value) Then
			Return DefaultValue
		End If
		If value.ToString().Trim() = "" Then
			Return DefaultValue
		End If
		If Not IsNumeric(value) Then
			Return DefaultValue
		End If
		Return CDbl(value)
	End Function

	''' <summary>
	''' Local counterpart of the two-argument GetDataScalar. It runs against SQL Server CE under the
	''' instance mutex and maps Nothing or DBNull to DefaultValue.
	''' </summary>
	Public Function GetDataScalarLocal(ByVal sSql As String, DefaultValue As Object) As Object

		Dim value As Object = GetDataScalarLocal(sSql)
		If IsDBNull(value) Then
			Return DefaultValue
		End If

		If IsNothing(value) Then
			Return DefaultValue
		End If
		Return value
	End Function


	Public Function GetDataScalarLocal(ByVal sSql As String) As Object
		Return InternalGetDataScalarLocal(sSql)
	End Function


	''' <summary>
	''' Fills a dataset from a remote query, loading the source schema (keys, types) before the
	''' data. The query text is passed to Fill as the source table name. It is also stored in
	''' Ds.Query so UpdateDataSet can rebuild an adapter from it.
	''' </summary>
	Public Function GetDataSet(ByVal sSql As String) As cEvrorenDataSet
		Dim Ds As New cEvrorenDataSet()
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)

			Dim MyOpenAdapter As New MySqlDataAdapter(sSql, m_MyOpenConnection)
			m_MyOpenConnection.Open()

			Dim MyOpenBuilder As New MySqlCommandBuilder(MyOpenAdapter)
			Ds.Query = sSql
			MyOpenAdapter.FillSchema(Ds, SchemaType.Source)
			MyOpenAdapter.Fill(Ds, sSql)

			MyOpenAdapter.Dispose()
			MyOpenAdapter = Nothing

			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()

		End Using

		Return Ds
	End Function


	''' <summary>
	''' Fills a dataset from a stored procedure call. Any failure, including opening the connection,
	''' is logged with the parameter list, and an empty or partly filled dataset is returned instead
	''' of an exception. Parameters is enumerated inside the Try, so passing Nothing ends up in that
	''' logged-failure path.
	''' </summary>
	Public Function GetDataSetFromStoredProcedure(ByVal sSql As String, ByVal Parameters As Dictionary(Of String, Object)) As cEvrorenDataSet
		Dim Ds As New cEvrorenDataSet()
		Dim MyOpenAdapter As New MySqlDataAdapter()
		Dim MyOpenCmd As New MySqlCommand()
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)

			Try
				MyOpenCmd.CommandType = CommandType.StoredProcedure
				MyOpenCmd.CommandText = sSql
				For Each p As KeyValuePair(Of String, Object) In Parameters
					MyOpenCmd.Parameters.AddWithValue(p.Key, p.Value)
				Next
				MyOpenCmd.Connection = m_MyOpenConnection
				MyOpenAdapter.SelectCommand = MyOpenCmd
				m_MyOpenConnection.Open()

				Ds.Query = sSql
				MyOpenAdapter.FillSchema(Ds, SchemaType.Source)
				MyOpenAdapter.Fill(Ds)

				MyOpenAdapter.Dispose()
				MyOpenAdapter = Nothing

				m_MyOpenConnection.Close()
				m_MyOpenConnection.Dispose()

			Catch ex As Exception
				SaveQuerryError(sSql & vbCrLf & Parameters.ToStringFlatDicti(), ex.Message)
			End Try
		End Using
		Return Ds
	End Function


	Public Function GetDataSetLocal(ByVal sSql As String) As cEvrorenDataSet
		Return InternalGetDataSetLocal(sSql)
	End Function


	''' <summary>
	''' Loads a remote query into a cEvrorenDataTable and keeps the adapter on the table
	''' (MySqlAdater) for later saves. The schema is loaded only when GetShema is True. Errors while
	''' filling are swallowed and leave an empty or partial table. Failure to open the connection
	''' shows a "connection lost" message. A table object is always returned, never Nothing. A
	''' column named UpdateDate gets the load time as its default, so rows added later are stamped
	''' with that moment.
	''' </summary>
	Public Function GetDataTable(ByVal sSql As String, Optional ByVal GetShema As Boolean = False) As cEvrorenDataTable
		Dim MyOpenAdapter As MySqlDataAdapter
		Dim MyOpenBuilder As MySqlCommandBuilder
		Dim Dt As New cEvrorenDataTable()
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			MyOpenAdapter = New MySqlDataAdapter(sSql, m_MyOpenConnection)

			Try
				m_MyOpenConnection.Open()

				MyOpenBuilder = New MySqlCommandBuilder(MyOpenAdapter)

				Try
					If GetShema Then
						MyOpenAdapter.FillSchema(Dt, SchemaType.Source)
					End If
					Dt.Query = sSql
					MyOpenAdapter.Fill(Dt)
					Dt.MySqlAdater = MyOpenAdapter
					If (Dt.Columns.Contains("UpdateDate")) Then
						Dt.Columns.Item("UpdateDate").DefaultValue = Now
					End If
				Catch ex As Exception
				End Try

				m_MyOpenConnection.Close()
				m_MyOpenConnection.Dispose()
			Catch ex As Exception
				MsgBox("Connection perdu. Assurez-vous d'avoir accès au réseau, internet.", MsgBoxStyle.Critical)
			End Try
		End Using

		Return Dt

	End Function

	''' <summary>
	''' Same as GetDataTable but with AllowUserVariables on. The previous WithVariableString is
	''' restored afterwards, so a caller already in variable mode keeps it.
	''' </summary>
	Public Function GetDataTableWithVariable(ByVal sSql As String, Optional ByVal GetShema As Boolean = False) As cEvrorenDataTable
		Dim tempWithVarialbe = WithVariableString
		WithVariableString = "AllowUserVariables=true;"
		GetDataTableWithVariable = GetDataTable(sSql, GetShema)
		WithVariableString = tempWithVarialbe
	End Function

	''' <summary>
	''' Appends one line to log.txt in g_FolderIntermediaireTemp; the StreamWriter in append mode
	''' creates the file when it does not exist.
	''' </summary>
	Private Sub GenerateLog(ssql As String)
		Using objWriter As New System.IO.StreamWriter(g_FolderIntermediaireTemp & "log.txt", True)

			objWriter.WriteLine(ssql)

		End Using

	End Sub

	''' <summary>
	''' Stored-procedure version of GetDataTable, without loading the schema. Failures are logged
	''' with the parameters, and an empty or partial table is returned.
	''' </summary>
	Public Function GetDataTableFromStoredProcedure(ByVal sSql As String, ByVal Parameters As Dictionary(Of String, Object)) As cEvrorenDataTable
		Dim Dt As New cEvrorenDataTable()
		Dim MyOpenAdapter As New MySqlDataAdapter()
		Dim MyOpenCmd As New MySqlCommand()
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)

			Try
				MyOpenCmd.CommandType = CommandType.StoredProcedure
				MyOpenCmd.CommandText = sSql
				For Each p As KeyValuePair(Of String, Object) In Parameters
					MyOpenCmd.Parameters.AddWithValue(p.Key, p.Value)
				Next
				MyOpenCmd.Connection = m_MyOpenConnection
				MyOpenAdapter.SelectCommand = MyOpenCmd

				m_MyOpenConnection.Open()

				Dim MyOpenBuilder As New MySqlCommandBuilder(MyOpenAdapter)

				Dt.Query = sSql
				MyOpenAdapter.Fill(Dt)
				Dt.MySqlAdater = MyOpenAdapter
			Catch ex As Exception
				SaveQuerryError(sSql & vbCrLf & Parameters.ToStringFlatDicti(), ex.Message)
			End Try
		End Using

		Return Dt
	End Function

	Public Function GetDataTableLocalWithCommands(ByVal sSql As String) As cEvrorenDataTable
		Return InternalGetDataTableLocalWithCommands(sSql)
	End Function

	Public Function GetDataTableLocalWithCommands(ByVal sSql As String, PKField As String) As cEvrorenDataTable
		Return InternalGetDataTableLocalWithCommands(sSql, PKField)
	End Function

	Public Function GetDataTableWithCommands(ByVal sSql As String, ByVal PKField As String, Optional TableName As String = "") As cEvrorenDataTable
		Dim MyOpenAdapter As MySqlDataAdapter
		Dim MyOpenBuilder As MySqlCommandBuilder
		Dim Dt As New cEvrorenDataTable()

		Dim myUpdateCommand As MySqlCommand
		Dim myDeletecommand As MySqlCommand
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			Dt.PrimaryKeyColumnName = PKField
			MyOpenAdapter = New MySqlDataAdapter(sSql, m_MyOpenConnection)
			m_MyOpenConnection.Open()

			MyOpenBuilder = New MySqlCommandBuilder(MyOpenAdapter)

			myUpdateCommand = MyOpenBuilder.GetUpdateCommand()
			myDeletecommand = MyOpenBuilder.GetDeleteCommand()

			Dim StartWhereUpdate As Integer = myUpdateCommand.CommandText.IndexOf("WHERE")
			' This IndexOf is relative to the WHERE substring, so adding StartWhereUpdate turns it
			' into a position in the full command text.
			Dim StartWhereUpdatePK As Integer = StartWhereUpdate + myUpdateCommand.CommandText.Substring(StartWhereUpdate).IndexOf("`" & PKField)
			Dim WhereClauseUpdate As String = myUpdateCommand.CommandText.Substring(StartWhereUpdatePK, myUpdateCommand.CommandText.Substring(StartWhereUpdatePK).IndexOf(")"))

			Dim StartWhereDelete As Integer = myDeletecommand.CommandText.IndexOf("WHERE")
			Dim StartWhereDeletePK As Integer = StartWhereDelete + myDeletecommand.CommandText.Substring(StartWhereDelete).IndexOf("`" & PKField)
			Dim WhereClauseDelete As String = myDeletecommand.CommandText.Substring(StartWhereDeletePK, myDeletecommand.CommandText.Substring(StartWhereDeletePK).IndexOf(")"))

			' Leftover parentheses and any WHERE word inside the extracted piece are removed
			' before it is joined back after the SET part.
			myUpdateCommand.CommandText = myUpdateCommand.CommandText.Substring(0, StartWhereUpdate) + " Where " + WhereClauseUpdate.Replace("(", "").Replace(")", "").Replace("Where", "").Replace("WHERE", "")
			myDeletecommand.CommandText = myDeletecommand.CommandText.Substring(0, StartWhereDelete) + " Where " + WhereClauseDelete.Replace("(", "").Replace(")", "").Replace("Where", "").Replace("WHERE", "")

			Dt.P_MySqlAdater.InsertCommand = MyOpenBuilder.GetInsertCommand()
			Dt.P_MySqlAdater.UpdateCommand = myUpdateCommand
			Dt.P_MySqlAdater.DeleteCommand = myDeletecommand

			MyOpenAdapter.FillSchema(Dt, SchemaType.Source)
			Dt.Query = sSql
			MyOpenAdapter.Fill(Dt)
			Dt.MySqlAdater = MyOpenAdapter
			Dim schema As New cEvrorenDataTable()
			' When TableName is given, column defaults come from SHOW COLUMNS run on
			' G_DBConnection, skipping NULL and CURRENT_TIMESTAMP defaults. Without TableName, an
			' empty table with only a Field column makes every lookup below find nothing.
			If Not StringExtension.IsNullOrEmpty(TableName) Then
				schema = G_DBConnection.GetDataTable(String.Format("SHOW COLUMNS FROM {0} WHERE `Default` IS NOT NULL AND `Default` <> 'CURRENT_TIMESTAMP';", TableName), False)
			Else
				schema.Columns.Add("Field")
			End If

			' Each non-key column is recorded in OriginalColumns, which UpdateDataTableWithCommand
			' uses to build its INSERT. A server default other than "current_timestamp()" becomes
			' the column's DefaultValue, so new rows start with it.
			For Each c As DataColumn In Dt.Columns
				If c.ColumnName <> Dt.PrimaryKeyColumnName Then

					' The column name is placed inside single quotes in a DataTable filter
					' expression.
					Dim Drs As DataRow() = schema.Select("Field = '" & c.ColumnName & "'")

					Dt.OriginalColumns.Add(c)
					If Drs.Count > 0 AndAlso Drs(0)("Default").ToString() <> "current_timestamp()" Then
						c.DefaultValue = Drs(0)("Default")
					End If

				End If
			Next

			If (Dt.Columns.Contains("UpdateDate")) Then
				Dt.Columns.Item("UpdateDate").DefaultValue = Now
			End If

			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()

		End Using
		Return Dt
	End Function


	''' <summary>
	''' Rebuilds a stored file from chunk rows selected by FKColName = PK and ordered by PKColName.
	''' ChunckCol is the select list and must yield FileSize and FileData columns. No rows throws
	''' "No file found". Each FileData buffer is sized FileSize + 1, because ReDim takes the upper
	''' bound, and GetUpperBound(0) bytes are written, which equals FileSize. A chunk with FileSize
	''' 1048576 therefore adds exactly 1048576 bytes. The returned stream is positioned at its end,
	''' so callers must rewind it before reading.
	''' </summary>
	Public Function GetExecFromBD(ByVal PK As Integer, ByVal Table As String,
																	ByVal PKColName As String, ByVal FKColName As String, ByVal ChunckCol As String) As IO.MemoryStream
		Dim ReadBuffer(,) As Byte
		Dim m_CommandText As String = "SELECT {0} FROM {1} WHERE {2} = {3} ORDER BY {4};"
		Dim FileData() As Byte
		Dim FileStream As IO.MemoryStream = New IO.MemoryStream()
		Dim StartIndex As Integer
		Dim intFileSize As Integer
		Dim intBufferSize As Integer
		Dim intBytesRead As Integer
		Dim msmCmd As MySqlCommand
		Dim msdr As MySqlDataReader
		Dim intByte As Integer
		Dim intGetByte As Integer
		msmCmd = New MySqlCommand()

		StartIndex = 0
		intFileSize = 0

		intBufferSize = 1048576 '1MoB
		intBytesRead = 0
		intGetByte = 0
		Using myConn As MySqlConnection = New MySqlConnection(MyConnectionString & WithVariableString)

			msmCmd.Connection = myConn
			myConn.Open()
			msmCmd.CommandText = String.Format(m_CommandText, ChunckCol, Table, FKColName, PK, PKColName)
			msdr = msmCmd.ExecuteReader()

			If Not msdr.HasRows Then
				Throw New Exception("No file found")
			End If
			'Read file by using datareader

			While msdr.Read()
				ReDim FileData(msdr.GetInt32(msdr.GetOrdinal("FileSize")))
				intGetByte = msdr.GetBytes(msdr.GetOrdinal("FileData"), 0, FileData, 0, FileData.GetUpperBound(0) + 1)
				FileStream.Write(FileData, 0, FileData.GetUpperBound(0))
				' Counts chunks read, not bytes.
				intFileSize += 1
			End While

			msmCmd.Parameters.Clear()
			myConn.Close()
			myConn.Dispose()

		End Using

		Return FileStream
	End Function

	''' <summary>
	''' Same chunk reassembly for tables keyed by FileID and ordered by PKFileChunk, with progress
	''' reporting. A count query gives the total. The callback receives {0, total} before reading
	''' and {n, total} after the n-th chunk. ExtraCol replaces * and must still include FileSize and
	''' FileData. The returned stream is left at its end.
	''' </summary>
	Public Function GetFileFromBD(ByVal PK As Integer, ByVal Table As String, FuntionToCall As g_FunctionStocker, Optional ExtraCol As String = "") As IO.MemoryStream
		Dim ReadBuffer(,) As Byte
		Dim FileData() As Byte
		Dim FileStream As IO.MemoryStream = New IO.MemoryStream()
		Dim StartIndex As Integer
		Dim intFileSize As Integer
		Dim intBufferSize As Integer
		Dim intBytesRead As Integer
		Dim mySqlCmd As MySqlCommand
		Dim myReader As MySqlDataReader
		Dim intByte As Integer
		Dim intGetByte As Integer
		Dim ChunkCount As Integer
		Dim ReadUntilIndex As Integer


		mySqlCmd = New MySqlCommand()
		StartIndex = 0
		intFileSize = 0
		intBufferSize = 1048576 '1MoB
		intBytesRead = 0
		intGetByte = 0
		Using myConn As MySqlConnection = New MySqlConnection(MyConnectionString & WithVariableString)
			mySqlCmd.Connection = myConn
			myConn.Open()

			mySqlCmd.CommandText = "Select Count(*) from " & Table & " where FileID = " & PK & " ORDER BY PKFileChunk "
			ChunkCount = CInt(mySqlCmd.ExecuteScalar)

			mySqlCmd.CommandText = "Select * from " & Table & " where FileID = " & PK & " ORDER BY PKFileChunk "
			If ExtraCol <> "" Then
				mySqlCmd.CommandText = "Select " & ExtraCol & " from " & Table & " where FileID = " & PK & " ORDER BY PKFileChunk "
			End If

			myReader = mySqlCmd.ExecuteReader()

			If Not myReader.HasRows Then
				Throw New Exception("No file found")
			End If
			If FuntionToCall IsNot Nothing Then
				FuntionToCall.Invoke(New Integer() {intFileSize, ChunkCount})
			End If
			'Read file by using datareader
			While myReader.Read()
				ReDim FileData(myReader.GetInt32(myReader.GetOrdinal("FileSize")))
				intGetByte = myReader.GetBytes(myReader.GetOrdinal("FileData"), 0, FileData, 0, FileData.GetUpperBound(0) + 1)
				FileStream.Write(FileData, 0, FileData.GetUpperBound(0))
				intFileSize += 1
				If FuntionToCall IsNot Nothing Then
					FuntionToCall.Invoke(New Integer() {intFileSize, ChunkCount})
				End If
			End While

			mySqlCmd.Parameters.Clear()
			myConn.Close()
			myConn.Dispose()

		End Using

		Return FileStream
	End Function

	''' <summary>
	''' Returns the chunks as one concatenated string. With readAsString the server converts
	''' FileData to utf8 text; otherwise GetString reads the raw column through the reader. The
	''' callback here receives an ArrayList holding the chunk count as a string and the total, not
	''' the Integer array that GetFileFromBD passes. No rows throws "No file found".
	''' </summary>
	Public Function GetFileAsStringFromBD(ByVal PK As Integer, ByVal Table As String, FuntionToCall As g_FunctionStocker, Optional readAsString As Boolean = False) As String
		Dim ReadBuffer(,) As Byte
		Dim FileData() As Byte
		Dim strFile As String = ""
		Dim StartIndex As Integer
		Dim intFileSize As Integer
		Dim intBufferSize As Integer
		Dim intBytesRead As Integer
		Dim mySqlCmd As MySqlCommand
		Dim myReader As MySqlDataReader
		Dim intByte As Integer
		Dim intGetByte As Integer
		Dim ChunkCount As Integer
		Dim ReadUntilIndex As Integer


		mySqlCmd = New MySqlCommand()
		StartIndex = 0
		intFileSize = 0
		intBufferSize = 1048576 '1MoB
		intBytesRead = 0
		intGetByte = 0
		Using myConn As MySqlConnection = New MySqlConnection(MyConnectionString & WithVariableString)
			mySqlCmd.Connection = myConn
			myConn.Open()

			mySqlCmd.CommandText = "Select Count(*) from " & Table & " where FileID = " & PK & " ORDER BY PKFileChunk "
			ChunkCount = CInt(mySqlCmd.ExecuteScalar)
			If readAsString Then
				mySqlCmd.CommandText = "Select CONVERT(FileData USING utf8) AS FileData FROM " & Table & " where FileID = " & PK & " ORDER BY PKFileChunk "

			Else
				mySqlCmd.CommandText = "Select * from " & Table & " where FileID = " & PK & " ORDER BY PKFileChunk "

			End If

			myReader = mySqlCmd.ExecuteReader()

			If Not myReader.HasRows Then
				Throw New Exception("No file found")
			End If
			If FuntionToCall IsNot Nothing Then
				Dim ArgList As New ArrayList
				ArgList.Add(intFileSize.ToString)
				ArgList.Add(ChunkCount)
				FuntionToCall.Invoke(ArgList)
			End If
			'Read file by using datareader
			While myReader.Read()
				strFile += myReader.GetString("FileData")
				intFileSize += 1
				If FuntionToCall IsNot Nothing Then
					Dim ArgList As New ArrayList
					ArgList.Add(intFileSize.ToString)
					ArgList.Add(ChunkCount)
					FuntionToCall.Invoke(ArgList)
				End If
			End While

			mySqlCmd.Parameters.Clear()
			myConn.Close()
			myConn.Dispose()

		End Using

		Return strFile
	End Function

	''' <summary>
	''' Keys and values are enumerated from the same dictionary, so their orders match and field i
	''' is paired with value i.
	''' </summary>
	Public Function Insert(ByVal Table As String, ByVal FieldsValues As Dictionary(Of String, String)) As Integer
		Return Insert(Table, New ArrayList(FieldsValues.Select(Function(item) item.Key).ToArray()), New ArrayList(FieldsValues.Select(Function(item) item.Value).ToArray()))
	End Function

	Public Function Insert(ByVal Table As String, ByVal FieldsValues As Dictionary(Of String, Object)) As Integer
		Return Insert(Table, New ArrayList(FieldsValues.Select(Function(item) item.Key).ToArray()), New ArrayList(FieldsValues.Select(Function(item) item.Value).ToArray()))
	End Function

	Public Function Insert(ByVal Table As String, ByVal Fields As List(Of String), ByVal Values As List(Of String)) As Integer
		Return Insert(Table, New ArrayList(Fields), New ArrayList(Values))
	End Function

	Public Function Insert(ByVal Table As String, ByVal Fields As ArrayList, ByVal Values As ArrayList) As Integer
		Dim ColumnNames As String = ""
		Dim ColumnValues As String = ""
		Dim FieldIndex As Integer = 0
		Dim MyOpenCmd As New MySqlCommand
		Dim m_CommandText As String = ""
		Dim Insertkey As Integer = -1
		For Each Field As String In Fields
			ColumnNames &= "`" & Field & "`, "
			ColumnValues &= "@Param" & FieldIndex.ToString("00") & ", "
			MyOpenCmd.Parameters.AddWithValue("@Param" & FieldIndex.ToString("00"), Values.Item(FieldIndex))
			FieldIndex += 1
		Next

		ColumnNames = ColumnNames.Substring(0, ColumnNames.Length - 2)
		ColumnValues = ColumnValues.Substring(0, ColumnValues.Length - 2)

		m_CommandText = "INSERT INTO " & Table & "(" & ColumnNames & ") VALUES (" & ColumnValues & ")"

		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			MyOpenCmd.CommandText = m_CommandText
			MyOpenCmd.Connection = m_MyOpenConnection
			Dim nextKey As Integer

			m_MyOpenConnection.Open()
			Try
				MyOpenCmd.ExecuteNonQuery()
			Catch ex As Exception
				SaveQuerryError(m_CommandText, ex.Message)
				Throw
			End Try
			MyOpenCmd.Parameters.Clear()
			' LAST_INSERT_ID is tracked per connection, so it must run on the same open connection
			' as the INSERT. On this fresh connection it gives 0 when the table has no
			' auto-increment column, and 0 is also used if reading it fails.
			MyOpenCmd.CommandText = "SELECT LAST_INSERT_ID()"
			nextKey = 0
			Try
				nextKey = CInt(MyOpenCmd.ExecuteScalar())
			Catch key As Exception
				nextKey = 0
			End Try

			Insertkey = nextKey
			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()
		End Using

		Return Insertkey
	End Function

	''' <summary>
	''' Reads the whole file into memory and inserts the mime type, byte count and content as one
	''' row, then returns the new row's auto-increment key. In the path, "''" becomes "'". "/" is
	''' removed when the directory separator is not "/" and kept otherwise. A single Read call fills
	''' the buffer.
	''' </summary>
	Public Function SaveMMSImageToBD(ByVal pathSource As String, ByVal Table As String, ByVal mime As String) As Integer
		Dim ReadBuffer(,) As Byte
		Dim FileData() As Byte

		Dim m_CommandText As String

		Using fsSource As IO.FileStream = New IO.FileStream(pathSource.Replace("''", "'").Replace("/", If(IO.Path.DirectorySeparatorChar = "/"c, "/", "")), IO.FileMode.Open, IO.FileAccess.Read)

			Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
				Dim MyOpenCmd As New MySqlCommand()
				MyOpenCmd.Connection = m_MyOpenConnection
				m_MyOpenConnection.Open()

				Dim intBytesRead As Integer
				Dim intFileSize As Integer
				intFileSize = CInt(fsSource.Length)
				ReDim FileData(intFileSize - 1)
				intBytesRead = fsSource.Read(FileData, 0, intFileSize)

				MyOpenCmd.Parameters.Clear()
				MyOpenCmd.Parameters.AddWithValue("@File", FileData)
				MyOpenCmd.Parameters.AddWithValue("@FileSize", FileData.GetUpperBound(0) + 1)
				MyOpenCmd.Parameters.AddWithValue("@FileMime", mime)
				MyOpenCmd.CommandText = "Insert Into " & Table & " (FileTypeHTML,FileSize,Chunk) Values (@FileMime,@FileSize,@File)"

				MyOpenConnectionOpen()
				MyOpenCmd.ExecuteNonQuery()
				MyOpenCmd.Parameters.Clear()
				'Cherche le last insert
				MyOpenCmd.CommandText = "SELECT LAST_INSERT_ID()"
				Return CInt(MyOpenCmd.ExecuteScalar())

			End Using
		End Using

	End Function

	''' <summary>
	''' Copies the file into memory, rewinds the copy, and passes it with the file's name to the
	''' stream overload. Any exception, including a missing file, returns -2.
	''' </summary>
	Public Function SaveFileToBD(ByVal pathSource As String, ByVal Table As String, ByVal FKCabinet As String, ByVal FKSuccursale As String, ByVal FKFicheClient As String, ByVal FileIDOriginal As String, ByVal FuntionToCall As g_FunctionStocker, ByVal FileType As String, ByVal Uploader As Integer, Optional Life As Integer = -1, Optional ByVal ChunkSize As Integer = 1048576, Optional Wait As Integer = 0, Optional VersionNum As String = "0", Optional ByVal DateFile As Date = Nothing) As Integer
		Dim FileName As String = IO.Path.GetFileName(pathSource)
		Try
			Using fsSource As IO.FileStream = New IO.FileStream(pathSource.Replace("''", "'").Replace("/", If(IO.Path.DirectorySeparatorChar = "/"c, "/", "")), IO.FileMode.Open, IO.FileAccess.Read)
				Using ms = New IO.MemoryStream()
					fsSource.CopyTo(ms)
					ms.Position = 0
					Return SaveFileToBD(ms, Table, FKCabinet, FKSuccursale, FKFicheClient, FileIDOriginal, FileName, FuntionToCall, FileType, Uploader, Life, ChunkSize, Wait, VersionNum, DateFile)

				End Using

			End Using

		Catch ex As Exception
			Return -2
		End Try

	End Function

	''' <summary>
	''' Encodes Texte as UTF-8 (GetBytes writes no byte-order mark) and stores it like a file under
	''' FileName.
	''' </summary>
	Public Function SaveStringToBD(ByVal Texte As String, ByVal FileName As String, ByVal Table As String, ByVal FKCabinet As String, ByVal FKSuccursale As String, ByVal FKFicheClient As String, ByVal FileIDOriginal As String, ByVal FuntionToCall As g_FunctionStocker, ByVal FileType As String, ByVal Uploader As Integer, Optional Life As Integer = -1, Optional ByVal ChunkSize As Integer = 1048576, Optional Wait As Integer = 0, Optional VersionNum As String = "0", Optional ByVal DateFile As Date = Nothing) As Integer
		Dim objUTF8 As New System.Text.UTF8Encoding
		Dim arrUTF8Bytes() As Byte = objUTF8.GetBytes(Texte)
		Dim ms = New IO.MemoryStream(arrUTF8Bytes)
		Return SaveFileToBD(ms, Table, FKCabinet, FKSuccursale, FKFicheClient, FileIDOriginal, FileName, FuntionToCall, FileType, Uploader, Life, ChunkSize, Wait, VersionNum, DateFile)

	End Function

	''' <summary>
	''' Stores a stream as a chunked file plus one header row. It returns the header row's key, -2
	''' for an empty stream, or -3 when anything fails after the connection object is created.
	''' Chunks go into a table named Table &amp; "Chunk" plus the DateFile month in yyyy_MM form,
	''' which is created on demand with the first chunk. The first chunk's key becomes FileID for
	''' every chunk and for the header, which is how GetFileFromBD finds them again. The header's
	''' Status is "Uploading" until every chunk is written, then "Uploaded".
	''' </summary>
	Public Function SaveFileToBD(ByVal fsSource As IO.Stream, ByVal Table As String, ByVal FKCabinet As String, ByVal FKSuccursale As String, ByVal FKFicheClient As String, ByVal FileIDOriginal As String, ByVal FileName As String, ByVal FuntionToCall As g_FunctionStocker, ByVal FileType As String, ByVal Uploader As Integer, Optional Life As Integer = -1, Optional ByVal ChunkSize As Integer = 1048576, Optional Wait As Integer = 0, Optional VersionNum As String = "0", Optional ByVal DateFile As Date = Nothing) As Integer
		Dim fileSize As Long
		Dim FileData() As Byte
		Dim ParentPK As Integer
		Dim newFilePk As Integer
		Dim command As New MySqlCommand()
		Dim intChunk As Integer
		Dim intBytesRead As Integer
		Dim intReadCount As Integer
		If Life = -1 Then
			Life = g_FileLifeInMonth
		End If
		Dim md5Obj As New MD5CryptoServiceProvider()
		' ComputeHash reads the stream to its end, which is why the loop sets Position explicitly
		' before every chunk read.
		md5Obj.ComputeHash(fsSource)
		Dim intFileSizeRemaining As Integer
		' CInt of a length above Integer.MaxValue throws here, before the Try blocks, so that
		' exception reaches the caller.
		intFileSizeRemaining = CInt(fsSource.Length)
		fileSize = CInt(fsSource.Length)
		intBytesRead = 0
		intChunk = 0

		'------------------------ Create the command object bind it to the data parameter ------------------
		Dim FilesDate As String = ""
		' Total progress steps. A 2.5 MiB stream with the default 1 MiB chunks needs 3 chunks,
		' which gives 4; the extra step is reported after the final status update as {4, 4}.
		Dim chunkNumber As Integer = CInt(Math.Ceiling(intFileSizeRemaining / ChunkSize)) + 1
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)

			command.Connection = m_MyOpenConnection
			Try
				m_MyOpenConnection.Open()
				' A Date left at Nothing equals the default date, so it is replaced by the current
				' time. This date chooses the chunk table's month and fills FilesDate.
				If DateFile = Nothing Then
					DateFile = Now
				End If

				Try
					' Builds the MD5 as uppercase hex, two characters per byte, 32 characters in
					' all.
					Dim md5bytes As Byte() = md5Obj.Hash
					Dim md5 As New StringBuilder()
					For Each md5byte As Byte In md5bytes
						md5.Append(String.Format("{0:X2}", md5byte))
					Next
					' Empty stream: nothing is written, and the Return inside Using still disposes
					' the connection.
					If intFileSizeRemaining = 0 Then
						Return -2
					End If
					If FuntionToCall IsNot Nothing Then
						FuntionToCall.Invoke(New Integer() {intChunk, chunkNumber})
					End If

					While intFileSizeRemaining > 0
						' Each chunk starts at its own offset; the third chunk (intChunk 2) starts
						' at byte 2 * ChunkSize.
						fsSource.Position = intChunk * ChunkSize
						If intFileSizeRemaining > ChunkSize Then
							ReDim FileData(ChunkSize - 1)
							intReadCount = fsSource.Read(FileData, 0, ChunkSize)
						Else
							ReDim FileData(intFileSizeRemaining - 1)
							intReadCount = fsSource.Read(FileData, 0, intFileSizeRemaining)
						End If
						If intReadCount = 0 Then
							Exit While
						End If

						intBytesRead += intReadCount
						intFileSizeRemaining -= intReadCount
						command.Parameters.Clear()

						command.Parameters.AddWithValue("@File", FileData)
						command.Parameters.AddWithValue("@FileSize", FileData.GetUpperBound(0) + 1)
						' First chunk: insert it, read its key, set FileID to that key on the same
						' row, then insert the header row that references it.
						If intChunk = 0 Then
							Fichier.CreateTableChunkIfNotExist(Table & "Chunk" & DateFile.ToString("yyyy_MM"))
							command.CommandText = "Insert Into " & Table & "Chunk" & DateFile.ToString("yyyy_MM") & " (FileData,FileSize) Values (@File,@FileSize)"
							MyOpenConnectionOpen()
							command.ExecuteNonQuery()
							command.Parameters.Clear()
							'Cherche le last insert
							command.CommandText = "SELECT LAST_INSERT_ID()"
							ParentPK = CInt(command.ExecuteScalar())

							'ajout fileID dans chunk apres realisation que ajouter aux autres nouveau chunk non possible
							command.CommandText = "Update " & Table & "Chunk" & DateFile.ToString("yyyy_MM") & " set FileID =" & ParentPK & " Where PKFileChunk =" & ParentPK
							MyOpenConnectionOpen()
							command.ExecuteNonQuery()
							command.Parameters.Clear()
							'remplissage des champs de la table principale
							command.Parameters.AddWithValue("@FileName", FileName)
							command.Parameters.AddWithValue("@FileSize", fileSize)
							command.Parameters.AddWithValue("@FileID", ParentPK)
							command.Parameters.AddWithValue("@FKCabinet", FKCabinet)
							command.Parameters.AddWithValue("@FKSuccursale", FKSuccursale)
							command.Parameters.AddWithValue("@FKFicheClient", FKFicheClient)
							command.Parameters.AddWithValue("@MD5", md5.ToString)
							command.Parameters.AddWithValue("@Status", "Uploading")
							command.Parameters.AddWithValue("@Uploader", Uploader)
							command.Parameters.AddWithValue("@FilesDate", DateFile.ToMysqlDateString())
							' A FileIDOriginal that does not convert to 1 or more links the header
							' to this upload's own FileID.
							If EvrorenCInt(FileIDOriginal, 0) < 1 Then
								command.Parameters.AddWithValue("@FileIDOriginal", ParentPK)
							Else
								command.Parameters.AddWithValue("@FileIDOriginal", FileIDOriginal)
							End If

							command.Parameters.AddWithValue("@FileType", FileType)
							command.CommandText = "INSERT INTO " & Table & " (FileName,FileID,FileType,FileSize,FKCabinet,FKSuccursale,FileIDOriginal,FKFicheClient,MD5,Status,Uploader,FilesDate) VALUES (@FileName,@FileID,@FileType,@FileSize,@FKCabinet,@FKSuccursale,@FileIDOriginal,@FKFicheClient,@MD5,@Status,@Uploader,@FilesDate)"
							MyOpenConnectionOpen()
							command.ExecuteNonQuery()

							'Cherche le last insert
							command.CommandText = "SELECT LAST_INSERT_ID()"
							' newFilePk is the header row's key, and it is what gets returned.
							' ParentPK, the chunk key used as FileID, is a different number.
							newFilePk = CInt(command.ExecuteScalar())
						Else
							' Later chunks carry FileID directly in their insert.
							command.Parameters.AddWithValue("@FileID", ParentPK)
							command.CommandText = "Insert Into " & Table & "Chunk" & DateFile.ToString("yyyy_MM") & " (FileData,FileSize,FileID) Values (@File,@FileSize,@FileID)"
							MyOpenConnectionOpen()
							command.ExecuteNonQuery()
						End If

						intChunk += 1
						If FuntionToCall IsNot Nothing Then
							FuntionToCall.Invoke(New Integer() {intChunk, chunkNumber})
						End If
						' DoEvents lets the UI process pending messages between chunks. Wait then
						' pauses that many milliseconds; the default is 0.
						Application.DoEvents()
						Thread.Sleep(Wait)


					End While


					command.Parameters.Clear()
					command.Parameters.AddWithValue("@FileID", ParentPK)
					command.Parameters.AddWithValue("@Uploaded", "Uploaded")
					' Switches the header to "Uploaded", matching by FileID, only after every
					' chunk has been written.
					command.CommandText = "UPDATE " & Table & " SET Status = @Uploaded WHERE FileID = @FileID "
					MyOpenConnectionOpen()
					command.ExecuteNonQuery()
					If FuntionToCall IsNot Nothing Then
						FuntionToCall.Invoke(New Integer() {intChunk + 1, chunkNumber})
					End If
					Application.DoEvents()
					' The caller's stream is closed here.
					fsSource.Close()
					command.Parameters.Clear()
				Catch ex As Exception
					' Rethrown to the outer catch, which turns it into -3.
					Throw
				End Try

				m_MyOpenConnection.Close()
				m_MyOpenConnection.Dispose()
			Catch ex As Exception
				Return -3
			End Try
		End Using
		Return newFilePk

	End Function

	''' <summary>
	''' Writes dataset changes back through an adapter rebuilt from ds.Query; the command builder
	''' derives the insert, update and delete commands from that query. Changes are accepted
	''' afterwards. Only the first table is sent, and exceptions are not caught.
	''' </summary>
	Public Function UpdateDataSet(ByVal ds As cEvrorenDataSet) As Boolean

		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			m_MyOpenConnection.Open()
			Dim MyOpenAdapter As New MySqlDataAdapter(ds.Query, m_MyOpenConnection)
			Dim MyOpenBuilder As New MySqlCommandBuilder(MyOpenAdapter)
			MyOpenAdapter.Update(ds, ds.Tables(0).TableName)
			ds.AcceptChanges()

			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()
		End Using
	End Function

	''' <summary>
	''' Same as UpdateDataSet for a single table, using dt.Query. Exceptions are not caught.
	''' </summary>
	Public Function UpdateDataTable(ByVal dt As cEvrorenDataTable) As Boolean

		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			m_MyOpenConnection.Open()
			Dim MyOpenAdapter As New MySqlDataAdapter(dt.Query, m_MyOpenConnection)
			Dim MyOpenBuilder As New MySqlCommandBuilder(MyOpenAdapter)
			Dim updatedRows As Integer
			updatedRows = MyOpenAdapter.Update(dt)
			dt.AcceptChanges()

			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()

		End Using
	End Function

	' Warning!!! La commande de select ne doit pas avoir d'alias 
	Public Function UpdateDataTableWithCommand(ByRef dt As cEvrorenDataTable, ByVal UpdateTableIfInsertedRow As Boolean) As Boolean

		' j counts stages: 1 after opening, 2 after creating the builder, 4 after the added-row
		' view. The outer error dialog shows it. Saving goes through dt.P_MySqlAdater. With
		' UpdateTableIfInsertedRow, added rows are first inserted one at a time through Insert and
		' marked unchanged, so the adapter then sends only updates and deletes. Without it, added
		' rows are only marked unchanged and are not written.
		Dim j As Integer = 0
		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			Try
				Dim TheKey As DataColumn()
				TheKey = dt.PrimaryKey
				Dim updatedRows As Integer

				Dim MyOpenAdapter As New MySqlDataAdapter(dt.Query, m_MyOpenConnection)
				m_MyOpenConnection.Open()
				j += 1
				Dim MyOpenBuilder As New MySqlCommandBuilder(MyOpenAdapter)
				j += 1
				Dim AddedDataView = New DataView(dt, "", "", DataViewRowState.Added)
				j += 1
				j += 1
				Try
					If AddedDataView.Count > 0 Then
						Dim UpdateQuerry As Boolean = True

						Dim ColList As New ArrayList()
						Dim ValueList As New ArrayList()
						' The table name is taken from the update command text before SET, with
						' UPDATE removed. For example, "UPDATE `Taches` SET ..." gives " `Taches`
						' ", spaces included.
						Dim CurrentTableName As String = dt.UpdateCommand.Substring(0, dt.UpdateCommand.IndexOf("SET")).Replace("UPDATE", "")
						Dim SaveLastInsert As Integer
						' The key constraint is lifted while new ids are written into the key
						' column, and it is put back after the loop.
						dt.PrimaryKey = Nothing
						For Each currentRow As System.Data.DataRow In dt.Rows
							If currentRow.RowState = DataRowState.Added Then
								If UpdateTableIfInsertedRow Then
									ValueList.Clear()
									For Each col As DataColumn In dt.OriginalColumns

										' The key column and any column whose name contains
										' SELBERIX are left out of the INSERT.
										If col.ColumnName.ToLowerInvariant <> dt.PrimaryKeyColumnName.ToLowerInvariant And Not col.ColumnName.Contains("SELBERIX") Then

											' The condition reduces to one rule: skip the column
											' named Desc, but only when the table name contains
											' Creancier, AutoCreanciers or HabiCreanciers. For
											' such a table and Desc, both sides are False. For
											' other columns the left side is True. For other
											' tables the right side is True.
											If (((dt.TableName.Contains("Creancier") Or dt.TableName.Contains("AutoCreanciers") Or dt.TableName.Contains("HabiCreanciers")) AndAlso Not col.ColumnName = "Desc")) OrElse Not (((dt.TableName.Contains("Creancier") Or dt.TableName.Contains("AutoCreanciers") Or dt.TableName.Contains("HabiCreanciers")) AndAlso col.ColumnName = "Desc")) Then
												' The column list is built once, from the first
												' added row. Later rows only refill the values,
												' which still line up because the same columns pass
												' the same tests.
												If UpdateQuerry Then
													ColList.Add(col.ColumnName)
												End If
												ValueList.Add(currentRow.Item(col.ColumnName))
											End If

										End If

									Next

									SaveLastInsert = Insert(CurrentTableName, ColList, ValueList)
									' Insert returns 0 when no key can be read, and the key column
									' is then left unchanged.
									If SaveLastInsert <> 0 Then
										currentRow.Item(dt.PrimaryKeyColumnName) = SaveLastInsert
									End If
								End If

								' Marked unchanged so that the adapter update below does not
								' insert the row a second time.
								currentRow.AcceptChanges()
								UpdateQuerry = False
							End If
						Next
						dt.PrimaryKey = TheKey

						updatedRows = dt.P_MySqlAdater.Update(dt)
					Else
						updatedRows = dt.P_MySqlAdater.Update(dt)
					End If
				Catch ex As Exception
					' Shows a dialog with the local rows, the rows reloaded from the server, the
					' error message, the query, and each update parameter.
					Dim errTable = New frmTables(dt, GetDataTable(dt.Query, False))
					errTable.txtMEssage.Text = "UpdateDataTableWithCommand:" & vbCrLf & ex.Message & vbCrLf
					errTable.txtMEssage.Text += "Querry:" & dt.Query & vbCrLf
					errTable.txtMEssage.Text += "UpdateCommand:" & dt.P_MySqlAdater.UpdateCommand.CommandText & vbCrLf

					For Each Parameter As MySqlParameter In dt.P_MySqlAdater.UpdateCommand.Parameters
						errTable.txtMEssage.Text += "Paramettre:" & Parameter.ParameterName.PadLeft(10) & " -> " & Parameter.Value.ToString().PadLeft(10) & vbCrLf
					Next
					errTable.ShowDialog()
				End Try

				m_MyOpenConnection.Close()
				m_MyOpenConnection.Dispose()
			Catch ex As Exception
				Dim debugForm As New frmTables(New cEvrorenDataTable(), New cEvrorenDataTable())
				debugForm.txtMEssage.Text = "DebuggerRow: " & j.ToString() & vbCrLf
				If Not IsNothing(dt) Then
					debugForm.txtMEssage.Text += "dt: Setted" & vbCrLf
					If Not IsNothing(dt.Query) Then
						debugForm.txtMEssage.Text += "dt.querry: " + dt.Query.ToString() + vbCrLf
					Else
						debugForm.txtMEssage.Text += "dt.querry: is nothing" & vbCrLf
					End If
				Else
					debugForm.txtMEssage.Text += "dt: is nothing" & vbCrLf
				End If

				If Not IsNothing(m_MyOpenConnection) Then
					debugForm.txtMEssage.Text += "m_MyOpenConnection: " + m_MyOpenConnection.State.ToString() + vbCrLf
				Else
					debugForm.txtMEssage.Text += "m_MyOpenConnection: is nothing" & vbCrLf
				End If

				debugForm.ShowDialog()

			End Try

			' Changes are accepted even after an error, so the table no longer holds them as
			' pending.
			dt.AcceptChanges()
		End Using

	End Function

	''' <summary>
	''' Runs Command only when ColumnName is missing from Table. DBName is inserted as SQL, not as a
	''' quoted string: the default DATABASE() is evaluated on the server, and a literal schema must
	''' be passed already quoted, e.g. "'Other'". For FicheClient, the same command is repeated on
	''' FicheClientDelete when that table exists, by replacing the backtick-quoted name, so Command
	''' must write it as `FicheClient`. UpdateVersion appends "1" to the table's Versions entry,
	''' e.g. "3" becomes "31".
	''' </summary>
	Public Sub AddColumnToTable(ByVal Table As String, ByVal ColumnName As String, ByVal Command As String, Optional ByVal UpdateVersion As Boolean = True, Optional ByVal DBName As String = "DATABASE()")
		Dim AlterTableModelInfo As String = "SELECT COUNT(*)
FROM INFORMATION_SCHEMA.COLUMNS
WHERE TABLE_NAME = '{0}'
AND TABLE_SCHEMA = {1}
AND COLUMN_NAME= '{2}'"
		Dim callceSkeleton = String.Format(AlterTableModelInfo, Table, DBName, ColumnName)

		If CInt(G_DBConnection.GetDataScalar(callceSkeleton)) = 0 Then

			G_DBConnection.ExecuteNonQueryDistant(Command)
			If Table = "FicheClient" Then
				Dim selectFichePolice = "SELECT COUNT(*)
FROM INFORMATION_SCHEMA.TABLES
WHERE TABLE_NAME = 'FicheClientDelete'
AND TABLE_SCHEMA = {0}"
				If CInt(G_DBConnection.GetDataScalar(String.Format(selectFichePolice, DBName))) = 1 Then
					G_DBConnection.ExecuteNonQueryDistant(Command.Replace("`FicheClient`", "`FicheClientDelete`"))
				End If
			End If
			If UpdateVersion Then
				' The changed version string makes ImportDistantTableToLocal see a mismatch and
				' rebuild that table locally.
				G_DBConnection.ExecuteNonQueryDistant("UPDATE Versions SET `Version` = CONCAT(`Version`,'1') WHERE `Nom` = '" & Table & "'")
			End If
		End If

	End Sub

	''' <summary>
	''' Creates the index only when no index with that name exists on the table. Indexes is the
	''' column list placed inside the parentheses.
	''' </summary>
	Public Sub AddIndexToTable(ByRef Table As String, ByRef IndexName As String, ByRef Indexes As String)
		Dim dt As cEvrorenDataTable

		dt = G_DBConnection.GetDataTable("SHOW INDEX FROM " & Table & " WHERE Key_name = '" & IndexName & "'", False)

		If dt.Rows.Count = 0 Then
			G_DBConnection.ExecuteNonQueryDistant("CREATE INDEX " & IndexName & " ON " & Table & " (" & Indexes & ");")
		End If


	End Sub
	''' <summary>
	''' When the table has no primary key, redefines PrimaryKey as INT(11) NOT NULL AUTO_INCREMENT
	''' and makes it the key, in one ALTER.
	''' </summary>
	Public Sub AddPrimaryIntegerKey(ByRef Table As String, ByRef PrimaryKey As String)
		Dim dt As cEvrorenDataTable

		dt = G_DBConnection.GetDataTable("SHOW KEYS FROM " & Table & " WHERE Key_name = 'PRIMARY'", False)

		If dt.Rows.Count = 0 Then
			G_DBConnection.ExecuteNonQueryDistant(String.Format("ALTER TABLE `{0}` CHANGE `{1}` `{1}` INT(11) NOT NULL AUTO_INCREMENT, ADD PRIMARY KEY (`{1}`);", Table, PrimaryKey))
		End If


	End Sub
	''' <summary>
	''' Removes AUTO_INCREMENT from ColumnName, keeping INT(11) NOT NULL, only when exactly one
	''' matching auto-increment column exists in the current schema.
	''' </summary>
	Public Sub RemoveAutoNumber(ByRef Table As String, ByRef ColumnName As String)

		Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format("SELECT TABLE_NAME, COLUMN_NAME
FROM INFORMATION_SCHEMA.COLUMNS
WHERE TABLE_NAME = '{0}'
    AND COLUMN_NAME = '{1}'
    AND EXTRA LIKE '%auto_increment%'
    AND TABLE_SCHEMA = DATABASE();", Table, ColumnName), False)

		If dt.Rows.Count = 1 Then
			G_DBConnection.ExecuteNonQueryDistant(String.Format("ALTER TABLE `{0}` CHANGE `{1}` `{1}` INT(11) NOT NULL;", Table, ColumnName))
		End If
	End Sub
	''' <summary>
	''' Adds AUTO_INCREMENT unless the column is already both the primary key and auto-increment.
	''' </summary>
	Public Sub AddAutoIncrement(ByRef Table As String, ByRef PrimaryKey As String)

		Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format("SELECT TABLE_NAME FROM `information_schema`.`COLUMNS` WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND table_schema = DATABASE() AND EXTRA = 'auto_increment' AND COLUMN_KEY = 'PRI';", Table, PrimaryKey), False)

		If dt.Rows.Count = 0 Then
			G_DBConnection.ExecuteNonQueryDistant(String.Format("ALTER TABLE `{0}` CHANGE `{1}` `{1}` INT(11) NOT NULL AUTO_INCREMENT;", Table, PrimaryKey))
		End If

	End Sub


	''' <summary>
	''' Same check as AddAutoIncrement, but the caller supplies the statement that runs when the
	''' check fails.
	''' </summary>
	Public Sub VerifAutoIncrement(ByRef Table As String, ByRef PrimaryKey As String, ByRef Querry As String)

		Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format("SELECT TABLE_NAME FROM `information_schema`.`COLUMNS` WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND table_schema = DATABASE() AND EXTRA = 'auto_increment' AND COLUMN_KEY = 'PRI';", Table, PrimaryKey), False)

		If dt.Rows.Count = 0 Then
			G_DBConnection.ExecuteNonQueryDistant(Querry)
		End If

	End Sub
	''' <summary>
	''' Array variant: when the column is missing, every command runs in order. There is no
	''' FicheClientDelete mirroring here.
	''' </summary>
	Public Sub AddColumnToTable(ByVal Table As String, ByVal ColumnName As String, ByVal Commands As String(), Optional ByVal UpdateVersion As Boolean = True)
		If EvrorenCInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = '" & Table & "' AND TABLE_SCHEMA = DATABASE() AND COLUMN_NAME= '" & ColumnName & "'"), 0) = 0 Then
			For Each Command As String In Commands
				G_DBConnection.ExecuteNonQueryDistant(Command)
			Next
			If UpdateVersion Then
				G_DBConnection.ExecuteNonQueryDistant("UPDATE Versions SET `Version` = CONCAT(`Version`,'1') WHERE `Nom` = '" & Table & "'")
			End If
		End If
	End Sub

	''' <summary>
	''' Wraps the single file key in a list. A key of 0 is later dropped, because only keys above 0
	''' are linked.
	''' </summary>
	Public Sub AjoutTache(ByRef user As cEmployee, ByVal aQuis As List(Of String), ByVal sousType As String, Optional PkFicheClient As Integer = 0, Optional PkPolice As Integer = 0, Optional tache As List(Of String) = Nothing, Optional dateDue As Date = Nothing, Optional langue As String = "FR", Optional fromDownload As Boolean = True, Optional question As String = "", Optional questionConcernant As String = "", Optional Succursale As Integer = 0, Optional FKFilesSansPapier As Integer = 0, Optional LeTexte As String = "", Optional LeSujet As String = "", Optional IsCompleter As Boolean = False)
		Dim LstFKFilesSansPapier As New List(Of Integer)
		LstFKFilesSansPapier.Add(FKFilesSansPapier)
		AjoutTache(user, aQuis, sousType, PkFicheClient, PkPolice, LstFKFilesSansPapier, tache, dateDue, langue, fromDownload, question, questionConcernant, Succursale, LeTexte, LeSujet, IsCompleter)
	End Sub

	''' <summary>
	''' Creates a task row in Taches, assigns it to each employee key in aQuis, links files, and
	''' pulls the policy task date forward. When fromDownload is False, the branch's
	''' TacheAutomatique value decides: "yes" creates the task, "no" skips it, and any other value
	''' asks the user with question. The subtype row must exist, looked up by FKTacheSousType when
	''' above 0 and by code otherwise; if it does not, Rows(0) throws. The content is LeTexte and
	''' LeSujet when LeTexte is not blank, otherwise the pregenerated text in langue.
	''' </summary>
	Public Sub AjoutTache(ByRef user As cEmployee, ByVal aQuis As List(Of String), ByVal sousType As String, ByVal PkFicheClient As Integer, ByVal PkPolice As Integer, ByVal LstFKFilesSansPapier As List(Of Integer), Optional tache As List(Of String) = Nothing, Optional dateDue As Date = Nothing, Optional langue As String = "FR", Optional fromDownload As Boolean = True, Optional question As String = "", Optional questionConcernant As String = "", Optional Succursale As Integer = 0, Optional LeTexte As String = "", Optional LeSujet As String = "", Optional IsCompleter As Boolean = False, Optional FKTacheSousType As Integer = 0)
		Dim createTask As Boolean
		If fromDownload Then
			createTask = True
		Else
			Dim TacheAuto As String
			If Not IsNothing(Succursale) Then
				TacheAuto = G_DBConnection.GetDataScalar("Select TacheAutomatique from Succursales Where ID = " & Succursale).ToString()
			Else
				TacheAuto = "no"
			End If
			Select Case TacheAuto
				Case "yes"
					createTask = True
				Case "no"
					createTask = False
				Case Else
					If cMessageBox.Show(question, questionConcernant, MessageBoxButtons.YesNo, user.LangueCourrante) = DialogResult.Yes Then
						createTask = True
					Else
						createTask = False
					End If
			End Select
		End If

		If createTask Then
			Dim Debut, AQuiMq, SousType2, Due, Type, FkEmployerModifi, Concernat, SQLText, SQLValue, StaffNotTask As String
			Dim sqlArray As ArrayList
			Dim valueArray As ArrayList
			Dim taskPk As Integer
			' A due date left at Nothing equals the default date and becomes the current time.
			If dateDue = Nothing Then
				dateDue = Now()
			End If
			Debut = Now().ToMysqlDateTimeString()
			Due = dateDue.ToMysqlDateTimeString()

			'1 Déterminer le Sous-type
			Type = "4"

			If FKTacheSousType > 0 Then
				Dim dr As DataTable = G_DBConnection.GetDataTable("SELECT FkType, PkSousType FROM TachesSousType WHERE PkSousType = '" & FKTacheSousType & "';", False)
				Try
					Type = dr.Rows(0)("FkType").ToString()
					SousType2 = dr.Rows(0)("PkSousType").ToString()
				Finally
					If dr IsNot Nothing Then
						dr.Dispose()
					End If
				End Try
			Else
				Dim dr As DataTable = G_DBConnection.GetDataTable("SELECT FkType, PkSousType FROM TachesSousType WHERE CodeType = '" & MySqlHelper.EscapeString(If(sousType, "")) & "';", False)
				Try
					Type = dr.Rows(0)("FkType").ToString()
					SousType2 = dr.Rows(0)("PkSousType").ToString()
				Finally
					If dr IsNot Nothing Then
						dr.Dispose()
					End If

				End Try
			End If
			sqlArray = New ArrayList
			valueArray = New ArrayList
			AQuiMq = ""
			Concernat = String.Empty
			sqlArray.Add("Contenu")
			If Not LeTexte.Trim = String.Empty Then
				SQLText = LeTexte
				Concernat = LeSujet
			Else
				Dim drt As cEvrorenDataTable = G_DBConnection.GetDataTable("Select TextFR, TextEN, SujetFR, SujetEN from TachesPregenere where FKSousType = '" & SousType2 & "';", False)
				If drt.Rows.Count > 0 Then
					Dim dr As DataRow = drt.Rows(0)
					' The column names are built from langue, so it must be a suffix for which
					' TextXX and SujetXX columns exist, such as FR.
					SQLText = dr("Text" & langue).ToString()
					Concernat = dr("Sujet" & langue).ToString()
				Else
					' When no pregenerated text exists, an error text is stored as the content and
					' Concernat stays empty.
					SQLText = "Erreur, textes de tâche prégénérée non trouvé: " & If(tache IsNot Nothing, Join(tache.ToArray(), ", ").ToString(), "")
				End If
				drt = Nothing
				If tache IsNot Nothing Then
					' The tache items fill {0}, {1} and so on in the text and subject. For
					' example, "Rappel {0}" with {"123"} gives "Rappel 123". A text with more
					' placeholders than items throws FormatException.
					SQLText = String.Format(SQLText, tache.ToArray())
					Concernat = String.Format(Concernat, tache.ToArray())
				End If
			End If

			valueArray.Add(SQLText)

			sqlArray.Add("DateHeureCreation")
			valueArray.Add(Debut)

			sqlArray.Add("DatePour")
			valueArray.Add(Due)

			sqlArray.Add("FkType")
			valueArray.Add(Type)

			sqlArray.Add("FkSousType")
			valueArray.Add(SousType2)

			sqlArray.Add("FkEmployerDeQui")
			valueArray.Add(user.ID)


			' FkConcernat is written only when the subject is not blank.
			If Not Concernat.Trim = String.Empty Then
				sqlArray.Add("FkConcernat")
				valueArray.Add(Concernat)

			End If

			sqlArray.Add("FKFicheClient")
			valueArray.Add(PkFicheClient)

			sqlArray.Add("FKPolice")
			valueArray.Add(PkPolice)

			sqlArray.Add("DateModifier")
			valueArray.Add(Debut)

			sqlArray.Add("FkEmployerModifi")
			valueArray.Add(user.ID)

			' IsCompleter stores the user's ID in ArchiveTache when the task is created.
			If IsCompleter Then
				sqlArray.Add("ArchiveTache")
				valueArray.Add(user.ID)
			End If
			sqlArray.Add("FKPriorite")
			valueArray.Add("-1")

			' Returns the new row's auto-increment key, which is used as FkTache below.
			taskPk = G_DBConnection.Insert("Taches", sqlArray, valueArray)

			'Set Original task number

			G_DBConnection.ExecuteNonQueryDistant("UPDATE Taches SET NoMemoOriginal = PkTache WHERE ISNULL(NoMemoOriginal)")
			'Qui est la liste de personne a qui la tache a été assigné
			Dim vallist As String = ""

			' Builds a multi-row VALUES list. For task 42 with aQuis {"5","7"}, it gives
			' "(42,5),(42,7)". The items go in as raw SQL, so each must be a number. An empty
			' aQuis leaves the list empty; the server rejects that statement, and
			' ExecuteNonQueryDistant logs it and returns -2.
			For i As Integer = 0 To aQuis.Count - 1
				If vallist <> "" Then
					vallist = vallist & ","
				End If
				vallist = vallist & "(" & taskPk.ToString() & "," & aQuis.Item(i) & ")"
			Next
			G_DBConnection.ExecuteNonQueryDistant("INSERT INTO TachesAQui (FkTache,FkEmployerAQui) VALUES " & vallist)

			' UpdatePoliceTaskDate runs whenever a list is given, even when the list holds only 0.
			If LstFKFilesSansPapier IsNot Nothing Then
				For Each FKFileSansPapier As Integer In LstFKFilesSansPapier

					If FKFileSansPapier > 0 Then
						G_DBConnection.ExecuteNonQueryDistant(String.Format("INSERT INTO AssoTacheSansPapier(FKTacheOri,FKTache,FKFileSansPapier)
VALUES({0},{0},{1})", taskPk, FKFileSansPapier))
					End If
				Next
				UpdatePoliceTaskDate(PkFicheClient)
			End If
			' LEAST with IFNULL keeps the earlier of the policy's current TaskDate and this due
			' date, and a NULL TaskDate becomes the due date. The policy is matched on
			' FKFicheClient and PoliceNum.
			G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET `TaskDate`=LEAST(IFNULL(`TaskDate`,'" & Due & "'),'" & Due & "') WHERE FKFicheClient=" & PkFicheClient & " AND PoliceNum=" & PkPolice & ";")
		End If

	End Sub

	''' <summary>
	''' Runs Command when no column with that name has exactly ColumnType (compared in lower case),
	''' which includes the case where the column is absent. ColumnType sits in double quotes, which
	''' MySQL reads as a string literal unless ANSI_QUOTES is on.
	''' </summary>
	Public Sub AlterColumnToTable(ByVal Table As String, ByVal ColumnName As String, ByVal ColumnType As String, ByVal Command As String, Optional ByVal UpdateVersion As Boolean = False)
		If EvrorenCInt(G_DBConnection.GetDataScalar(
										 "SELECT COUNT(*)
FROM INFORMATION_SCHEMA.COLUMNS
WHERE table_name = '" & Table & "'
  AND TABLE_SCHEMA = DATABASE()
  AND COLUMN_NAME = '" & ColumnName & "'
  AND LOWER(COLUMN_TYPE) = LOWER(""" & ColumnType & """);"), 0) = 0 Then


			G_DBConnection.ExecuteNonQueryDistant(Command)
			If UpdateVersion Then
				G_DBConnection.ExecuteNonQueryDistant("UPDATE Versions SET `Version` = CONCAT(`Version`,'1') WHERE `Nom` = '" & Table & "'")
			End If

		End If
	End Sub
	Private Sub CopyDataTable(ByVal TableName As String)

		Dim Ds As New DataSet("ds")

		Dim DestinationCnSqlCe As String = g_LocalConnectionString

		Dim strSelectCommand1 As String = "Select * from " & TableName
		Dim OriginDs As New DataSet("ods")

		Dim OriginCnMySql As String = g_DistantConnectionString

		Dim strSelectCommand2 As String = "Select * from " & TableName


		Dim myCeDatabase As DataSet
		myCeDatabase = Ds

		Dim MyOpenAdapter As New MySqlDataAdapter(strSelectCommand2, OriginCnMySql)
		Dim SqlCeAdapter As New SqlCeDataAdapter(strSelectCommand1, DestinationCnSqlCe)

		Dim MyOpenBuilder As New MySqlCommandBuilder(MyOpenAdapter)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)


		MyOpenAdapter.Fill(OriginDs)
		For Each TargetTable As System.Data.DataTable In OriginDs.Tables
			myCeDatabase.Tables.Add(TargetTable.Clone())
		Next
		SqlCeAdapter.Update(myCeDatabase)
	End Sub

	''' <summary>
	''' Creates a local SQL Server CE table with the same columns as a remote table. The remote
	''' select uses WHERE 1=0, so only the columns come back. DataBase is joined directly to the
	''' name, so it must be empty or end with a dot: ("Textes", "EvrorenPublic.") reads
	''' EvrorenPublic.Textes. The first column always becomes INT PRIMARY KEY, whatever its remote
	''' type. Data types with no case below, such as Int64 or Byte, leave their column out of the
	''' local table.
	''' </summary>
	Private Sub CreateTable(ByVal TableName As String, ByVal status As TextBox, ByVal DataBase As String)
		Dim schemaTable As DataTable = GetDataTable("SELECT * FROM " & DataBase & TableName & " WHERE 1=0")
		Dim CreateTableStr As String = ""
		Dim intColCount As Integer = 0
		For Each dcSourceCol As DataColumn In schemaTable.Columns
			Dim strColName As String

			If intColCount = 0 Then
				CreateTableStr = "CREATE TABLE " & TableName & " (""" & dcSourceCol.ColumnName & """ INT PRIMARY KEY,"
			Else
				strColName = dcSourceCol.DataType.ToString()
				Select Case strColName
					Case "System.UInt32", "System.Int32", "System.SByte", "System.UInt16", "System.Int16"
						CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ int NULL,"
					Case "System.String"
						' A MaxLength below 1 means the length is unknown. Such strings, and
						' strings over 2000 characters, become nTEXT; the rest become
						' nVARCHAR(MaxLength).
						If dcSourceCol.MaxLength > 2000 Or dcSourceCol.MaxLength < 1 Then
							CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ nTEXT NULL,"
						Else
							CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ nVARCHAR(" & dcSourceCol.MaxLength.ToString() & ") NULL,"
						End If

					Case "System.Boolean"
						CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ bit NULL,"
					Case "System.Single"
						CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ Float NULL,"
					Case "System.Byte[]"
						CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ IMAGE NULL,"
					Case "System.DateTime"
						CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ datetime NULL,"
					Case "System.Decimal", "System.Double"
						CreateTableStr = CreateTableStr & "  """ & dcSourceCol.ColumnName & """ decimal NULL,"
				End Select

			End If
			intColCount = intColCount + 1
		Next

		' Drops the trailing comma and closes the column list. ExecuteNonQueryLocal ignores
		' execution errors, so a failed create gives no signal here.
		ExecuteNonQueryLocal(CreateTableStr.Substring(0, CreateTableStr.Length - 1) & ")")

	End Sub

	''' <summary>
	''' Returns True when Command was run because the table was missing; it does not report whether
	''' the command succeeded. TableScheme is SQL, like DBName in AddColumnToTable.
	''' </summary>
	Public Function CreateTableWhitSql(ByVal Table As String, ByVal Command As String, Optional ByVal KeepLocal As String = "0", Optional TableScheme As String = "DATABASE()") As Boolean
		CreateTableWhitSql = False
		If EvrorenCInt(GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE table_name = '" & Table & "' AND TABLE_SCHEMA = " & TableScheme), 0) = 0 Then
			ExecuteNonQueryDistant(Command)
			CreateTableWhitSql = True
		End If
	End Function

	''' <summary>
	''' Runs Command only when exactly one matching column is found in the current schema.
	''' </summary>
	Public Sub DropColumnFromTable(ByVal Table As String, ByVal ColumnName As String, ByVal Command As String)
		If EvrorenCInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = '" & Table & "' AND TABLE_SCHEMA = DATABASE() AND COLUMN_NAME= '" & ColumnName & "'"), 0) = 1 Then
			G_DBConnection.ExecuteNonQueryDistant(Command)

		End If
	End Sub

	''' <summary>
	''' Runs Command only when the table exists in the current schema.
	''' </summary>
	Public Sub DropTable(ByVal Table As String, ByVal Command As String)
		If EvrorenCInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE table_name = '" & Table & "' AND TABLE_SCHEMA = DATABASE()"), 0) > 0 Then
			G_DBConnection.ExecuteNonQueryDistant(Command)
		End If
	End Sub

	''' <summary>
	''' Renames through ALTER ... CHANGE only while the new name is still absent. ColumnType must be
	''' the full column definition, because CHANGE redefines the column.
	''' </summary>
	Public Sub RenameColumnInTable(ByVal Table As String, ByVal ColumnNewName As String, ByVal ColumnOldName As String, ByVal ColumnType As String, Optional ByVal UpdateVersion As Boolean = True)
		If EvrorenCInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = '" & Table & "' AND TABLE_SCHEMA = DATABASE() AND COLUMN_NAME= '" & ColumnNewName & "';"), 0) = 0 Then

			G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE " & Table & " CHANGE " & ColumnOldName & " " & ColumnNewName & " " & ColumnType & ";")

		End If
	End Sub
	''' <summary>
	''' Runs Command while the old column still exists, then optionally bumps the table's version.
	''' </summary>
	Public Sub RenameColumnToTable(ByVal Table As String, ByVal ColumnName As String, ByVal Command As String, Optional ByVal UpdateVersion As Boolean = True)
		If EvrorenCInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = '" & Table & "' AND TABLE_SCHEMA = DATABASE() AND COLUMN_NAME= '" & ColumnName & "' ;"), 0) = 1 Then

			G_DBConnection.ExecuteNonQueryDistant(Command)

			If UpdateVersion Then
				G_DBConnection.ExecuteNonQueryDistant("UPDATE Versions SET `Version` = CONCAT(`Version`,'1') WHERE `Nom` = '" & Table & "'")
			End If

		End If
	End Sub

	''' <summary>
	''' Renames the table, moves its Versions entry to the new name while appending "1" to its
	''' version, and also bumps the entry named 'Version'.
	''' </summary>
	Public Sub RenameTable(ByVal OldName As String, ByVal NewName As String)
		If EvrorenCInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE table_name = '" & OldName & "' AND TABLE_SCHEMA = DATABASE()"), 0) > 0 Then
			G_DBConnection.ExecuteNonQueryDistant("RENAME TABLE " & OldName & " TO " & NewName & ";")
			G_DBConnection.ExecuteNonQueryDistant("UPDATE Versions SET `Version` = CONCAT(`Version`,'1'),`Nom` = '" & NewName & "'  WHERE `Nom` = '" & OldName & "'")

			G_DBConnection.ExecuteNonQueryDistant("UPDATE Versions SET `Version` = CONCAT(`Version`,'1')  WHERE `Nom` = 'Version'")
		End If
	End Sub
	''' <summary>
	''' Keys and values come from the same dictionary, so field i is paired with value i.
	''' </summary>
	Public Sub Update(ByVal Table As String, ByVal FieldsValues As Dictionary(Of String, String), ByVal [Where] As String, Optional Compress As Boolean = False)
		Update(Table, New ArrayList(FieldsValues.Select(Function(item) item.Key).ToArray()), New ArrayList(FieldsValues.Select(Function(item) item.Value).ToArray()), [Where], Compress)
	End Sub
	Public Sub Update(ByVal Table As String, ByVal FieldsValues As Dictionary(Of String, Object), ByVal [Where] As String, Optional Compress As Boolean = False)
		Update(Table, New ArrayList(FieldsValues.Select(Function(item) item.Key).ToArray()), New ArrayList(FieldsValues.Select(Function(item) item.Value).ToArray()), [Where], Compress)
	End Sub

	Public Sub Update(ByVal Table As String, ByVal Fields As List(Of String), ByVal Values As List(Of String), ByVal [Where] As String, Optional Compress As Boolean = False)
		Update(Table, New ArrayList(Fields), New ArrayList(Values), [Where], Compress)
	End Sub
	Public Sub Update(ByVal Table As String, ByVal Fields As List(Of String), ByVal Values As List(Of Object), ByVal [Where] As String, Optional Compress As Boolean = False)
		Update(Table, New ArrayList(Fields), New ArrayList(Values), [Where], Compress)
	End Sub

	Private Sub Update(ByVal Table As String, ByVal Fields As ArrayList, ByVal Values As ArrayList, ByVal Where As String, ByVal Compress As Boolean)
		Dim ColumnNames As String = ""
		Dim ColumnValues As String = ""
		Dim FieldIndex As Integer = 0
		Dim MyOpenCmd As New MySqlCommand
		Dim m_CommandText As String = ""
		Dim Insertkey As Integer = -1
		For Each Field As String In Fields
			If Compress Then
				ColumnNames &= "`" & Field & "` = COMPRESS(@Param" & FieldIndex.ToString("00") & "), "
			Else
				ColumnNames &= "`" & Field & "` = @Param" & FieldIndex.ToString("00") & ", "
			End If

			MyOpenCmd.Parameters.AddWithValue("@Param" & FieldIndex.ToString("00"), Values.Item(FieldIndex))
			FieldIndex += 1
		Next
		ColumnNames = ColumnNames.Substring(0, ColumnNames.Length - 2)
		If Not StringExtension.IsNullOrEmpty(Where) Then
			Where = " WHERE " & Where
		End If
		m_CommandText = "UPDATE " & Table & " SET " & ColumnNames & Where & ";"

		Using m_MyOpenConnection As New MySqlConnection(MyConnectionString & WithVariableString)
			MyOpenCmd.CommandText = m_CommandText
			MyOpenCmd.Connection = m_MyOpenConnection
			m_MyOpenConnection.Open()

			Try
				MyOpenCmd.ExecuteNonQuery()
			Catch ex As Exception
				SaveQuerryError(m_CommandText, ex.Message)
			End Try
			m_MyOpenConnection.Close()
			m_MyOpenConnection.Dispose()
		End Using

	End Sub


	''' <summary>
	''' Commits pending edits in the controls bound to each table through the form's BindingContext,
	''' then saves each table in order with UpdateDataTableWithCommand.
	''' </summary>
	Public Sub UpdateDataSetWithCommand(ByRef Sender As EvrorenForm, ByRef TheDataSet As cEvrorenDataSet, ByVal UpdateTableIfInsertedRow As Boolean)
		Dim aTable As DataTable
		For Each aTable In TheDataSet.Tables
			Sender.BindingContext.Item(aTable).EndCurrentEdit()
			UpdateDataTableWithCommand(aTable, UpdateTableIfInsertedRow)
		Next
	End Sub

	''' <summary>
	''' Copies remote rows changed since LastUpdate into the local table of the same name, matching
	''' rows by the first column. New rows collect in DtLocalAdd. Existing rows are overwritten
	''' column by column, by position, except columns whose name contains "PK", so both tables need
	''' the same column order. Changes are flushed every 1000 added or updated rows and at the last
	''' row. At the end, the local Versions row gets ThisUpdate as LastDataUpdate.
	''' </summary>
	Private Sub UpdateTable(ByVal TableName As String, ByVal LastUpdate As String, ByVal ThisUpdate As String, ByVal status As TextBox, ByVal Database As String, ByRef CurrentStep As Integer, ByVal TheStep As Integer, ByVal worker As BackgroundWorker)
		Dim DtDistant As cEvrorenDataTable
		Dim DtLocal As cEvrorenDataTable
		Dim DtLocalAdd As cEvrorenDataTable
		Dim DtLocalDelete As cEvrorenDataTable
		Dim NewRow As DataRow

		Dim StepForOneSave As Integer
		Dim CurIteration As UInt64
		Dim IncrIteration As UInt64
		Dim ActualDistant As DataRow
		Dim ActualLocal As DataRow
		Dim saveAdd As Integer
		Dim saveUpdate As Integer

		Dim usedColumn As DataColumn()
		Dim SearchedRow As DataRow
		Dim counter As Integer
		Dim CountQuerry As String = "Select Count(*) from " & Database & TableName & " Where UpdateDate >='" & LastUpdate & "'"
		Dim nbrow As Integer = EvrorenCInt(GetDataScalar(CountQuerry, False), 0)
		' A Commissions table with more than 1000 changed rows is dropped, recreated, and filled
		' from every remote row instead of being updated.
		If TableName = "Commissions" And nbrow > 1000 Then
			Me.ExecuteNonQueryLocal("DROP TABLE " & TableName & "")
			CreateTable(TableName, status, Database)
			DtDistant = GetDataTable("Select * from " & Database & TableName)

		Else
			DtDistant = GetDataTable("Select * from " & Database & TableName & " Where UpdateDate >='" & LastUpdate & "'")
		End If


		DtLocal = GetDataTableLocal("Select * from " & TableName)
		' An empty table with the local columns (WHERE 1 = 0), read past the cache, used only to
		' collect rows to insert.
		DtLocalAdd = GetDataTableLocal("Select * from " & TableName & " where 1 = 0", True, True)

		DtLocalDelete = GetDataTable("Select * from _Deleted Where TableName = '" & TableName & "' AND TimeDeleted >= '" & LastUpdate & "'")

		Dim TheKey(1) As DataColumn
		' Progress share per table row. TheStep 100 with 400 rows gives floor(0.25) = 0, so small
		' shares can round to nothing. Each flush adds a quarter of this share.
		StepForOneSave = EvrorenCInt(Math.Floor(TheStep / DtDistant.Rows.Count), 0)
		saveAdd = 0
		saveUpdate = 0
		CurIteration = 0
		IncrIteration = 1
		' The first column becomes the key so that Rows.Find can look rows up by its value.
		TheKey(0) = DtLocal.Columns(0)
		DtLocal.PrimaryKey = TheKey
		For Each ActualDistant In DtDistant.Rows
			SearchedRow = DtLocal.Rows.Find(ActualDistant(0))

			'Trouver la table dans l'éspace local qui a la PK en question

			If IsNothing(SearchedRow) Then
				' Si ID n'existe pas on ajoute a la table local
				NewRow = DtLocalAdd.NewRow()
				NewRow.ItemArray = ActualDistant.ItemArray

				DtLocalAdd.Rows.Add(NewRow)
				saveAdd += 1

			Else
				'Mise  a jour
				For counter = 0 To DtDistant.Columns.Count - 1
					If Not DtDistant.Columns(counter).ColumnName.Contains("PK") Then
						SearchedRow(counter) = ActualDistant(counter)
					End If
				Next
				saveUpdate += 1
			End If
			'sauvgarde direct pour éviter que trop d'info soit en mem
			CurIteration += IncrIteration
			' With 2500 new rows, add flushes happen at 1000, 2000 and the 2500th row. DtLocalAdd
			' is reloaded empty after each flush so it does not grow.
			If saveAdd = 1000 Or CurIteration = DtDistant.Rows.Count Then
				saveAdd = 0

				UpdateDataTableLocal(DtLocalAdd)
				DtLocalAdd = GetDataTableLocal("Select * from " & TableName & " where 1 = 0", True, True)

				CurrentStep = CurrentStep + CInt(StepForOneSave / 4)
				worker.ReportProgress(CurrentStep)
				Application.DoEvents()
			End If

			If saveUpdate = 1000 Or CurIteration = DtDistant.Rows.Count Then

				saveUpdate = 0
				UpdateDataTableLocal(DtLocal)
				DtLocal.AcceptChanges()

				CurrentStep = CurrentStep + CInt(StepForOneSave / 4)
				worker.ReportProgress(CurrentStep)
				Application.DoEvents()
			End If
		Next

		CurIteration = 0


		UpdateDataTableLocal(DtLocal)
		DtLocal.AcceptChanges()
		UpdateDataTableLocal(DtLocalAdd)

		CurrentStep = CurrentStep + CInt(StepForOneSave / 4)
		worker.ReportProgress(CurrentStep)

		ExecuteNonQueryLocal("UPDATE Versions set LastDataUpdate = '" & ThisUpdate & "' where nom ='" & TableName & "'")

	End Sub
	''' <summary>
	''' Renames only when no column in any schema belongs to a table named destinationName.
	''' </summary>
	Public Sub ChangeTableNameDistant(ByVal originalName As String, ByVal destinationName As String)
		Dim selectCommand As String = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = '" + destinationName + "'"
		If Integer.Parse(GetDataScalar(selectCommand).ToString()) = 0 Then
			ExecuteNonQueryDistant("ALTER TABLE `" + originalName + "` RENAME TO  `" + destinationName + "` ;")
		End If
	End Sub

	''' <summary>
	''' Appends every row of the source table to the destination. The destination is loaded with
	''' key-only commands, the source rows are marked Added, Dt.Add joins them in, and the result is
	''' saved with insertion turned on. SetAdded requires rows in the Unchanged state, which is how
	''' a plain fill leaves them.
	''' </summary>
	Public Shared Sub Merge(ByRef sourceTableName As String, ByRef sourceConnexion As cConnectDatabase, destinationTableName As String, ByRef destinationConnexion As cConnectDatabase, detinationPrimaryKey As String)
		Dim Dt As cEvrorenDataTable = destinationConnexion.GetDataTableWithCommands("SELECT * FROM " & destinationTableName, detinationPrimaryKey)
		Dim dtSrc As cEvrorenDataTable = sourceConnexion.GetDataTable("SELECT * FROM " & sourceTableName, False)


		For Each dr As DataRow In dtSrc.Rows
			dr.SetAdded()
		Next

		Dt.Add(dtSrc)

		destinationConnexion.UpdateDataTableWithCommand(Dt, True)

	End Sub
	''' <summary>
	''' Leaves m_SqlConn freshly opened: it is created when missing, closed when in any state other
	''' than Closed, then opened.
	''' </summary>
	Private Sub SqlConn_Open()
		If IsNothing(m_SqlConn) Then

			checkConnectionToLocalDatabase()

		End If
		If m_SqlConn.State <> ConnectionState.Closed Then
			m_SqlConn.Close()
		End If
		m_SqlConn.Open()

	End Sub

	''''''''''''''''''''''''''''''''''''''''Acces database local'''''''''''''''''''''''''''''''''''''''''

	Public Function checkConnectionToLocalDatabase() As Boolean
		' Rebuilds the local connection object from g_LocalConnectionString, creating the database
		' file if needed.
		Return checkConnectionToLocalDatabase(g_LocalConnectionString)


	End Function


	''' <summary>
	''' Saves local changes with commands generated from dt.Query on m_SqlConn, under the mutex. The
	''' adapter opens and closes the connection itself. The result is always False.
	''' </summary>
	Private Function InternalUpdateDataTableLocal(ByVal dt As cEvrorenDataTable) As Boolean

		m_MutexExecuteLocal.WaitOne()
		Try

		Dim SqlCeAdapter As New SqlCeDataAdapter(dt.Query, m_SqlConn)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)
		Dim updatedRows As Integer
		updatedRows = SqlCeAdapter.Update(dt)
		dt.AcceptChanges()
		Finally
			m_MutexExecuteLocal.ReleaseMutex()
		End Try
		Return False
	End Function

	''' <summary>
	''' Dataset version of the local save; only the first table is sent, under the mutex.
	''' </summary>
	Public Function UpdateDataSetLocal(ByVal ds As cEvrorenDataSet) As Boolean
		m_MutexExecuteLocal.WaitOne()
		Try

		Dim SqlCeAdapter As New SqlCeDataAdapter(ds.Query, m_SqlConn)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)
		SqlCeAdapter.Update(ds, ds.Tables(0).TableName)
		ds.AcceptChanges()
		Finally
			m_MutexExecuteLocal.ReleaseMutex()
		End Try
		Return False
	End Function

	Public Function UpdateDataTableLocal(ByVal dt As cEvrorenDataTable) As Boolean
		Return InternalUpdateDataTableLocal(dt)
	End Function

	Public Function UpdateDataTableLocalWithCommand(ByRef dt As cEvrorenDataTable, Optional ByVal UpdateTableIfInsertedRow As Boolean = False) As Boolean
		Return InternalUpdateDataTableLocalWithCommand(dt, UpdateTableIfInsertedRow)
	End Function

	''' <summary>
	''' Copies all rows of a remote table into the local table of the same name. DateTime columns
	''' are rewritten as text in the form yyyy-MM-ddTHH:mm:ss. NULL values and years before 1753
	''' become g_DateNull.
	''' </summary>
	Private Sub CopyDataTableToLocal(ByVal TableName As String, ByVal status As TextBox, ByVal Database As String)
		Dim strSelectCommand1 As String
		Dim strSelectCommand2 As String
		Dim DestinationCnSqlCe As String
		Dim OriginCnMySql As String

		Dim Ds As New DataSet("mydataset")
		Dim CeDs As New DataSet("mydataset3")
		DestinationCnSqlCe = g_LocalConnectionString
		strSelectCommand1 = "Select * from " & TableName

		Dim OriginDs As New DataSet("mydataset2")

		OriginCnMySql = g_DistantConnectionString

		strSelectCommand2 = "Select * from " & Database & TableName


		Dim myCeDatabase As DataSet
		myCeDatabase = Ds

		Dim MyOpenAdapter As New MySqlDataAdapter(strSelectCommand2, OriginCnMySql)
		Dim SqlCeAdapter As New SqlCeDataAdapter(strSelectCommand1, DestinationCnSqlCe)

		Dim MyOpenBuilder As New MySqlCommandBuilder(MyOpenAdapter)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)


		MyOpenAdapter.Fill(OriginDs)
		Dim Tempo As DataTable
		Dim DrCe As DataRow
		Dim CurDateTime As DateTime
		For Each TargetTable As System.Data.DataTable In OriginDs.Tables
			' Clone gives an empty table with the same columns. The converted rows are added to it
			' in the Added state, so the SQL CE adapter inserts them.
			Tempo = TargetTable.Clone
			For Each Dr As DataRow In TargetTable.Rows
				DrCe = Tempo.NewRow()
				For i = 0 To TargetTable.Columns.Count - 1
					If TargetTable.Columns(i).DataType.ToString = "System.DateTime" Then
						If IsDBNull(Dr(i)) Then
							CurDateTime = g_DateNull
						Else
							CurDateTime = CDate(Dr(i))
							If CurDateTime.Year < 1753 Then
								CurDateTime = g_DateNull
							End If
						End If

						DrCe(i) = CurDateTime.Year.ToString("0000") & "-"c & CurDateTime.Month.ToString("00") & "-"c & CurDateTime.Day.ToString("00") & "T" _
																& CurDateTime.Hour.ToString("00") & ":"c & CurDateTime.Minute.ToString("00") & ":"c & CurDateTime.Second.ToString("00")
					Else
						DrCe(i) = Dr(i)

					End If
				Next
				Tempo.Rows.Add(DrCe)
			Next
			Ds.Tables.Add(Tempo)

		Next
		SqlCeAdapter.Update(Ds)
	End Sub

	''' <summary>
	''' Runs a local statement under the mutex on a freshly opened connection. Execution errors are
	''' ignored, so callers get neither a failure nor a row count.
	''' </summary>
	Public Sub ExecuteNonQueryLocal(ByVal Query As String)
		m_MutexExecuteLocal.WaitOne()

		SqlConn_Open()
		Dim MyOpenCmd As New SqlCeCommand(Query, m_SqlConn)
		Try
			MyOpenCmd.ExecuteNonQuery()
		Catch ex As Exception

		End Try
		m_SqlConn.Close()
		m_MutexExecuteLocal.ReleaseMutex()

	End Sub

	''' <summary>
	''' The application's major, minor and build numbers, joined by dots.
	''' </summary>
	Private Function GetRelease() As String
		Return My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString
	End Function

	''' <summary>
	''' Brings local copies of remote tables up to date, guided by the Versions tables on both
	''' sides. Local Versions is checked first. Then each table to sync is rebuilt when it is absent
	''' from local Versions, when its version differs, or when the local table is missing. It is
	''' updated incrementally when its local data is older and KeepLocal is 1, and left alone
	''' otherwise. Progress goes through worker, and text goes to Status on the UI thread.
	''' </summary>
	Public Sub ImportDistantTableToLocal(ByRef worker As BackgroundWorker, ByVal FinishedValued As Integer, ByVal Status As TextBox, Optional ByVal ForceAll As Boolean = False)
		Dim step1 As Integer = 0

		Dim LastType As String = ""
		' With no local Versions table, one is created empty with the remote columns.
		If CInt(GetDataScalarLocal("SELECT Count(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'Versions'")) = 0 Then
			CreateTable("Versions", Nothing, "")

		Else
			' If either side lacks the 'Versions' entry, the values differ, or the Software entry
			' does not match this build's release, local Versions is reset. It is recreated and
			' copied from the server. Every table version is set to '0' with a NULL
			' LastDataUpdate, which forces the rebuilds below. Software is set to the current
			' release.
			If IsNothing(GetDataScalar("SELECT Version FROM Versions WHERE Nom = 'Versions'")) Or IsNothing(GetDataScalarLocal("SELECT Version FROM Versions WHERE Nom = 'Versions'")) Then
				ExecuteNonQueryLocal("DROP TABLE Versions")
				CreateTable("Versions", Nothing, "")
				CopyDataTableToLocal("Versions", Nothing, "")
				ExecuteNonQueryLocal("UPDATE Versions SET VERSION='0' , LastDataUpdate = NULL WHERE Nom <> 'Software' AND Nom <> 'Versions'")
				ExecuteNonQueryLocal("UPDATE Versions SET VERSION='" & GetRelease() & "' , LastDataUpdate = getdate() WHERE Nom = 'Software';")

			ElseIf GetDataScalar("SELECT Version FROM Versions WHERE Nom = 'Versions'").ToString() <> GetDataScalarLocal("SELECT Version FROM Versions WHERE Nom = 'Versions'").ToString() Or GetDataScalarLocal("SELECT Version FROM Versions WHERE Nom = 'Software'").ToString() <> GetRelease() Then
				ExecuteNonQueryLocal("DROP TABLE Versions")
				CreateTable("Versions", Nothing, "")
				CopyDataTableToLocal("Versions", Nothing, "")
				ExecuteNonQueryLocal("UPDATE Versions SET VERSION='0' , LastDataUpdate = NULL WHERE Nom <> 'Software' AND Nom <> 'Versions'")
				ExecuteNonQueryLocal("UPDATE Versions SET VERSION='" & GetRelease() & "' , LastDataUpdate =getdate() WHERE Nom = 'Software';")

			End If

		End If

		Dim SelectSql As String

		' Tables to sync: the remote Versions entries (all of them with ForceAll, otherwise only
		' KeepLocal > 0) plus all of EvrorenPublic.Versions, sorted by TYPE so the status text
		' shows one group per type.
		If ForceAll Then
			SelectSql = "SELECT * FROM ((SELECT * FROM Versions WHERE Nom  <> 'Software' AND Nom  <> 'Versions') UNION (SELECT * FROM EvrorenPublic.Versions)) AS Temp_table ORDER BY TYPE"
		Else
			SelectSql = "SELECT * FROM ((SELECT * FROM Versions WHERE KeepLocal > 0 AND Nom  <> 'Software' AND Nom  <> 'Versions') UNION (SELECT * FROM EvrorenPublic.Versions)) AS Temp_table ORDER BY TYPE"

		End If
		Dim dt As cEvrorenDataTable = GetDataTable(SelectSql, False)
		Dim LocalVersion As cEvrorenDataTable = GetDataTableLocal("SELECT * FROM Versions WHERE KeepLocal > 0 Order By Type")


		' Progress share per table. FinishedValued 100 with 9 rows gives 10. A rebuild reports
		' four quarters of CInt(10 / 4), and CInt rounds halves to even, so 2.5 gives 2 and the
		' four reports add 8. The final ReportProgress(FinishedValued) moves the bar to the end.
		Dim stepCalculator As Integer = CInt(FinishedValued / (dt.Rows.Count + 1))

		For Each dr As DataRow In dt.Rows
			Dim localVersions As DataRow() = LocalVersion.Select("Nom = '" & dr("Nom").ToString() & "'")
			' Prints ".." for another table of the same type; a new type prints " OK", a line
			' break, and the type name.
			If LastType = dr("type").ToString() Then
				SetTextboxText(Status, "..")
				SetTextboxSelect(Status)
			Else
				If LastType <> "" Then
					SetTextboxText(Status, " OK" & vbCrLf & dr("type").ToString())
					SetTextboxSelect(Status)
				Else
					SetTextboxText(Status, dr("type").ToString())
					SetTextboxSelect(Status)
				End If
			End If
			LastType = dr("type").ToString()
			If (localVersions).Count = 0 Then
				ExecuteNonQueryLocal("DROP TABLE " & dr("Nom").ToString() & "")
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				CreateTable(dr("Nom").ToString(), Status, dr("Database").ToString())
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				' KeepLocal 1 copies the rows; any other value leaves the rebuilt table empty.
				If CInt(dr("KeepLocal")) = 1 Then
					CopyDataTableToLocal(dr("Nom").ToString(), Status, dr("Database").ToString())
				End If
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				' Dates are written with the "u" format minus its trailing Z, which gives
				' yyyy-MM-dd HH:mm:ss.
				ExecuteNonQueryLocal("INSERT INTO Versions (ID,Nom,VERSION,KeepLocal,LastDataUpdate) VALUES (" & dr("ID").ToString() & ",'" & dr("Nom").ToString() & "'," & dr("Version").ToString() & ",1,'" & (EvrorenCDate(dr("LastDataUpdate"))).ToString("u").Replace("Z", "") & "') ")
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

			ElseIf (localVersions(0))("Version").ToString() <> dr("Version").ToString() Then
				ExecuteNonQueryLocal("DROP TABLE " & dr("Nom").ToString() & "")
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				CreateTable(dr("Nom").ToString(), Status, dr("Database").ToString())
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				If CInt(dr("KeepLocal")) = 1 Then
					CopyDataTableToLocal(dr("Nom").ToString(), Status, dr("Database").ToString())
				End If
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				ExecuteNonQueryLocal("UPDATE Versions set Version = '" & dr("Version").ToString() & "' ,LastDataUpdate = '" & (EvrorenCDate(dr("LastDataUpdate"))).ToString("u").Replace("Z", "") & "' where Nom ='" & dr("Nom").ToString() & "'")
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

			ElseIf CInt(GetDataScalarLocal("SELECT Count(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '" & dr("Nom").ToString() & "'")) = 0 Then
				ExecuteNonQueryLocal("DROP TABLE " & dr("Nom").ToString() & "")
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				CreateTable(dr("Nom").ToString(), Status, dr("Database").ToString())
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				If CInt(dr("KeepLocal")) = 1 Then
					CopyDataTableToLocal(dr("Nom").ToString(), Status, dr("Database").ToString())
				End If
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

				ExecuteNonQueryLocal("UPDATE Versions set Version = '" & dr("Version").ToString() & "' ,LastDataUpdate = '" & (EvrorenCDate(dr("LastDataUpdate"))).ToString("u").Replace("Z", "") & "' where Nom ='" & dr("Nom").ToString() & "'")
				step1 += CInt(stepCalculator / 4)
				worker.ReportProgress(step1)

			ElseIf CDate(localVersions(0)("LastDataUpdate")) < CDate(dr("LastDataUpdate")) And CInt(dr("KeepLocal")) = 1 Then
				' UpdateTable advances step1 itself through its ByRef argument, and a full step is
				' then added again here.
				UpdateTable(dr("Nom").ToString(), EvrorenCDate(localVersions(0)("LastDataUpdate")).ToString("u").Replace("Z", ""), EvrorenCDate(dr("LastDataUpdate")).ToString("u").Replace("Z", ""), Status, dr("Database").ToString(), step1, stepCalculator, worker)
				step1 += stepCalculator
				worker.ReportProgress(step1)
			Else
				step1 += stepCalculator
				worker.ReportProgress(step1)

			End If
		Next
		worker.ReportProgress(FinishedValued)
	End Sub


	''' <summary>
	''' Runs a local scalar query under the mutex on a freshly opened connection. The result is
	''' Nothing when no row comes back.
	''' </summary>
	Private Function InternalGetDataScalarLocal(ByVal sSql As String) As Object
		m_MutexExecuteLocal.WaitOne()
		Try
		Dim sqlComm As New SqlCeCommand(sSql, m_SqlConn)
		SqlConn_Open()

		InternalGetDataScalarLocal = sqlComm.ExecuteScalar()

		sqlComm.Dispose()
		sqlComm = Nothing


		m_SqlConn.Close()
		Finally
			m_MutexExecuteLocal.ReleaseMutex()
		End Try


	End Function

	''' <summary>
	''' Fills a local dataset with schema and data under the mutex; the query text is used as the
	''' table name, as in GetDataSet.
	''' </summary>
	Private Function InternalGetDataSetLocal(ByVal sSql As String) As cEvrorenDataSet
		m_MutexExecuteLocal.WaitOne()

		Dim Ds As New cEvrorenDataSet
		Try

		Dim SqlCeAdapter As New SqlCeDataAdapter(sSql, m_SqlConn)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)
		Ds.Query = sSql
		SqlCeAdapter.FillSchema(Ds, SchemaType.Source)
		SqlCeAdapter.Fill(Ds, sSql)
		SqlCeAdapter.Dispose()
		SqlCeAdapter = Nothing
		Finally
			m_MutexExecuteLocal.ReleaseMutex()
		End Try

		Return Ds
	End Function


	''' <summary>
	''' Local query with a result cache. MySQL's CONCAT(CrCode,' - ',CrNom) is rewritten to SQL
	''' Server CE "+" concatenation, and backticks are stripped before running. The cache key is the
	''' rewritten text with the backticks still in it. Callers get a copy, and the cache keeps its
	''' own copy, so editing a result never changes the cache. NoCache skips both the lookup and the
	''' store.
	''' </summary>
	Private Function InternalGetDataTableLocal(ByVal sSql As String, Optional ByVal FillScheman As Boolean = True, Optional NoCache As Boolean = False) As cEvrorenDataTable
		m_MutexExecuteLocal.WaitOne()

		Dim Dt As New cEvrorenDataTable
		Try
		sSql = sSql.Replace("CONCAT(CrCode,' - ',CrNom)", " CrCode + ' - ' + CrNom ")
		If g_TablesCache.ContainsKey(sSql) And Not NoCache Then
			Dt = g_TablesCache.Item(sSql).Copy()
		Else

			If IsNothing(m_SqlConn) Then
				checkConnectionToLocalDatabase()
			End If
			Dim SqlCeAdapter As New SqlCeDataAdapter(sSql.Replace("`", ""), m_SqlConn)
			Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)
			Dt.Query = sSql
			SqlCeAdapter.Fill(Dt)
			SqlCeAdapter.Dispose()
			SqlCeAdapter = Nothing

			If Not NoCache Then
				If g_TablesCache.ContainsKey(sSql) Then
					g_TablesCache.Item(sSql) = Dt.Copy()
				Else
					g_TablesCache.Add(sSql, Dt.Copy)
				End If
			End If

		End If
		Finally
			m_MutexExecuteLocal.ReleaseMutex()
		End Try
		Return Dt
	End Function


	''' <summary>
	''' Loads a local table with builder-generated insert, update and delete commands stored on
	''' Dt.P_SqlCeAdapter; backticks are stripped for SQL Server CE. These commands compare every
	''' column in their WHERE.
	''' </summary>
	Private Function InternalGetDataTableLocalWithCommands(ByVal sSql As String) As cEvrorenDataTable

		m_MutexExecuteLocal.WaitOne()

		Dim Dt As New cEvrorenDataTable
		Try
		Dim SqlCeAdapter As New SqlCeDataAdapter(sSql.Replace("`", ""), m_SqlConn)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)

		Dt.P_SqlCeAdapter.InsertCommand = SqlCeBuilder.GetInsertCommand()
		Dt.P_SqlCeAdapter.UpdateCommand = SqlCeBuilder.GetUpdateCommand()
		Dt.P_SqlCeAdapter.DeleteCommand = SqlCeBuilder.GetDeleteCommand()


		SqlCeAdapter.FillSchema(Dt, SchemaType.Source)
		Dt.Query = sSql
		SqlCeAdapter.Fill(Dt)
		Dt.SqlCeAdater = SqlCeAdapter

		Finally
			m_MutexExecuteLocal.ReleaseMutex()
		End Try

		Return Dt
	End Function


	Private Function InternalGetDataTableLocalWithCommands(ByVal sSql As String, ByVal PKField As String) As cEvrorenDataTable

		m_MutexExecuteLocal.WaitOne()

		Dim Dt As New cEvrorenDataTable
		Try
		Dt.PrimaryKeyColumnName = PKField
		Dim SqlCeAdapter As New SqlCeDataAdapter(sSql.Replace("`", ""), m_SqlConn)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)
		Dim myUpdateCommand As SqlCeCommand
		Dim myDeletecommand As SqlCeCommand

		myUpdateCommand = SqlCeBuilder.GetUpdateCommand()
		myDeletecommand = SqlCeBuilder.GetDeleteCommand()

		Dim StartWhereUpdate As Integer = myUpdateCommand.CommandText.IndexOf("WHERE")
		Dim StartWhereUpdatePK As Integer = StartWhereUpdate + myUpdateCommand.CommandText.Substring(StartWhereUpdate).IndexOf("[" & PKField)
		Dim WhereClauseUpdate As String = myUpdateCommand.CommandText.Substring(StartWhereUpdatePK, myUpdateCommand.CommandText.Substring(StartWhereUpdatePK).IndexOf(")"))

		myUpdateCommand.CommandText = myUpdateCommand.CommandText.Substring(0, StartWhereUpdate) + " Where " + WhereClauseUpdate

		Dt.P_SqlCeAdapter.InsertCommand = SqlCeBuilder.GetInsertCommand()
		Dt.P_SqlCeAdapter.UpdateCommand = myUpdateCommand
		Dt.P_SqlCeAdapter.DeleteCommand = myDeletecommand


		SqlCeAdapter.FillSchema(Dt, SchemaType.Source)
		Dt.Query = sSql
		SqlCeAdapter.Fill(Dt)
		Dt.SqlCeAdater = SqlCeAdapter

		Finally
			m_MutexExecuteLocal.ReleaseMutex()
		End Try

		Return Dt
	End Function

	''' <summary>
	''' Saves local changes with the table's stored commands. When there are added rows and
	''' UpdateTableIfInsertedRow is set, the table is reloaded after saving. The caller's reference
	''' (ByRef) is then replaced by the reloaded table, with the commands, autoincrement column and
	''' key name copied over, and the old table is disposed. The reload takes the same mutex again
	''' while holding it, which a Mutex allows for its owning thread. Errors open a diagnostic
	''' dialog. The result is always True.
	''' </summary>
	Private Function InternalUpdateDataTableLocalWithCommand(ByRef dt As cEvrorenDataTable, Optional ByVal UpdateTableIfInsertedRow As Boolean = False) As Boolean
		m_MutexExecuteLocal.WaitOne()

		Dim SqlCeAdapter As New SqlCeDataAdapter(dt.Query, m_SqlConn)
		Dim SqlCeBuilder As New SqlCeCommandBuilder(SqlCeAdapter)
		Dim ObjectToReaload As cEvrorenDataTable

		Dim AddedDataView = New DataView(dt, "", "", DataViewRowState.Added)
		Try
			If AddedDataView.Count > 0 And UpdateTableIfInsertedRow Then
				dt.P_SqlCeAdapter.Update(dt)
				dt.AcceptChanges()
				ObjectToReaload = GetDataTableLocalWithCommands(dt.Query)
				ObjectToReaload.P_SqlCeAdapter.UpdateCommand = dt.P_SqlCeAdapter.UpdateCommand
				ObjectToReaload.P_SqlCeAdapter.InsertCommand = dt.P_SqlCeAdapter.InsertCommand
				ObjectToReaload.P_SqlCeAdapter.DeleteCommand = dt.P_SqlCeAdapter.DeleteCommand

				ObjectToReaload.AutoincrementColumn = dt.AutoincrementColumn
				ObjectToReaload.PrimaryKeyColumnName = dt.PrimaryKeyColumnName

				dt.Dispose()
				dt = ObjectToReaload


			Else
				dt.P_SqlCeAdapter.Update(dt)
				dt.AcceptChanges()

			End If
		Catch ex As Exception
			Dim errTable = New frmTables(dt, GetDataTable(dt.Query, False))
			errTable.txtMEssage.Text = "UpdateDataTableWithCommand:" & vbCrLf & ex.Message & vbCrLf
			errTable.txtMEssage.Text += "Querry:" & dt.Query & vbCrLf
			errTable.txtMEssage.Text += "UpdateCommand:" & dt.P_SqlCeAdapter.UpdateCommand.CommandText & vbCrLf

			For Each Parameter As SqlCeParameter In dt.P_SqlCeAdapter.UpdateCommand.Parameters
				errTable.txtMEssage.Text += "Paramettre:" & Parameter.ParameterName.PadLeft(10) & " -> " & Parameter.Value.ToString().PadLeft(10) & vbCrLf
			Next
			errTable.ShowDialog()
		End Try
		m_MutexExecuteLocal.ReleaseMutex()


		Return True
	End Function

	''' <summary>
	''' For each remote Versions entry with KeepLocal &gt; 0, runs the per-table import without
	''' progress reporting.
	''' </summary>
	Public Sub ImportDistantTableToLocal()

		'Get local Version Table
		Dim dt As cEvrorenDataTable = GetDataTable("SELECT * FROM Versions WHERE KeepLocal > 0 Order By Type", False)
		For Each dr As DataRow In dt.Rows
			ImportDistantTableToLocal(dr("Nom").ToString(), dr("Database").ToString(), CInt(dr("KeepLocal")), dr("Version").ToString(), CDate(dr("LastDataUpdate")))
		Next


	End Sub

	''' <summary>
	''' Per-table import with the same four cases as the progress version, but local Versions rows
	''' are not written here. The incremental case passes a new BackgroundWorker with
	''' WorkerReportsProgress on, because ReportProgress throws InvalidOperationException when that
	''' flag is off.
	''' </summary>
	Public Sub ImportDistantTableToLocal(ByVal tableName As String, ByVal databaseName As String, ByVal keepLocal As Integer, ByVal version As String, ByVal lastDataUpdate As DateTime)
		Dim localVersions As DataRow()
		Dim LocalVersion As cEvrorenDataTable = GetDataTableLocal("SELECT * FROM Versions WHERE KeepLocal > 0 Order By Type")

		localVersions = LocalVersion.Select("Nom = '" & tableName & "'")
		If (localVersions).Count = 0 Then
			ExecuteNonQueryLocal("DROP TABLE " & tableName & "")
			CreateTable(tableName, Nothing, databaseName)
			If keepLocal = 1 Then
				CopyDataTableToLocal(tableName, Nothing, databaseName)
			End If

		ElseIf (localVersions(0))("Version").ToString() <> version Then
			ExecuteNonQueryLocal("DROP TABLE " & tableName & "")
			CreateTable(tableName, Nothing, databaseName)
			If keepLocal = 1 Then
				CopyDataTableToLocal(tableName, Nothing, databaseName)
			End If
		ElseIf CInt(GetDataScalarLocal("SELECT Count(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '" & tableName & "'")) = 0 Then
			ExecuteNonQueryLocal("DROP TABLE " & tableName & "")
			CreateTable(tableName, Nothing, databaseName)
			If keepLocal = 1 Then
				CopyDataTableToLocal(tableName, Nothing, databaseName)
			End If


		ElseIf CDate(localVersions(0)("LastDataUpdate")) < lastDataUpdate And keepLocal = 1 Then

			UpdateTable(tableName, SqlDateTime(CDate(localVersions(0)("LastDataUpdate"))), lastDataUpdate.ToString(), Nothing, databaseName, 1, 1, New BackgroundWorker() With {.WorkerReportsProgress = True})

		End If
	End Sub
	''' <summary>
	''' Checks the remote schema; DBName is SQL, with DATABASE() as the default. It returns False
	''' without querying when no local connection exists, as for the databases that skip local
	''' setup.
	''' </summary>
	Public Function TableExist(ByRef TableName As String, Optional ByVal DBName As String = "DATABASE()") As Boolean
		TableExist = False
		If Not m_SqlConn Is Nothing Then
			TableExist = CInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Information_Schema.Tables WHERE TABLE_NAME = '" & TableName & "' AND TABLE_SCHEMA = " & DBName, 0)) > 0
		End If
	End Function

	''' <summary>
	''' SELECT 1 gives Nothing when the table is absent, so IsNot Nothing means the table exists
	''' locally.
	''' </summary>
	Public Function TableExistLocale(ByRef tableName As String) As Boolean
		Return (Not m_SqlConn Is Nothing) AndAlso (G_DBConnection.GetDataScalarLocal("SELECT 1 FROM Information_Schema.Tables WHERE TABLE_NAME = '" & tableName & "'") IsNot Nothing)
	End Function
	''' <summary>
	''' When the local file is missing, creates it with m_SqlEngine and shows a message. m_SqlEngine
	''' is set only when the file was already missing at construction.
	''' </summary>
	Public Function CheckDBLocal() As Boolean
		Dim cnStr As String
		CheckDBLocal = True

		cnStr = "Data Source=" & g_LocalDBFilePathname & ";Password=YOUR_LOCAL_DB_PASSWORD;Persist Security Info=True;"

		Dim Cmd As New SqlCeCommand()


		If Not File.Exists(g_LocalDBFilePathname) Then
			m_SqlEngine.CreateDatabase()
			MessageBox.Show("Database local non existante")
		End If

	End Function

	Public Function GetDataTableLocal(ByVal sSql As String, Optional ByVal FillScheman As Boolean = True, Optional NoCache As Boolean = False) As cEvrorenDataTable
		Return InternalGetDataTableLocal(sSql, FillScheman, NoCache)
	End Function

	''' <summary>
	''' Adds a report once. It runs RapportQuerry only when no Rapports row has that Ident, then
	''' adds a SMALLINT permission column with the same name and default 0 to DroitUserRapport.
	''' </summary>
	Public Sub addRapport(RapportIdent As String, RapportQuerry As String)

		If CInt(G_DBConnection.GetDataScalar(String.Format("SELECT COUNT(*) FROM Rapports WHERE Ident = '{0}'", RapportIdent), 0)) = 0 Then
			G_DBConnection.ExecuteNonQueryDistant(RapportQuerry)
			AddRapportRigth(RapportIdent)
		End If

	End Sub

	Private Sub AddRapportRigth(Ident As String)
		Dim model As String = "ALTER TABLE `DroitUserRapport` ADD COLUMN `{0}` SMALLINT (3) DEFAULT 0 NULL;"


		G_DBConnection.ExecuteNonQueryDistant(String.Format(model, Ident))

	End Sub

	''' <summary>
	''' Appends the line to a per-day log file, but only for two specific database names compared in
	''' upper case; other databases log nothing.
	''' </summary>
	Public Sub AjoutLogFenetreB2B2cSearch(ByVal str As String)
		If g_Settings("CurrentDBName").ToString.ToUpper() = "CLIENTALPHA" Or g_Settings("CurrentDBName").ToString.ToUpper() = "CLIENTBETAXY" Then
			File.AppendAllText(g_FolderIntermediaireLocalApp & Now.ToMysqlDateString() & "-LogfenetreAppel.txt", Now.ToMysqlDateTimeString() & str & vbCrLf)
		End If
	End Sub

	''' <summary>
	''' BDName is SQL, like DBName in AddColumnToTable, so a literal schema name must be passed
	''' already quoted.
	''' </summary>
	Public Function ColumnExistInTable(ByVal ColumnName As String, ByVal TableName As String, Optional ByVal BDName As String = "DATABASE()") As Boolean
		Dim ColumnExistInTableTemplate As String = "SELECT COUNT(*) FROM `information_schema`.columns
WHERE table_name = '{0}'
	AND column_name = '{1}'
	AND table_schema = {2};"

		Return CInt(G_DBConnection.GetDataScalar(String.Format(ColumnExistInTableTemplate, TableName, ColumnName, BDName))) > 0
	End Function


End Class
