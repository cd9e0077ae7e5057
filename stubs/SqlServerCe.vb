' Stands in for System.Data.SqlServerCe (SQL Server Compact), the local cache database.
' The work is handed on to SQLite through Mono.Data.Sqlite: the connection string's Data Source
' names the SQLite file, its password is not used.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Inherits DbConnection

        Friend ReadOnly Inner As New SqliteConnection()
        Private m_ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>The Data Source of a SQL CE connection string, the database file.</summary>
        Friend Shared Function FilePath(connectionString As String) As String
            Dim builder As New DbConnectionStringBuilder() With {.ConnectionString = connectionString}
            Return CStr(builder("Data Source"))
        End Function

        Public Overrides Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = value
                ' Only the Data Source reaches SQLite, so any other keyword of the SQL CE
                ' connection string is dropped here, where SQL Server Compact would apply it.
                Inner.ConnectionString = New SqliteConnectionStringBuilder() With {.DataSource = FilePath(value)}.ToString()
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return Inner.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return FilePath(m_ConnectionString)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' Reports the SQLite library's version, not a SQL Server Compact one.
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub Open()
            Inner.Open()
        End Sub

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' Returns the SqliteTransaction itself rather than a SqlCeTransaction, which this stub
            ' does not define; ToSqlite casts it back when a command is given it.
            Return Inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCeCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class SqlCeEngine
        Private ReadOnly m_ConnectionString As String

        Public Sub New(connectionString As String)
            m_ConnectionString = connectionString
        End Sub

        ''' <summary>Creates the empty database file named by the connection string.</summary>
        Public Sub CreateDatabase()
            ' SqliteConnection.CreateFile creates the file even where one already exists, leaving
            ' it empty, whereas SQL Server Compact refuses to create a database over an existing
            ' file.
            SqliteConnection.CreateFile(SqlCeConnection.FilePath(m_ConnectionString))
        End Sub

        ''' <summary>The engine holds nothing open.</summary>
        Public Sub Dispose()
        End Sub
    End Class

    Public Class SqlCeParameter
        Inherits DbParameter

        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Public Class SqlCeParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly m_List As New List(Of SqlCeParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return m_List
            End Get
        End Property

        Public Overrides Function Add(value As Object) As Integer
            m_List.Add(CType(value, SqlCeParameter))
            Return m_List.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each value In values
                Add(value)
            Next
        End Sub

        Public Overrides Sub Clear()
            m_List.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return m_List.Contains(TryCast(value, SqlCeParameter))
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(m_List, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return m_List.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return m_List(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return m_List(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return m_List.IndexOf(TryCast(value, SqlCeParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return m_List.FindIndex(Function(p) p.ParameterName = parameterName)
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            m_List.Insert(index, CType(value, SqlCeParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            m_List.Remove(CType(value, SqlCeParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            m_List.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            m_List.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            m_List(index) = CType(value, SqlCeParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            m_List(IndexOf(parameterName)) = CType(value, SqlCeParameter)
        End Sub
    End Class

    Public Class SqlCeCommand
        Inherits DbCommand

        Private ReadOnly m_Parameters As New SqlCeParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As SqlCeConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.None
        Public Shadows Property Connection As SqlCeConnection
        Protected Overrides Property DbTransaction As DbTransaction

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Connection
            End Get
            Set(value As DbConnection)
                Connection = CType(value, SqlCeConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As SqlCeParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property

        ''' <summary>
        ''' The SQLite command that runs this one. INFORMATION_SCHEMA.TABLES, which SQL CE has and
        ''' SQLite has not, is read from sqlite_master.
        ''' </summary>
        Private Function ToSqlite() As SqliteCommand
            ' Only INFORMATION_SCHEMA.TABLES is rewritten, and it yields just a TABLE_NAME column;
            ' every other SQL CE view or dialect feature is passed to SQLite unchanged.
            Dim sql = Regex.Replace(CommandText, "INFORMATION_SCHEMA\.TABLES", "(SELECT name AS TABLE_NAME FROM sqlite_master WHERE type = 'table')", RegexOptions.IgnoreCase)
            Dim command As New SqliteCommand(sql, Connection.Inner) With {.CommandTimeout = CommandTimeout, .Transaction = CType(DbTransaction, SqliteTransaction)}
            For Each parameter As SqlCeParameter In m_Parameters
                ' Only the name and the value are passed on, with Nothing becoming DBNull; DbType,
                ' Size and Direction are ignored, so SQLite binds each value by its own .NET type
                ' and output parameters never receive a value.
                command.Parameters.Add(New SqliteParameter(parameter.ParameterName, If(parameter.Value, DBNull.Value)))
            Next
            Return command
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ToSqlite().ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using command = ToSqlite()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using command = ToSqlite()
                Return command.ExecuteScalar()
            End Using
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqlCeParameter()
        End Function

        ''' <summary>
        ''' Prepare does nothing here, where SQL Server Compact compiles the command ahead; each
        ''' Execute builds a fresh SQLite command instead.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Overrides Sub Cancel()
        End Sub
    End Class

    Public Class SqlCeDataAdapter
        Inherits DbDataAdapter

        ''' <summary>
        ''' Only RowUpdating is declared, for the command builder; SQL Server Compact's adapter also
        ''' raises RowUpdated, which has no event here.
        ''' </summary>
        Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As SqlCeConnection)
            SelectCommand = New SqlCeCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            Me.New(selectCommandText, New SqlCeConnection(selectConnectionString))
        End Sub

        Public Shadows Property SelectCommand As SqlCeCommand
            Get
                Return CType(MyBase.SelectCommand, SqlCeCommand)
            End Get
            Set(value As SqlCeCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        Public Shadows Property InsertCommand As SqlCeCommand
            Get
                Return CType(MyBase.InsertCommand, SqlCeCommand)
            End Get
            Set(value As SqlCeCommand)
                MyBase.InsertCommand = value
            End Set
        End Property

        Public Shadows Property UpdateCommand As SqlCeCommand
            Get
                Return CType(MyBase.UpdateCommand, SqlCeCommand)
            End Get
            Set(value As SqlCeCommand)
                MyBase.UpdateCommand = value
            End Set
        End Property

        Public Shadows Property DeleteCommand As SqlCeCommand
            Get
                Return CType(MyBase.DeleteCommand, SqlCeCommand)
            End Get
            Set(value As SqlCeCommand)
                MyBase.DeleteCommand = value
            End Set
        End Property

        ''' <summary>Lets a command builder supply the missing commands row by row.</summary>
        Protected Overrides Sub OnRowUpdating(value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    Public Class SqlCeCommandBuilder
        Inherits DbCommandBuilder

        Public Sub New()
            QuotePrefix = "["
            QuoteSuffix = "]"
        End Sub

        Public Sub New(adapter As SqlCeDataAdapter)
            Me.New()
            DataAdapter = adapter
        End Sub

        Public Shadows Function GetInsertCommand() As SqlCeCommand
            Return CType(MyBase.GetInsertCommand(), SqlCeCommand)
        End Function

        Public Shadows Function GetUpdateCommand() As SqlCeCommand
            Return CType(MyBase.GetUpdateCommand(), SqlCeCommand)
        End Function

        Public Shadows Function GetDeleteCommand() As SqlCeCommand
            Return CType(MyBase.GetDeleteCommand(), SqlCeCommand)
        End Function

        ' SQLite binds each value by its own type, so the schema row adds nothing to the parameter.
        Protected Overrides Sub ApplyParameterInfo(parameter As DbParameter, row As DataRow, statementType As StatementType, whereClause As Boolean)
        End Sub

        Protected Overrides Function GetParameterName(parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function

        ' Called with the old adapter when it is released and with the new one when it is set.
        Protected Overrides Sub SetRowUpdatingHandler(adapter As DbDataAdapter)
            If adapter Is DataAdapter Then
                RemoveHandler CType(adapter, SqlCeDataAdapter).RowUpdating, AddressOf Adapter_RowUpdating
            Else
                AddHandler CType(adapter, SqlCeDataAdapter).RowUpdating, AddressOf Adapter_RowUpdating
            End If
        End Sub

        Private Sub Adapter_RowUpdating(sender As Object, e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace
