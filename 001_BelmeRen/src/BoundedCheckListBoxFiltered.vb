' A user control that pairs a filter text box with a data-bound checked list, and turns the
' checked rows into a SQL WHERE fragment or a readable summary of it. SetDataSource binds a
' DataView and fixes which column each output names, and typing in the filter box narrows that
' view through its RowFilter. FormatedCondition reads the ValueMember of each checked row, and
' FormatedConditionTextual reads its DisplayMember. Both can append the filter text when
' CountTheTextBoxContainAsWhere is on. SetDataSource must run before any typing in the filter box,
' because the TextChanged handler works on the bound view.
Imports System.ComponentModel
Imports MySql.Data.MySqlClient

Public Class BoundedCheckListBoxFiltered
    ''' <summary>
    ''' When True, non-empty filter text is added to the condition outputs as a LIKE test on the
    ''' same column. The default is False.
    ''' </summary>
    Private _CountTheTextBoxContainAsWhere As Boolean = False
    Public Property CountTheTextBoxContainAsWhere() As Boolean
        Get
            Return _CountTheTextBoxContainAsWhere
        End Get
        Set(ByVal value As Boolean)
            _CountTheTextBoxContainAsWhere = value
        End Set
    End Property


#Region "Properties"
    ''' <summary>
    ''' Column named in the SQL IN test. SetDataSource falls back to the value member for it.
    ''' </summary>
    Private _WhereColumnCondition As String
    ''' <summary>
    ''' Pour la condition WHERE, index IN()
    ''' </summary>
    ''' <value>Index</value>
    ''' <returns>Index</returns>
    ''' <remarks></remarks>
    Public Property WhereColumnCondition() As String
        Get
            Return _WhereColumnCondition
        End Get
        Set(ByVal value As String)
            _WhereColumnCondition = value
        End Set
    End Property

    ''' <summary>
    ''' Column named in the readable summary. SetDataSource falls back to the display member for it.
    ''' </summary>
    Private _WhereColumnConditionForTextualFormat As String
    ''' <summary>
    ''' Pour la condition WHERE dans le cas du format textuel
    ''' </summary>
    ''' <value>Index</value>
    ''' <returns>Index</returns>
    ''' <remarks></remarks>
    Public Property WhereColumnConditionForTextualFormat() As String
        Get
            Return _WhereColumnConditionForTextualFormat
        End Get
        Set(ByVal value As String)
            _WhereColumnConditionForTextualFormat = value
        End Set
    End Property
#End Region

