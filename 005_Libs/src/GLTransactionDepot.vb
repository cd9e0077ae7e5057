' Maps a row of the GLTransactionDepot table onto a GLEntity subclass; each row ties a GL
' transaction to a GL code and can link to another row of the same table. Load fills an instance
' made with the parameterless constructor from one row, GetListForDatabaseOperations turns it back
' into column pairs for writing, and the shared Delete removes a row by key with a direct
' statement.
Imports BelmeRen


Public Class GLTransactionDepot
    Inherits GLEntity

    Private _FKGLTransaction As Integer
    Private _FKGLCode As Integer
    Private _FKGLTransactionDepot As Integer?
    Const _PrimaryKey As String = "PKGLTransactionDepot"
    Const _TableName As String = "GLTransactionDepot"

    ''' <summary>
    ''' Unlike the operation class, the key is exposed read-write over the base class's _ID, which
    ''' is how Load sets it.
    ''' </summary>
    Public Property PKGLTransactionDepot() As Integer?
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer?)
            Me._ID = value
        End Set
    End Property
    Public Property FKGLTransaction() As Integer
        Get
            Return Me._FKGLTransaction
        End Get
        Set(ByVal value As Integer)
            Me._FKGLTransaction = value
        End Set
    End Property

    Public Property FKGLCode() As Integer
        Get
            Return Me._FKGLCode
        End Get
        Set(ByVal value As Integer)
            Me._FKGLCode = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing when the row has no link; Load assigns it only for a non-null column, and the column
    ''' list leaves it out while it is unset.
    ''' </summary>
    Public Property FKGLTransactionDepot() As Integer?
        Get
            Return Me._FKGLTransactionDepot
        End Get
        Set(ByVal value As Integer?)
            Me._FKGLTransactionDepot = value
        End Set
    End Property


    ''' <summary>
    ''' Retourne tout les champs avec leur représentation en string
    ''' </summary>
    ''' <returns>dictionary qui contient tout les champs</returns>

    Friend Overrides Function GetListForDatabaseOperations() As Dictionary(Of String, String)
        ' The primary key is never part of the list, and the two required keys are written even
        ' when 0, since nothing is checked here.
        Dim returnList As New Dictionary(Of String, String)
        returnList.Add("FKGLTransaction", Me.FKGLTransaction.ToString)
        returnList.Add("FKGLCode", Me.FKGLCode.ToString)
        If Me.FKGLTransactionDepot IsNot Nothing Then returnList.Add("FKGLTransactionDepot", Me.FKGLTransactionDepot.Value.ToString)
        Return returnList
    End Function

    Friend Overrides ReadOnly Property PrimaryKey As String
        Get
            Return _PrimaryKey

        End Get
    End Property

    Friend Overrides ReadOnly Property TableName As String
        Get
            Return _TableName
        End Get
    End Property

    Public Shared Function Load(id As Integer, connexion As cConnectDatabaseForComptabilite) As GLTransactionDepot
        Dim dt As cEvrorenDataTable = connexion.GetDataTable("SELECT * FROM GLTransactionDepot WHERE PKGLTransactionDepot = " & id.ToString, False)
        If (dt.Rows.Count > 0) Then
            Dim newOpe As New GLTransactionDepot
            newOpe.PKGLTransactionDepot = Integer.Parse(dt.Rows(0)(_PrimaryKey).ToString)
            newOpe.FKGLTransaction = Integer.Parse(dt.Rows(0)("FKGLTransaction").ToString)
            newOpe.FKGLCode = Integer.Parse(dt.Rows(0)("FKGLCode").ToString)
            If Not IsDBNull(dt.Rows(0)("FKGLTransactionDepot")) Then newOpe.FKGLTransactionDepot = Integer.Parse(dt.Rows(0)("FKGLTransactionDepot").ToString)
            Return newOpe

        Else
            Throw New InvalidOperationException("No transaction found using this ID")
        End If
    End Function

    ''' <summary>
    ''' Runs the delete directly on the connection with the key concatenated into the SQL; nothing
    ''' is loaded or checked first.
    ''' </summary>
    Public Shared Sub Delete(id As Integer, connexion As cConnectDatabaseForComptabilite)
        connexion.ExecuteNonQueryDistant("DELETE FROM GLTransactionDepot WHERE PKGLTransactionDepot=" & id.ToString)
    End Sub

End Class
