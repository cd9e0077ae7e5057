''' <summary>
''' A user control wraps MyTreeView to add drawn check-state images, cascading check propagation and
''' ways to build the tree from underscore paths or from a self-referencing DataTable. The
''' AfterCheck handler pushes a node's check state down to its descendants and keeps its ancestors
''' in step, then selects the node and raises TreeView_Click. In checkbox mode, DrawNode paints the
''' text together with a "Checked", "SomeChecked" or "UnCheck" image from ImageList1. Setting
''' LaodingData to True detaches that handler for bulk loads, and setting it back to False
''' reattaches it. IgnoreCheck links NodeMouseClick with AfterCheck and with expand and collapse, so
''' that one click never toggles a node twice.
''' </summary>
Public Class EvrorenTreeview

    Public Property ScanMyChildrenForTraduction As Boolean
    ''' <summary>
    ''' Internal switch that sits beside the public ChangeChildrenState; both must be True for
    ''' AfterCheck to cascade down. It is cleared while loading and while the handler sets an
    ''' ancestor, so that change does not spread down to the ancestor's other children.
    ''' </summary>
    Private m_ChangeChildrenState As Boolean = True
    Public Property ChangeParentState As Boolean = True
    Public Property ChangeChildrenState As Boolean = True
    ''' <summary>
    ''' True between LaodingData = True and LaodingData = False; it ensures the handler is added
    ''' back only once.
    ''' </summary>
    Public m_LoadingDataMode As Boolean = False
    ''' <summary>
    ''' Set when a check change came from the mouse, or when a mouse button is down during expand or
    ''' collapse; the next NodeMouseClick then skips its own toggle.
    ''' </summary>
    Private IgnoreCheck As Boolean = False
    Public Event TreeView_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    ''' <summary>
    ''' Reused list: every read of CheckedNodes clears and refills it, so a list returned earlier
    ''' changes too.
    ''' </summary>
    Private _checkedNodes As New List(Of TreeNode)
    ''' <summary>
    ''' Result slot shared by GetNodeAccordingToTag and the recursive VerifyTreeNode; once it is
    ''' set, the search stops.
    ''' </summary>
    Private FoundTreeNode As TreeNode = Nothing
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        MyTreeView.CheckBoxes = True
        ' OwnerDrawText raises DrawNode only for the text part; the control still paints the
        ' checkboxes and lines.
        MyTreeView.DrawMode = TreeViewDrawMode.OwnerDrawText
        ScanMyChildrenForTraduction = False
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Property CheckBoxes As Boolean
        Get
            Return MyTreeView.CheckBoxes
        End Get
        Set(ByVal value As Boolean)
            MyTreeView.CheckBoxes = value
        End Set
    End Property
    Public Property LaodingData As Boolean
        Get
            Return m_LoadingDataMode
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_ChangeChildrenState = False
                m_LoadingDataMode = True
                ' AfterCheck is wired with Handles, so it starts attached; while it is removed,
                ' setting Checked neither cascades nor raises TreeView_Click.
                RemoveHandler MyTreeView.AfterCheck, AddressOf TreeView1_NodeMouseClick
            Else
                m_ChangeChildrenState = True
                ' Reattaches only if it was detached, so setting False twice cannot add a second
                ' handler that would cascade twice.
                If m_LoadingDataMode Then
                    m_LoadingDataMode = False
                    AddHandler MyTreeView.AfterCheck, AddressOf TreeView1_NodeMouseClick
                End If
            End If
        End Set
    End Property
    Public WriteOnly Property ChangeHideSelection As Boolean
        Set(ByVal value As Boolean)
            MyTreeView.HideSelection = value
        End Set
    End Property
    Public ReadOnly Property Nodes As TreeNodeCollection
        Get
            Return MyTreeView.Nodes
        End Get
    End Property
    Public Property ImageList As ImageList
        Get
            Return MyTreeView.ImageList
        End Get
        Set(value As ImageList)
            MyTreeView.ImageList = value
        End Set
    End Property
    Private Sub MyTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles MyTreeView.AfterSelect
        ' With checkboxes, TreeView_Click comes from AfterCheck instead, so a selection alone
        ' raises it only in plain mode.
        If Not CheckBoxes Then
            RaiseEvent TreeView_Click(sender, e)
        End If
    End Sub
    Private Sub myTreeView_DrawNode(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles MyTreeView.DrawNode
        If MyTreeView.CheckBoxes Then
            drawnode(e.Node)
            e.DrawDefault = False
        Else
            e.DrawDefault = True
        End If
    End Sub
    Public Property SelectedNode() As TreeNode
        Get
            Return MyTreeView.SelectedNode
        End Get
        Set(value As TreeNode)
            MyTreeView.SelectedNode = value
        End Set
    End Property

    Public ReadOnly Property CheckedNodes() As List(Of TreeNode)
        Get
            ' Walks every root in pre-order, so parents come before their children.
            _checkedNodes.Clear()
            For Each node As TreeNode In MyTreeView.Nodes
                GetCheckedNode(node)
            Next
            Return _checkedNodes
        End Get
    End Property

    Public ReadOnly Property CheckedNodeValue() As List(Of DataRowView)
        Get
            ' Needs every checked node's Tag to be a DataRowView, as SetDataSource stores;
            ' CreateNode stores a String, which this cast rejects.
            Return (From i In CheckedNodes
                    Select CType(i.Tag, DataRowView)).ToList
        End Get
    End Property

    Private Sub drawnode(ByVal node As TreeNode)
        If Not node.IsVisible Then Return
        ' Unchecked nodes that have a checked descendant at any depth get "SomeChecked"; for
        ' example, a parent whose only checked node is a grandchild.
        If node.Checked Then
            drawnode(node, "Checked")
        ElseIf hasCheckedChild(node) Then
            drawnode(node, "SomeChecked")
        Else
            drawnode(node, "UnCheck")
        End If
        ' Ancestors are invalidated so their partial state image is repainted; one pixel short of the
        ' row, as Mono also repaints the row below a rectangle that reaches it, which would invalidate
        ' its ancestors again without end.
        Dim pn As TreeNode = node.Parent
        While pn IsNot Nothing
            MyTreeView.Invalidate(New Rectangle(pn.Bounds.Location, pn.Bounds.Size - New Size(0, 1)))
            pn = pn.Parent
        End While
    End Sub
    ''' <summary>
    ''' Depth-first search that returns at the first checked descendant; a node with no children
    ''' gives False.
    ''' </summary>
    Private Function hasCheckedChild(ByVal nd As TreeNode) As Boolean
        For Each nd0 As TreeNode In nd.Nodes
            If nd0.Checked Then Return True
            If hasCheckedChild(nd0) Then Return True
        Next
        Return False
    End Function
    Private Sub drawnode(ByVal node As TreeNode, ByVal pic As String)
        ' Skips drawing while or after the control is disposed, when no Graphics can be created
        ' for it.
        If Not Disposing And Not IsDisposed Then
            Dim b As New SolidBrush(node.ForeColor)
            ' An unset ForeColor is Color.Empty, and transparent black would not show; both fall
            ' back to black.
            If b.Color.IsEmpty OrElse b.Color = Color.FromArgb(0, 0, 0, 0) Then b.Color = Color.Black
            Dim fo As Font = node.NodeFont
            ' A Nothing NodeFont means the node inherits the tree's font.
            If fo Is Nothing Then fo = node.TreeView.Font
            Dim g As Graphics = node.TreeView.CreateGraphics()
            ' The image is looked up by the state name and placed 14 pixels left of the text
            ' bounds and 2 pixels down.
            g.DrawImage(ImageList1.Images(pic), node.Bounds.Left - 14, node.Bounds.Top + 2)
            If node.IsSelected Then

                g.DrawString(node.Text, fo, b, node.Bounds.Left, node.Bounds.Top)
            Else
                g.DrawString(node.Text, fo, b, node.Bounds.Left, node.Bounds.Top)
            End If
            g.Dispose()
            b.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Splits Name on "_" after turning "--" into a space, then skips the first StartingPoint
    ''' parts. For example, "Menu_File_Open--Recent" with StartingPoint 1 reuses or adds "File" at
    ''' the root and "Open Recent" beneath it. Only the last node gets the check state (0 unchecked,
    ''' anything else checked) and the unmodified Name as Tag. If no parts remain, both are applied
    ''' to a TreeNode that is not in the tree.
    ''' </summary>
    Public Sub CreateNode(ByVal Name As String, ByVal state As Integer, Optional ByVal StartingPoint As Integer = 1)
        Dim val As String = Name
        Name = Name.Replace("--", " ")
        Dim Collection As TreeNodeCollection = MyTreeView.Nodes
        Dim node As New TreeNode
        Dim TabNames() As String = Name.Split(CChar("_"))
        For j As Integer = StartingPoint To TabNames.Count - 1
            If Not Collection.ContainsKey(TabNames(j)) Then
                ' Key and text are both the part, so ContainsKey finds the node on later calls and
                ' shared prefixes are reused.
                Collection.Add(TabNames(j), TabNames(j))
            End If
            node = Collection.Item(TabNames(j))
            Collection = Collection.Item(TabNames(j)).Nodes
        Next
        ' Setting Checked raises AfterCheck, so unless LaodingData is True the change cascades and
        ' raises TreeView_Click.
        If state = 0 Then
            node.Checked = False
        Else
            node.Checked = True
        End If
        node.Tag = val
    End Sub
    ''' <summary>
    ''' Same path building as CreateNode, but Tag receives Value instead of the original name.
    ''' </summary>
    Public Sub CreateNodeWhitValue(ByVal Name As String, ByVal state As Integer, ByVal Value As String, Optional ByVal StartingPoint As Integer = 1)
        Name = Name.Replace("--", " ")
        Dim Collection As TreeNodeCollection = MyTreeView.Nodes
        Dim node As New TreeNode
        Dim TabNames() As String = Name.Split(CChar("_"))
        For j As Integer = StartingPoint To TabNames.Count - 1
            If Not Collection.ContainsKey(TabNames(j)) Then
                Collection.Add(TabNames(j), TabNames(j))
            End If
            node = Collection.Item(TabNames(j))
            Collection = Collection.Item(TabNames(j)).Nodes
        Next
        If state = 0 Then
            node.Checked = False
        Else
            node.Checked = True
        End If
        node.Tag = Value
    End Sub
    ''' <summary>
    ''' True only if every descendant at every depth is checked; a node with no children gives True.
    ''' </summary>
    Private Function CheckIfMyChildrenAllChecked(ByVal Parent As TreeNode) As Boolean
        For Each Node As TreeNode In Parent.Nodes
            If Not Node.Checked Then
                Return False
            Else
                If Not CheckIfMyChildrenAllChecked(Node) Then Return False
            End If
        Next
        Return True
    End Function
    Public Sub ExpandAll()
        MyTreeView.ExpandAll()
        If MyTreeView.Nodes.Count > 0 Then
            ' After expanding, scrolls back so the first root is in view.
            MyTreeView.Nodes(0).EnsureVisible()
        End If
    End Sub
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles MyTreeView.AfterCheck
        If e.Node.Nodes.Count > 0 And m_ChangeChildrenState And ChangeChildrenState Then
            e.Node.TreeView.BeginUpdate()
            ' Each child set here raises AfterCheck and enters this handler again;
            ' CheckAllMyChildren skips nodes already in the target state, so those nested passes
            ' do no extra work.
            CheckAllMyChildren(e.Node, e.Node.Checked)
            e.Node.TreeView.EndUpdate()
        End If
        If Not IsNothing(e.Node.Parent) And Not e.Node.Checked Then
            ' The ancestor unchecks raise AfterCheck themselves; with the switch off, they do not
            ' spread down and uncheck this node's siblings.
            m_ChangeChildrenState = False
            UnCheckMyParents(e.Node.Parent)
            m_ChangeChildrenState = True
        ElseIf Not IsNothing(e.Node.Parent) And e.Node.Checked Then
            ' Checking the last unchecked descendant checks the parent, whose own AfterCheck may
            ' then check the grandparent, so completion climbs level by level; ChangeParentState
            ' is not consulted here.
            If CheckIfMyChildrenAllChecked(e.Node.Parent) And Not e.Node.Parent.Checked Then
                m_ChangeChildrenState = False
                e.Node.Parent.Checked = True
                m_ChangeChildrenState = True
            End If
        End If
        ' A mouse check change means the native checkbox has already toggled, so the
        ' NodeMouseClick that follows must not toggle it back.
        If e.Action = TreeViewAction.ByMouse Then IgnoreCheck = True
        If MyTreeView.SelectedNode Is Nothing OrElse MyTreeView.SelectedNode.Index <> e.Node.Index Then
            MyTreeView.SelectedNode = e.Node
        End If
        MyTreeView.SelectedNode = e.Node
        ' Raised for every AfterCheck that reaches this handler, including the nested ones caused
        ' by cascades.
        RaiseEvent TreeView_Click(sender, e)
    End Sub
    Private Sub CheckAllMyChildren(ByVal Node As TreeNode, ByVal Checked As Boolean)
        For Each myNode As TreeNode In Node.Nodes
            ' A node already in the target state is skipped together with its subtree.
            If myNode.Checked <> Checked Then
                myNode.Checked = Checked
                If myNode.Nodes.Count > 0 Then
                    CheckAllMyChildren(myNode, Checked)
                End If
            End If
        Next
    End Sub
    Private Sub UnCheckMyParents(ByVal Node As TreeNode)
        ' Climbing stops at the first ancestor that is already unchecked, or at once if
        ' ChangeParentState is False.
        If ChangeParentState AndAlso Node.Checked Then
            Node.Checked = False
            If Not IsNothing(Node.Parent) Then
                UnCheckMyParents(Node.Parent)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Roots are the rows matching rootCondition, a RowFilter expression. A row's children are the
    ''' rows whose columnInChildRowForChildFilter equals its columnInParentRowForChildFilter; for
    ''' example, Id 5 gives the filter "ParentId = 5". The value is inserted without quotes, as
    ''' suits numeric keys. Parent links must not form a cycle, because recursion ends only when a
    ''' filter matches nothing. Existing nodes are kept, and each level filters a fresh copy of the
    ''' table, so Tags point to rows of copies, not of dataSource.
    ''' </summary>
    Public Sub SetDataSource(ByVal dataSource As DataTable, ByVal primaryKey As String, ByVal displayMember As String, ByVal rootCondition As String, ByVal columnInChildRowForChildFilter As String, ByVal columnInParentRowForChildFilter As String)
        Dim filterRowDataStr As New Text.StringBuilder

        Dim filterChild As String
        Dim currentNode As TreeNode

        Dim dtRoot As DataTable = dataSource.Copy
        dtRoot.DefaultView.RowFilter = rootCondition
        For Each currentRowView As DataRowView In dtRoot.DefaultView
            currentNode = Me.Nodes.Add(currentRowView(primaryKey).ToString, currentRowView(displayMember).ToString.Replace("&", "&&").Trim, String.Empty, String.Empty)
            ' Add the tag
            currentNode.Tag = currentRowView

            ' Reassigning dtRoot does not disturb the loop, whose enumerator came from the first
            ' copy's view.
            dtRoot = dataSource.Copy

            filterChild = columnInChildRowForChildFilter & " = " & currentRowView(columnInParentRowForChildFilter).ToString

            dtRoot.DefaultView.RowFilter = filterChild

            AddRowToTreeView(currentRowView(primaryKey).ToString, currentNode, primaryKey, displayMember, columnInChildRowForChildFilter, columnInParentRowForChildFilter, dtRoot.DefaultView, dataSource)
        Next
    End Sub

    ''' <summary>
    ''' Adds one level per call, then recurses into each new node with a fresh filtered copy of
    ''' masterDataSource.
    ''' </summary>
    Private Sub AddRowToTreeView(ByVal parentID As String, ByRef node As TreeNode, ByVal valueMember As String, ByVal displayMember As String, ByVal columnInChildRowForChildFilter As String, ByVal columnInParentRowForChildFilter As String, ByVal currentDataSource As DataView, ByVal masterDataSource As DataTable)
        Dim filterChild As String
        Dim currentNode As TreeNode
        Dim dtCurrent As DataTable
        For Each currentRowView As DataRowView In currentDataSource
            currentNode = node.Nodes.Add(currentRowView(valueMember).ToString, currentRowView(displayMember).ToString.Replace("&", "&&").Trim, String.Empty, String.Empty)
            ' Add the tag
            currentNode.Tag = currentRowView

            dtCurrent = masterDataSource.Copy
            filterChild = columnInChildRowForChildFilter & " = " & currentRowView(columnInParentRowForChildFilter).ToString

            dtCurrent.DefaultView.RowFilter = filterChild

            AddRowToTreeView(currentRowView(valueMember).ToString, currentNode, valueMember, displayMember, columnInChildRowForChildFilter, columnInParentRowForChildFilter, dtCurrent.DefaultView, masterDataSource)
        Next
    End Sub

    Public Function GetNodeAssociatedDataRow(ByVal node As TreeNode) As DataRowView
        ' Throws if Tag is not a DataRowView.
        Return CType(node.Tag, DataRowView)
    End Function

    ''' <summary>
    ''' Searches depth-first, returning the first node whose Tag column text equals tagValue, or
    ''' Nothing. Tags may be a DataRow or a DataRowView; any other Tag fails the cast.
    ''' </summary>
    Public Function GetNodeAccordingToTag(ByVal tagValue As String, ByVal columnName As String) As TreeNode
        FoundTreeNode = Nothing
        For Each treeNodeItem As TreeNode In MyTreeView.Nodes
            VerifyTreeNode(treeNodeItem, tagValue, columnName)
            If FoundTreeNode IsNot Nothing Then Exit For
        Next
        Return FoundTreeNode
    End Function
    Private Sub VerifyTreeNode(ByVal item As TreeNode, ByVal tagValue As String, ByVal columnName As String)
        ' Verify if we can treat this item
        If (TypeOf item.Tag Is DataRow) Then
            If CType(item.Tag, DataRow)(columnName).ToString = tagValue Then
                FoundTreeNode = item
            End If
        Else
            If CType(item.Tag, DataRowView)(columnName).ToString = tagValue Then
                FoundTreeNode = item
            End If
        End If
        ' Evoluate child nodes
        If FoundTreeNode Is Nothing Then
            For Each treeNodeItem As TreeNode In item.Nodes
                VerifyTreeNode(treeNodeItem, tagValue, columnName)
                If FoundTreeNode IsNot Nothing Then Exit For
            Next
        End If
    End Sub
    ''' <summary>
    ''' Pre-order walk that appends to the shared _checkedNodes list.
    ''' </summary>
    Private Sub GetCheckedNode(ByVal node As TreeNode)
        If node.Checked Then
            _checkedNodes.Add(node)
        End If
        For Each x As TreeNode In node.Nodes
            GetCheckedNode(x)
        Next
    End Sub
    ''' <summary>
    ''' Each assignment raises AfterCheck unless loading, so cascades and TreeView_Click fire once
    ''' for each node changed.
    ''' </summary>
    Public Sub SetCheckedOfAllCheckBox(ByVal [checked] As Boolean)
        SetCheckedOfAllCheckBox(Nodes.Cast(Of TreeNode).ToList, [checked])
    End Sub
    Private Sub SetCheckedOfAllCheckBox(ByVal list As List(Of TreeNode), ByVal [checked] As Boolean)
        For Each x As TreeNode In list
            x.Checked = [checked]
            SetCheckedOfAllCheckBox(x.Nodes.Cast(Of TreeNode).ToList, [checked])
        Next
    End Sub

    Private Sub MyTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles MyTreeView.NodeMouseClick
        ' A click anywhere on the node, text included, toggles its check unless IgnoreCheck was
        ' set; clearing the flag after every click means it suppresses only one toggle.
        If CheckBoxes AndAlso Not IgnoreCheck Then
            e.Node.Checked = Not e.Node.Checked
            MyTreeView.SelectedNode = e.Node
        End If
        IgnoreCheck = False
    End Sub

    Private Sub MyTreeView_BeforeCollapse(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles MyTreeView.BeforeCollapse
        ' Clicking the expand glyph also raises NodeMouseClick; a button being held marks the
        ' expand or collapse as mouse-made, so that click must not toggle the check.
        If Control.MouseButtons <> MouseButtons.None Then IgnoreCheck = True
    End Sub

    Private Sub MyTreeView_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles MyTreeView.BeforeExpand
        If Control.MouseButtons <> MouseButtons.None Then IgnoreCheck = True
    End Sub
End Class
