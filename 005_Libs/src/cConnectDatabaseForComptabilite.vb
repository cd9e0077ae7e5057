' Persists GLEntity objects through the base Insert and Update, using each entity's TableName,
' PrimaryKey and column dictionary. Save chooses update or insert from whether _ID is set. Insert
' writes the new key back into _ID, which Update then needs.
Imports BelmeRen
Imports BelmeRen.mEvroren

Public Class cConnectDatabaseForComptabilite
    Inherits cConnectDatabase

    Public Sub New(ByVal connexionString As String)
        MyBase.New(connexionString)
    End Sub

    Public Sub New(ByVal Ip As String, ByVal user As String, ByVal pass As String, ByVal bd As String)
        MyBase.New(Ip, user, pass, bd, False, 3308)
    End Sub


#Region "GL"
    Public Function Save(ByVal entity As GLEntity) As Integer
        If entity._ID.HasValue Then
            Update(entity)
        Else
            Insert(entity)
        End If
        Return entity._ID.Value
    End Function

    Public Overloads Function Insert(ByVal entity As GLEntity) As Integer
        entity._ID = Insert(entity.TableName, entity.GetListForDatabaseOperations)
        Return entity._ID.Value
    End Function

    ''' <summary>
    ''' A transaction with no ancestor becomes its own ancestor, which takes two writes: the insert,
    ''' then an update carrying its new ID. VB picks overloads by declared type, so Save, which
    ''' holds a GLEntity, reaches the GLEntity overload and not this one.
    ''' </summary>
    Public Overloads Function Insert(ByVal entity As GLTransaction) As Integer
        Insert(CType(entity, GLEntity))
        If Not entity.FKGLTransactionAncestor.HasValue Then
            entity.FKGLTransactionAncestor = entity._ID.Value
            Update(entity)
        End If
        Return entity._ID.Value
    End Function

    Public Overloads Sub Update(ByVal entity As GLEntity)
        If entity._ID.HasValue Then
            Update(entity.TableName, entity.GetListForDatabaseOperations, entity.PrimaryKey & "=" & entity._ID.Value.ToString, False)
        Else
            ' Thrown when the entity was never inserted, that is, when _ID is still empty.
            Throw New InvalidOperationException("Cannot update the entity whitout id")
        End If
    End Sub

    Public Function GetItem(tableName As String, primaryKey As String, id As Integer) As DataRow
        ' Returns only the first matching row and throws when there is none.
        Dim table As DataTable = GetDataTable("SELECT * FROM " & tableName & " WHERE " & primaryKey & " = " & id, False)
        If table.Rows.Count > 0 Then
            Return table.Rows(0)
        Else
            Throw New InvalidOperationException("No item found")
        End If
    End Function
#End Region

End Class
