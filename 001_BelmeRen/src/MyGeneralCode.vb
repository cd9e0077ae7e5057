Public Class cDataWhitChilds
    Public Data As DataView
    Public Child As New Dictionary(Of Integer, cDataWhitChilds)
    Public DataRow As DataRowView
End Class

Public Class cEvrorenDataSet
    Inherits DataSet
    Private _Query As String
    Public Property Query() As String
        Get
            Return _Query
        End Get
        Set(ByVal value As String)
            _Query = value
        End Set
    End Property

    Public Function IsDirty() As Boolean

        Dim bIsDirty = New Boolean()
        bIsDirty = False

        'On effectue une copie des données
        Dim WorkingCopy = Me.GetChanges()

        'Selon qu'il y ait ou non des lignes dans cette copie, cela indique que
        'des données ont été modifiées et la return_value est positionnée 
        'en fonction
        If Not IsNothing(WorkingCopy) Then
            ' GetChanges returns Nothing when nothing changed, which leaves the result False.
            If WorkingCopy.Tables.Count > 0 Then
                bIsDirty = True
            Else
                bIsDirty = False
            End If
        End If

        'on retourne le résultat
        IsDirty = bIsDirty

    End Function

End Class

Public Class cEvrorenDataTable
    Inherits DataTable

    Default Public ReadOnly Property Item(ByVal Index As Integer) As DataRow
        Get
            Return Rows(Index)
        End Get
    End Property
    ''' <summary>
    ''' Duplique la ligne spécifiée par l'index
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <param name="UseDefaultView"></param>
    Public Sub DuplicateRow(ByVal Index As Integer, Optional ByVal UseDefaultView As Boolean = False)
        Dim rowCopy As DataRow = Me.NewRow()
        ' When True, Index is a position in DefaultView, so it follows the current sort and
        ' filter.
        If UseDefaultView = True Then
            'Se sert du defaultView
            For Each col As DataColumn In Me.Columns
                ' Auto-increment columns are skipped so the duplicate gets a fresh key from the
                ' seed instead of repeating the source key.
                If col.AutoIncrement = False Then
                    rowCopy(col.ColumnName) = Me.DefaultView(Index)(col.ColumnName)
                End If
            Next
        Else
            'Se sert du la premiere table
            For Each col As DataColumn In Me.Columns
                If col.AutoIncrement = False Then rowCopy(col.ColumnName) = Me(Index)(col.ColumnName)
            Next
        End If

        Me.Rows.Add(rowCopy)
    End Sub
    ''' <summary>
    ''' Change l'ordre des lignes pour OrderField
    ''' </summary>
    ''' <param name="OrderField"></param>
    ''' <param name="TypeOrder"></param>
    Public Sub SetOrder(ByVal OrderField As String, Optional ByVal TypeOrder As String = "ASC")
        Dim I As Integer = 0
        ' The sort stays on DefaultView after the call. The view's order decides the new numbers.
        ' Values 5, 10 and 10 become 0, 1 and 2, and ties keep their view order.
        Me.DefaultView.Sort = OrderField & " " & TypeOrder
        For Each dt As DataRowView In Me.DefaultView
            dt(OrderField) = I
            I += 1
        Next
    End Sub

    Public Sub Add(ByVal table As DataTable)
        Me.Merge(table)
    End Sub

    Private m_AutoincrementColumn As String = ""
    ''' <summary>
    ''' Nom de la colonne en autoincrement
    ''' Permet de donner des valeurs avec AutoincrementStep et valeurs par dafaut de la colonne
    ''' </summary>
    ''' <value></value>
    Public Property AutoincrementColumn As String
        Get
            Return m_AutoincrementColumn
        End Get
        Set(value As String)
            ' Only one column carries the auto-increment at a time. The previous one is turned off
            ' before the new one is set.
            If m_AutoincrementColumn <> "" Then Columns(m_AutoincrementColumn).AutoIncrement = False

            If value.Trim <> "" Then
                m_AutoincrementColumn = value
                Columns(value).AutoIncrement = True
                'recherche la valeur la plus haute courante
                Try
                    ' Seeds from the highest existing value plus one. Existing keys 3, 7 and 41
                    ' give a seed of 42. An empty table makes Max return DBNull, so the seed is 1.
                    ' A failing Compute, for example on a non-numeric column, also falls back to
                    ' 1.
                    Dim vlMax = Compute("Max(" & "[" & value & "])+1", "")
                    If IsDBNull(vlMax) Then Columns(value).AutoIncrementSeed = 1 Else Columns(value).AutoIncrementSeed = CInt(vlMax)
                Catch ex As Exception
                    Columns(value).AutoIncrementSeed = 1
                End Try
            End If
        End Set
    End Property

    Private Sub cEvrorenDataTable_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If P_MySqlAdater IsNot Nothing Then P_MySqlAdater.Dispose()
        P_MySqlAdater = Nothing

        If P_SqlCeAdapter IsNot Nothing Then P_SqlCeAdapter.Dispose()
        P_SqlCeAdapter = Nothing

        If OriginalColumns IsNot Nothing Then OriginalColumns.Clear()

        If SqlCeAdater IsNot Nothing Then SqlCeAdater.Dispose()
        SqlCeAdater = Nothing
    End Sub

    Public P_MySqlAdater As New MySql.Data.MySqlClient.MySqlDataAdapter
    Public P_SqlCeAdapter As New System.Data.SqlServerCe.SqlCeDataAdapter
    Public Property DeleteCommand As String
        Get
            If Me.P_MySqlAdater.DeleteCommand Is Nothing Then Return ""
            Return Me.P_MySqlAdater.DeleteCommand.CommandText
        End Get
        Set(value As String)
            If Me.P_MySqlAdater.DeleteCommand Is Nothing Then Me.P_MySqlAdater.DeleteCommand = New MySql.Data.MySqlClient.MySqlCommand()
            Me.P_MySqlAdater.DeleteCommand.CommandText = value
        End Set
    End Property

    Public Property UpdateCommand As String
        Get
            If Me.P_MySqlAdater.UpdateCommand Is Nothing Then Return ""
            Return Me.P_MySqlAdater.UpdateCommand.CommandText
        End Get
        Set(value As String)
            If Me.P_MySqlAdater.UpdateCommand Is Nothing Then Me.P_MySqlAdater.UpdateCommand = New MySql.Data.MySqlClient.MySqlCommand()
            Me.P_MySqlAdater.UpdateCommand.CommandText = value
        End Set
    End Property

    Public Property MySqlAdater As MySql.Data.MySqlClient.MySqlDataAdapter
    Public Property PrimaryKeyColumnName As String
    Public Property Query As String
    Public Property SqlCeAdater As System.Data.SqlServerCe.SqlCeDataAdapter

    ''' <summary>
    ''' table temporaire contenant les colonnes du mySql adapter
    ''' </summary>
    ''' <returns></returns>
    Public Property OriginalColumns As List(Of DataColumn)

    Public Function Clone() As cEvrorenDataTable
        Dim newTable = DirectCast(MyBase.Clone, cEvrorenDataTable)
        ' The adapters and the OriginalColumns list are shared with the source, not duplicated.
        ' Disposing either table disposes adapters the other still holds.
        newTable.P_MySqlAdater = Me.P_MySqlAdater
        newTable.Query = Me.Query
        newTable.MySqlAdater = Me.MySqlAdater
        newTable.SqlCeAdater = Me.SqlCeAdater
        newTable.PrimaryKeyColumnName = Me.PrimaryKeyColumnName
        newTable.OriginalColumns = Me.OriginalColumns
        ' Setting this re-runs the seed search on the new table. Clone has no rows, so it seeds at
        ' 1. Copy has rows, so it seeds from their maximum.
        newTable.AutoincrementColumn = Me.AutoincrementColumn
        Return newTable
    End Function

    Public Function Copy() As cEvrorenDataTable
        Dim newTable = DirectCast(MyBase.Copy, cEvrorenDataTable)
        newTable.P_MySqlAdater = Me.P_MySqlAdater
        newTable.Query = Me.Query
        newTable.MySqlAdater = Me.MySqlAdater
        newTable.SqlCeAdater = Me.SqlCeAdater
        newTable.PrimaryKeyColumnName = Me.PrimaryKeyColumnName
        newTable.OriginalColumns = Me.OriginalColumns
        newTable.AutoincrementColumn = Me.AutoincrementColumn
        Return newTable
    End Function
    ''' <summary>
    ''' créer un datatable edité à partir d'un datatable non edité
    ''' </summary>
    ''' <param name="dataTable"></param>
    Public Sub New(ByVal dataTable As DataTable)
        Me.OriginalColumns = New List(Of DataColumn)
        If dataTable IsNot Nothing Then
            For Each col As DataColumn In dataTable.Columns
                ' Only the name and type are copied. Constraints, defaults and auto-increment
                ' settings of the source columns are not carried over.
                Dim newCol As New DataColumn(col.ColumnName, col.DataType)
                Me.Columns.Add(newCol)
            Next
            For Each row As DataRow In dataTable.Rows
                ' ImportRow keeps each row's state, so changes still pending in the source stay
                ' pending here.
                Me.ImportRow(row)
            Next
        End If
    End Sub
    ''' <summary>
    ''' créer un datatable à partir d'une datagridview
    ''' </summary>
    ''' <param name="dataTable"></param>
    Public Sub New(ByVal dataTable As EvrorenDataGridView)
        Me.OriginalColumns = New List(Of DataColumn)
        If dataTable IsNot Nothing Then
            For Each col As DataGridViewColumn In dataTable.Columns
                ' With no type given the column is a String column, so cell values are stored as
                ' strings.
                Dim newCol As New DataColumn(col.Name)
                Me.Columns.Add(newCol)
            Next
            For Each row As DataGridViewRow In dataTable.Rows
                Dim addedRow = NewRow()
                For I = 0 To dataTable.ColumnCount - 1

                    addedRow(I) = row.Cells(I).Value
                Next
                Me.Rows.Add(addedRow)
            Next
        End If
    End Sub
    Public Sub New()

        Me.OriginalColumns = New List(Of DataColumn)
    End Sub
    Public Function NewRow() As DataRow
        Return MyBase.NewRow
    End Function


    Public Function IsDirty() As Boolean

        Dim bIsInvalid = New Boolean()
        bIsInvalid = False

        'On effectue une copie des données
        Dim WorkingCopy = Me.GetChanges()

        'Selon qu'il y ait ou non des lignes dans cette copie, cela indique que
        'des données ont été modifiées et la return_value est positionnée 
        'en fonction
        If Not IsNothing(WorkingCopy) Then
            ' GetChanges returns Nothing when no row is added, modified or deleted.
            If WorkingCopy.Rows.Count > 0 Then
                bIsInvalid = True
            Else
                bIsInvalid = False
            End If
        End If

        'on retourne le résultat
        IsDirty = bIsInvalid

    End Function
End Class
