''' <summary>
''' Describes how a model column maps to tables, validation lookups and dependencies on other
''' columns. The three dependency lists are stored as comma-joined strings and rebuilt on every
''' read, so each read returns a fresh list. Changing that list in place stores nothing; only
''' assigning a whole list does. Empty entries are dropped, so setting {"A","","B"} reads back as
''' {"A","B"}.
''' </summary>
Public Class ExcelModelCellType
    Const Splitter As String = ","

    Public Property TableName As String
    Public Property TableColumn As String
    ''' <summary>
    ''' Friend so code in this assembly can assign the joined text directly. It must be set before
    ''' the getter runs, since splitting Nothing throws.
    ''' </summary>
    Friend _dependsOnTable As String
    Public Property DependsOnTables As List(Of String)
        Get
            Return _dependsOnTable.Split({Splitter}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Get
        Set(ByVal value As List(Of String))
            _dependsOnTable = String.Join(Splitter, value)
        End Set
    End Property

    Friend _dependsOnColumn As String
    Public Property DependsOnColumns As List(Of String)
        Get
            Return _dependsOnColumn.Split({Splitter}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Get
        Set(ByVal value As List(Of String))
            _dependsOnColumn = String.Join(Splitter, value)
        End Set
    End Property

    Friend _dependsOnCurrentTableCheck As String
    Public Property DependsOnCurrentTableChecks As List(Of String)
        Get
            Return _dependsOnCurrentTableCheck.Split({Splitter}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Get
        Set(value As List(Of String))
            Me._dependsOnCurrentTableCheck = String.Join(",", value)
        End Set
    End Property

    Public Property ValidationColumn As String
    Public Property ValidationColumnData As String
    Public Property DatabaseValue As String
    Public Property DefaultValue As String
    Public Property ExcelModelColumnTypeType As ExcelModelCellTypeType
    Public Property ValidationTable As String
End Class
