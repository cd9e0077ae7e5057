''' <summary>
''' Maps one row of the GLConfigurationPaye table, tying a branch ID and an account-type key to an
''' optional GL account key. Rows come in through ConverFromDataRow, which parses each column of a
''' DataRow. They go out through GetListForDatabaseOperations, which turns the properties back into
''' column-name/string pairs for database writes. The record key sits in the inherited _ID field,
''' which this class fills only when it reads a row.
''' </summary>
Public Class GLConfigurationPaye
    Inherits GLEntity

    Private Const _PrimaryKey As String = "PKGLConfigurationPaye"
    Private Const _TableName As String = "GLConfigurationPaye"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Read-only view of the inherited _ID; within this class only ConverFromDataRow assigns it.
    ''' </summary>
    Public ReadOnly Property PKConfigurationPaye() As Nullable(Of Integer)
        Get
            Return Me._ID
        End Get
    End Property

    Private _FKSuccursaleID As Integer
    Public Property FKSuccursaleID() As Integer
        Get
            Return _FKSuccursaleID
        End Get
        Set(ByVal value As Integer)
            _FKSuccursaleID = value
        End Set
    End Property

    Private _FKGLConfigurationPayeTypeCompte As Integer
    Public Property FKGLConfigurationPayeTypeCompte() As Integer
        Get
            Return _FKGLConfigurationPayeTypeCompte
        End Get
        Set(ByVal value As Integer)
            _FKGLConfigurationPayeTypeCompte = value
        End Set
    End Property


    ''' <summary>
    ''' Nullable so that a NULL FKGLCompte column survives the round trip: it becomes Nothing on
    ''' read and is left out on write.
    ''' </summary>
    Private _FKGLCompte As Nullable(Of Integer)
    Public Property FKGLCompte() As Nullable(Of Integer)
        Get
            Return _FKGLCompte
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _FKGLCompte = value
        End Set
    End Property


#Region "Return list of property (in string) to processInsert/Update/Delete"

    Friend Overrides Function GetListForDatabaseOperations() As Generic.Dictionary(Of String, String)
        Dim lst As New Generic.Dictionary(Of String, String)

        lst.Add("FKSuccursaleID", Me.FKSuccursaleID.ToString)

        ' With no account key, the column is left out of the pairs instead of being sent as text.
        If Me.FKGLCompte IsNot Nothing Then
            lst.Add("FKGLCompte", Me.FKGLCompte.ToString)
        End If

        lst.Add("FKGLConfigurationPayeTypeCompte", Me.FKGLConfigurationPayeTypeCompte.ToString)

        Return lst
    End Function
#End Region

#Region "Mandatory subs/functions of all cEntity"

    Friend Overrides ReadOnly Property PrimaryKey() As String
        Get
            Return _PrimaryKey
        End Get
    End Property

    Friend Overrides ReadOnly Property TableName() As String
        Get
            Return _TableName
        End Get
    End Property


    ''' <summary>
    ''' Converts the rows in table order; an empty table gives an empty list.
    ''' </summary>
    Private Shared Function ConvertFromDataTable(ByRef data As DataTable) As List(Of GLConfigurationPaye)
        Dim lst As New List(Of GLConfigurationPaye)
        For Each row As DataRow In data.Rows
            lst.Add(ConverFromDataRow(row))
        Next
        Return lst
    End Function

    Private Shared Function ConverFromDataRow(ByVal row As DataRow) As GLConfigurationPaye
        Dim aGLConfigurationPaye As New GLConfigurationPaye
        With aGLConfigurationPaye
            ' DBNull becomes Nothing; any other value goes through ToString and Integer.Parse, so
            ' a stored 12 yields 12.
            If IsDBNull(row("FKGLCompte")) Then
                .FKGLCompte = Nothing
            Else
                .FKGLCompte = Integer.Parse(row("FKGLCompte").ToString)
            End If
            ' These two columns have no DBNull check, so a NULL in either one makes Integer.Parse
            ' throw.
            .FKGLConfigurationPayeTypeCompte = Integer.Parse(row("FKGLConfigurationPayeTypeCompte").ToString)
            .FKSuccursaleID = Integer.Parse(row("FKSuccursaleID").ToString)

            ._ID = Integer.Parse(row(_PrimaryKey).ToString)
        End With

        Return aGLConfigurationPaye
    End Function
#End Region


End Class