#Region "Getter"
    Public ReadOnly Property DisplayMember() As String
        Get
            Return Me.cblList.DisplayMember
        End Get
    End Property


    Public ReadOnly Property ValueMember() As String
        Get
            Return Me.cblList.ValueMember
        End Get
    End Property

    ''' <summary>
    ''' rempli automatiquement les parenthèses englobant les conditions.
    ''' </summary>
    ''' <value></value>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FormatedCondition() As String
        Get
            ' Collects the ValueMember of each checked row as text. Each item is cast to
            ' DataRowView, which matches a list bound to a DataView.
            Dim lstIndexToExclude As New List(Of String)
            For Each drv As DataRowView In cblList.CheckedItems
                lstIndexToExclude.Add(drv(cblList.ValueMember).ToString)
            Next

            ' With nothing checked the result is empty, even when filter text exists. Example:
            ' checked values 3 and 5 on column PKClient give (PKClient In ('3', '5')), with each
            ' value escaped by MySqlHelper.EscapeString.
            If lstIndexToExclude.Any Then
                Dim retour As String = "(" + WhereColumnCondition + " In ('" + String.Join("', '", lstIndexToExclude.Select(Function(i) MySqlHelper.EscapeString(i))) + "')"

                ' The filter text joins the IN test with OR inside the same parentheses. For text
                ' ab this adds OR PKClient LIKE '%ab%' before the closing parenthesis.
                If CountTheTextBoxContainAsWhere AndAlso Not String.IsNullOrEmpty(Me.txtFilter.Text) Then
                    If Not String.IsNullOrEmpty(retour) Then
                        retour = retour + " OR "
                    End If
                    retour = retour + String.Format(" {0} LIKE '%{1}%'", WhereColumnCondition, MySqlHelper.EscapeString(Me.txtFilter.Text))
                End If

                ' The closing parenthesis comes last, so the IN test and the optional LIKE stay
                ' one group inside the caller's WHERE.
                retour = retour + ")"
                Return retour
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Affiche le format de la condition WHERE
    ''' </summary>
    ''' <param name="langue">Langue de la condition</param>
    ''' <value></value>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FormatedConditionTextual(Optional ByVal langue As e_Langue = e_Langue.English) As String
        Get
            Dim inKeyword As String = "In"
            Dim likeKeyword As String = "Like"
            ' The keywords change only for French; any other language keeps the English words.
            Dim listOfItemsChecked As New List(Of String)
            If langue = e_Langue.Français Then
                inKeyword = "Dans"
                likeKeyword = "Comme"
            End If
            For Each drv As DataRowView In cblList.CheckedItems
                listOfItemsChecked.Add(drv(cblList.DisplayMember).ToString)
            Next

            Dim formatText As String = "("

            If listOfItemsChecked.Any Then

                ' {0} is a placeholder for the IN keyword, which String.Format fills once the
                ' whole list is built.
                formatText = formatText + WhereColumnConditionForTextualFormat + " {0} ("
                For Index = 0 To listOfItemsChecked.Count - 1
                    ' Braces in display text are doubled so that the later String.Format keeps
                    ' them as literal braces instead of reading them as placeholders.
                    formatText = formatText + "'" + listOfItemsChecked(Index).Replace("{", "{{").Replace("}", "}}") + "'"
                    If Index <> listOfItemsChecked.Count - 1 Then
                        formatText = formatText + ", "
                    End If
                    ' Adds a line break after the comma that follows index 7, 14, 21 and so on,
                    ' but never after the last item. The first line therefore holds eight items
                    ' and each later line seven.
                    If Index > 0 AndAlso Index Mod ListSplitter = 0 AndAlso Index <> listOfItemsChecked.Count - 1 Then
                        formatText = formatText + Environment.NewLine
                    End If
                Next
                formatText = formatText + ")"
                formatText = String.Format(formatText, inKeyword)
            End If
            If CountTheTextBoxContainAsWhere AndAlso Not String.IsNullOrEmpty(Me.txtFilter.Text) Then
                ' This is appended after String.Format, so the filter text is never parsed for
                ' placeholders. It is added even when nothing is checked.
                formatText = formatText + String.Format(" {0} {1} '{2}'", WhereColumnConditionForTextualFormat, likeKeyword, Me.txtFilter.Text)
            End If
            ' Example: A and B checked on column Name in English, with no counted filter, give
            ' (Name In ('A', 'B')).
            formatText = formatText + ")"

            ' Only an empty selection with no counted filter text leaves a bare pair of
            ' parentheses, and that case is reported as an empty string.
            If formatText = "()" Then
                Return String.Empty
            End If

            Return formatText
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return cblList.CheckedItems.Count
        End Get
    End Property

    ''' <summary>
    ''' Copies the checked indices into a new list, so changing the returned list does not touch the
    ''' control.
    ''' </summary>
    Public ReadOnly Property CheckecdIndexes() As List(Of Integer)
        Get
            Dim retour As New List(Of Integer)
            For Each tmp In cblList.CheckedIndices
                retour.Add(CInt(tmp))
            Next
            Return retour
        End Get
    End Property

    ''' <summary>
    ''' Unlike CheckecdIndexes, this returns the control's own collection, so it reflects checks
    ''' made later.
    ''' </summary>
    Public ReadOnly Property CheckedItems() As CheckedListBox.CheckedItemCollection
        Get
            Return cblList.CheckedItems
        End Get
    End Property

    ''' <summary>
    ''' Donner la valeur filtrée ou mettre comme filtre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RowFilter As String
        Get
            If txtFilter IsNot Nothing Then
                Return txtFilter.Text
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            ' Setting a different text raises TextChanged, which refilters the bound view.
            If txtFilter IsNot Nothing Then
                txtFilter.Text = value
            End If
        End Set
    End Property
#End Region

    Private Sub txtFilter_TextChanged(sender As Object, e As System.EventArgs) Handles txtFilter.TextChanged
        ' Requires the data source to be a DataView. The filter is a substring LIKE on the display
        ' column, applied after the text is passed through MySQLEscape.
        Dim sourceView = CType(cblList.DataSource, DataView)
        sourceView.RowFilter = String.Format("{0} LIKE '%{1}%'", cblList.DisplayMember, txtFilter.Text.MySQLEscape)
    End Sub

    Public Sub FilterBox(ByRef Filter As String)
        Dim sourceView = CType(cblList.DataSource, DataView)
        ' This replaces the view's RowFilter outright, overriding the text-box filter until the
        ' text changes again. The ByRef argument is never written back.
        sourceView.RowFilter = Filter
    End Sub


    Private Sub btnUncheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUncheckAll.Click
        Me.cblList.UncheckAll()
        ' Clears the highlighted selection as well as the checks.
        Me.cblList.ClearSelected()
    End Sub

    Private Sub btnCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAll.Click
        Me.cblList.CheckAll()
    End Sub

    Public Sub SetDataSource(ByVal query As String, ByVal connexion As cConnectDatabase, _
                             ByVal displayMember As String, ByVal valueMember As String, _
                             Optional ByVal whereColumnCondition As String = "", _
                             Optional whereColumnConditionTextualFormat As String = "")
        ' This overload always overwrites both condition columns, falling back to the value and
        ' display members. Values from an earlier call are therefore replaced, and the fallbacks
        ' in the view overload never fire from here.
        If Not String.IsNullOrEmpty(whereColumnCondition) Then
            Me.WhereColumnCondition = whereColumnCondition
        Else
            Me.WhereColumnCondition = valueMember
        End If

        If Not String.IsNullOrEmpty(whereColumnConditionTextualFormat) Then
            Me.WhereColumnConditionForTextualFormat = whereColumnConditionTextualFormat
        Else
            Me.WhereColumnConditionForTextualFormat = displayMember
        End If
        ' The query goes to GetDataTable as given, and the table's default view becomes the bound
        ' DataView.
        SetDataSource(connexion.GetDataTable(query, False).DefaultView, displayMember, valueMember)

    End Sub

    ''' <summary>
    ''' The fallbacks here apply only when nothing is set yet: the IN column uses valueMember and
    ''' the summary column uses displayMember. Values set by an earlier call persist.
    ''' </summary>
    Public Sub SetDataSource(ByVal dataSource As System.Data.DataView, ByVal displayMember As String, ByVal valueMember As String)
        ' FormatedCondition, FormatedConditionTextual and the text filter all read these members
        ' back from the list at run time.
        Me.cblList.DataSource = dataSource
        Me.cblList.DisplayMember = displayMember
        Me.cblList.ValueMember = valueMember


        If String.IsNullOrEmpty(Me.WhereColumnCondition) Then
            Me.WhereColumnCondition = valueMember
        End If

        If String.IsNullOrEmpty(Me.WhereColumnConditionForTextualFormat) Then
            Me.WhereColumnConditionForTextualFormat = displayMember
        End If
    End Sub

    Private Sub BoundedCheckListBoxFiltered_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cblList.Enabled = True
    End Sub

    ''' <summary>
    ''' Checks the values of the list
    ''' </summary>
    ''' <param name="LstChecked">List of values</param>
    ''' <remarks></remarks>
    Public Sub SetCheckedItems(ByVal LstChecked As List(Of String))
        Me.cblList.SetCheckedItems(LstChecked, "")
    End Sub

    ''' <summary>
    ''' Checks items at specified indexes
    ''' </summary>
    ''' <param name="IndexToCheck">List of index to check</param>
    ''' <remarks></remarks>
    Public Sub SetCheckedIndex(ByVal IndexToCheck As List(Of Integer))
        Me.cblList.SetCheckedIndex(IndexToCheck)
    End Sub


    ''' <summary>
    ''' Number of items per summary line after the first. FormatedConditionTextual uses it with Mod
    ''' to place line breaks.
    ''' </summary>
    Private Const ListSplitter As Double = 7


End Class
