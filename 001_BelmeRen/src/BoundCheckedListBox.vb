''' <summary>
''' A CheckedListBox bound to a data source, whose items follow the user's language.
''' </summary>
Public Class BoundCheckedListBox
    Inherits CheckedListBox

    Public Property CheckValues As List(Of String)
    Public Property dataColumnName As String
    Public Property ParentDataSource As Object
    Public Property ParentIDMember As String
    Public Property ParentValueMember As String
    Public Property ChildDataSource As Object
    Public Property ChildDisplayMember As String
    Public Property ChildIDMember As String
    Public Property ChildValueMember As String
    Public Property RelationDataSource As Object

    Private m_Images As ImageList
    Private m_ImageColumn As String

    ''' <summary>Shows the items in the language whose code is given (FR, EN): a DisplayMember ending in a code switches to the column of the other code.</summary>
    Public Sub ChangeLangue(ByVal CodeLangue As String)
        Dim Table As DataTable = GetTable()
        If Table IsNot Nothing AndAlso DisplayMember IsNot Nothing AndAlso DisplayMember.Length > 2 Then
            Dim NewMember As String = DisplayMember.Substring(0, DisplayMember.Length - 2) & CodeLangue
            If NewMember <> DisplayMember AndAlso Table.Columns.Contains(NewMember) AndAlso [Enum].IsDefined(GetType(e_LangueCode), DisplayMember.Substring(DisplayMember.Length - 2)) Then
                Dim Checked As List(Of Integer) = CheckedIndices.Cast(Of Integer).ToList
                DisplayMember = NewMember
                SetCheckedIndex(Checked)
            End If
        End If
        Refresh()
    End Sub

    Private Function GetTable() As DataTable
        If TypeOf MyBase.DataSource Is DataTable Then Return CType(MyBase.DataSource, DataTable)
        If TypeOf MyBase.DataSource Is DataView Then Return CType(MyBase.DataSource, DataView).Table
        Return Nothing
    End Function

    Private Function ItemValue(ByVal Item As Object, ByVal ColumnName As String) As String
        If String.IsNullOrEmpty(ColumnName) Then ColumnName = ValueMember
        If TypeOf Item Is DataRowView Then Return CType(Item, DataRowView)(ColumnName).ToString
        Return GetItemText(Item)
    End Function

    ''' <summary>Values of the column for the ticked items.</summary>
    Public Function getLstChecked(ByVal ColumnName As String) As List(Of String)
        Dim Retour As New List(Of String)
        For Each Item In CheckedItems
            Retour.Add(ItemValue(Item, ColumnName))
        Next
        Return Retour
    End Function

    ''' <summary>Ticks the items whose column value is in the list (the ValueMember when no column is given).</summary>
    Public Sub SetCheckedItems(ByVal LstChecked As List(Of String), ByVal ColumnName As String)
        For i As Integer = 0 To Items.Count - 1
            If LstChecked.Contains(ItemValue(Items(i), ColumnName)) Then SetItemChecked(i, True)
        Next
    End Sub

    Public Sub SetCheckedIndex(ByVal IndexToCheck As List(Of Integer))
        For Each i In IndexToCheck
            If i < Items.Count Then SetItemChecked(i, True)
        Next
    End Sub

    Public Sub CheckAll()
        For i As Integer = 0 To Items.Count - 1
            SetItemChecked(i, True)
        Next
    End Sub

    Public Sub UncheckAll()
        For i As Integer = 0 To Items.Count - 1
            SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>Draws beside each item the image whose key is the item's value in the column.</summary>
    Public Sub ActivateImage(ByVal Images As ImageList, ByVal ColumnName As String)
        m_Images = Images
        m_ImageColumn = ColumnName
        Invalidate()
    End Sub

    Public Sub DeActivateImage()
        m_Images = Nothing
        Invalidate()
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        If m_Images IsNot Nothing AndAlso e.Index >= 0 AndAlso e.Index < Items.Count Then
            Dim Key As String = ItemValue(Items(e.Index), m_ImageColumn)
            If m_Images.Images.ContainsKey(Key) Then
                e.Graphics.DrawImage(m_Images.Images(Key), e.Bounds.Right - e.Bounds.Height, e.Bounds.Top, e.Bounds.Height, e.Bounds.Height)
            End If
        End If
    End Sub
End Class
