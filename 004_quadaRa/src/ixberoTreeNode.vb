Imports System.Windows.Forms


''' <summary>
''' Shared helpers that rearrange nodes in a Windows Forms TreeView: moving a node up, down,
''' left or right, moving it relative to a drop target, deleting it, sorting children, dragging
''' and scrolling. Every move follows one path: clone the node with its whole subtree, insert
''' the clone at the new place, copy the expanded state with SetExpand while the old node is
''' still in the tree, remove the old node, then select and reveal the clone. Each move has a
''' matching Can property for enabling commands. Drag and scroll state lives in shared fields,
''' so one drag and one scroll search run at a time across all trees.
''' </summary>
Public Class ixberoTreeNode

    Enum Position
        Above
        Below
        Within
    End Enum


#Region "Move Tree Node Routines"


#Region "Move Up"
    ''' <summary>
    ''' Root-level nodes can never move, and a node needs a sibling before it to move up.
    ''' </summary>
    Shared ReadOnly Property CanMoveUp(ByVal TreeNode As TreeNode) As Boolean
        Get
            'returns true if TreeItem can be moved up
            If TreeNode Is Nothing Then
                Return False
            End If
            If TreeNode.PrevNode Is Nothing Then
                Return False
            End If

            'if Node is a root node
            If TreeNode.Parent Is Nothing Then
                Return False
            End If

            Return True
        End Get
    End Property
    Shared Sub MoveUp(ByVal TreeNode As TreeNode)
        'moves the TreeItem up the hierarchy
        Dim OldNode As TreeNode
        Dim NewNode As TreeNode

        If CanMoveUp(TreeNode) Then

            OldNode = TreeNode
            ' The clone carries the whole subtree, so children move with the node; the old
            ' node stays in place until its expanded state has been copied.
            NewNode = Clone(TreeNode)

            ' Inserting at Index - 1 puts the clone before the previous sibling; the old node
            ' shifts down one place and is then removed.
            OldNode.Parent.Nodes.Insert(OldNode.Index - 1, NewNode)
            SetExpand(OldNode, NewNode)
            OldNode.Remove()

            ' The node passed in has been removed, so the clone is what ends up selected and
            ' scrolled into view.
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()
        End If

    End Sub
#End Region


#Region "Move Down"
    ''' <summary>
    ''' Root nodes cannot move down, and the last child has no sibling to pass.
    ''' </summary>
    Shared ReadOnly Property CanMoveDown(ByVal TreeNode As TreeNode) As Boolean
        Get
            'returns true if TreeItem can be moved down
            If TreeNode Is Nothing Then
                Return False
            End If

            If TreeNode.NextNode Is Nothing Then
                Return False
            End If

            If Not TreeNode.Parent Is Nothing Then
                Return True
            End If

            Return False
        End Get
    End Property
    Shared Sub MoveDown(ByVal TreeNode As TreeNode)
        'moves the TreeItem down the hierarchy
        Dim OldNode As TreeNode
        Dim NewNode As TreeNode

        If CanMoveDown(TreeNode) Then
            OldNode = TreeNode
            NewNode = Clone(TreeNode)

            ' Index + 2 lands after the next sibling because the old node still sits in front
            ' of it: for a node at index 1, the clone goes to 3, and removing the old node
            ' leaves it at 2.
            OldNode.Parent.Nodes.Insert(OldNode.Index + 2, NewNode)
            SetExpand(OldNode, NewNode)
            OldNode.Remove()

            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()

        End If
    End Sub
#End Region


#Region "MoveLeft"
    ''' <summary>
    ''' A node can move left only when it is at least two levels below the root, since it
    ''' becomes a child of its grandparent.
    ''' </summary>
    Shared ReadOnly Property CanMoveLeft(ByVal TreeNode As TreeNode) As Boolean
        Get
            Dim ParentNode As TreeNode

            If TreeNode Is Nothing Then
                Return False
            End If

            ParentNode = TreeNode.Parent

            If ParentNode Is Nothing Then
                Return False
            End If
            ParentNode = ParentNode.Parent
            If ParentNode Is Nothing Then
                Return False
            End If
            Return True
        End Get
    End Property
    Shared Sub MoveLeft(ByVal TreeNode As TreeNode)
        'makes the TreeItem a sibling of it's parent
        Dim ParentNode As TreeNode
        Dim GrandParentNode As TreeNode
        Dim NewNode As TreeNode
        Dim pos As Integer

        If CanMoveLeft(TreeNode) Then
            ParentNode = TreeNode.Parent
            pos = ParentNode.Index
            GrandParentNode = ParentNode.Parent

            NewNode = Clone(TreeNode)

            ' The clone goes straight after its former parent among the grandparent's
            ' children.
            GrandParentNode.Nodes.Insert(pos + 1, NewNode)
            SetExpand(TreeNode, NewNode)
            TreeNode.Remove()
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()

        End If
    End Sub
#End Region


#Region "MoveRight"
    ''' <summary>
    ''' TreeNode.Clone copies the node together with all its child nodes, but the copy belongs
    ''' to no tree until it is inserted.
    ''' </summary>
    Private Shared Function Clone(ByVal TreeNode As TreeNode) As TreeNode
        Dim NewNode As TreeNode
        NewNode = CType(TreeNode.Clone(), TreeNode)
        Return NewNode
    End Function
    ''' <summary>
    ''' Loops through the parent's children to find the sibling just before this node; the first
    ''' child and root nodes have none and cannot move right.
    ''' </summary>
    Shared ReadOnly Property CanMoveRight(ByVal TreeNode As TreeNode) As Boolean
        Get
            Dim Node As TreeNode
            Dim PreviousNode As TreeNode = Nothing

            If TreeNode Is Nothing Then
                Return False
            End If
            If TreeNode.Parent Is Nothing Then
                Return False
            End If
            For Each Node In TreeNode.Parent.Nodes
                If Node Is TreeNode Then
                    Exit For
                End If
                PreviousNode = Node
            Next

            If PreviousNode Is Nothing Then
                Return False
            End If
            Return True
        End Get
    End Property

    Shared Sub MoveRight(ByVal TreeNode As TreeNode)
        'makes the TreeItem a child of the previous sibling
        Dim Node As TreeNode
        Dim PreviousNode As TreeNode = Nothing
        Dim NewNode As TreeNode

        If CanMoveRight(TreeNode) Then
            ' After the loop exits early, Node is the node being moved and PreviousNode is the
            ' sibling that becomes its new parent.
            For Each Node In TreeNode.Parent.Nodes
                If Node Is TreeNode Then
                    Exit For
                End If
                PreviousNode = Node
            Next
            If PreviousNode Is Nothing Then
                Exit Sub
            End If

            NewNode = Clone(Node)
            ' The clone becomes the last child of the previous sibling.
            PreviousNode.Nodes.Add(NewNode)
            SetExpand(Node, NewNode)
            Node.Remove()
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()


        End If
    End Sub
#End Region


#Region "Move"
    ''' <summary>
    ''' Walks both subtrees in step and copies each old node's expanded or collapsed state to
    ''' its clone, child by child.
    ''' </summary>
    ''' <summary>
    ''' True when Node is Branch itself or lies anywhere below it.
    ''' </summary>
    Shared Function IsInBranch(ByVal Node As TreeNode, ByVal Branch As TreeNode) As Boolean
        Do While Not Node Is Nothing
            If Node Is Branch Then Return True
            Node = Node.Parent
        Loop
        Return False
    End Function
    Shared Sub SetExpand(ByVal OldNode As TreeNode, ByVal NewNode As TreeNode)
        Dim a As Integer

        If OldNode.IsExpanded Then
            NewNode.Expand()
        Else
            NewNode.Collapse()
        End If

        ' Children are matched only when both nodes have the same number of direct children,
        ' which holds for a fresh clone.
        If OldNode.GetNodeCount(False) = NewNode.GetNodeCount(False) Then
            For a = 0 To OldNode.GetNodeCount(False) - 1
                SetExpand(OldNode.Nodes(a), NewNode.Nodes(a))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Moves TreeNode to sit above or below NewPosNode as a sibling, or to be its last child
    ''' when Pos is Within.
    ''' </summary>
    Shared Sub Move(ByVal TreeNode As TreeNode, ByVal NewPosNode As TreeNode, ByVal Pos As Position)
        Dim NewNode As TreeNode

        If NewPosNode Is Nothing Then
            Exit Sub
        End If

        ' Above and Below need a parent for NewPosNode, so a root target is refused and
        ' nothing moves.
        If (Pos = Position.Above Or Pos = Position.Below) AndAlso _
                NewPosNode.Parent Is Nothing Then
            Exit Sub
        End If
        If TreeNode Is Nothing Then
            Exit Sub
        End If

        NewNode = Clone(TreeNode)

        Select Case Pos
            Case Position.Above
                NewPosNode.Parent.Nodes.Insert(NewPosNode.Index, NewNode)
            Case Position.Below
                NewPosNode.Parent.Nodes.Insert(NewPosNode.Index + 1, NewNode)
            Case Position.Within
                NewPosNode.Nodes.Add(NewNode)
        End Select

        SetExpand(TreeNode, NewNode)
        TreeNode.Remove()

        NewNode.TreeView.SelectedNode = NewNode
        NewNode.EnsureVisible()

    End Sub
#End Region


#End Region

#Region "Delete"
    ''' <summary>
    ''' Root nodes cannot be deleted; any node with a parent can.
    ''' </summary>
    Shared ReadOnly Property CanDelete(ByVal TreeNode As TreeNode) As Boolean
        Get
            Dim ParentNode As TreeNode

            If TreeNode Is Nothing Then
                Return False
            End If
            ParentNode = TreeNode.Parent

            If ParentNode Is Nothing Then
                Return False
            End If
            Return True
        End Get
    End Property
    Shared Function Delete(ByVal Msg As String, ByVal TreeNode As TreeNode) As Boolean
        Dim ch As Integer
        Dim tord As Boolean = False
        If CanDelete(TreeNode) Then
            ' The prompt is Msg followed directly by the node text, so any space or colon
            ' between them has to be part of Msg.
            ch = MsgBox(Msg & TreeNode.Text, MsgBoxStyle.OkCancel, "Confirm Delete")
            If ch = MsgBoxResult.Ok Then
                TreeNode.Remove()
                tord = True
            End If
        End If
        ' True only when the user confirmed and the node was removed.
        Return tord
    End Function

#End Region

#Region "Sort Routines"
    Shared ReadOnly Property CanSort(ByVal TreeNode As TreeNode) As Boolean
        Get
            If TreeNode Is Nothing Then
                Return False
            Else

                ' Sorting needs at least two direct children.
                Return TreeNode.GetNodeCount(False) > 1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Builds a sorted copy and puts it in place of the original, passing the copy back through
    ''' TreeNode; only direct children are reordered, and each child keeps its own subtree as it
    ''' was.
    ''' </summary>
    Shared Sub Sort(ByRef TreeNode As TreeNode, ByVal Ascending As Boolean)
        'Sort TreeNode node and all sub-nodes
        Dim Node As TreeNode
        Dim ListNode As TreeNode
        Dim Lowest As TreeNode = Nothing
        Dim Another As Boolean
        Dim Finished As Boolean
        Dim LastVal As String


        If CanSort(TreeNode) Then

            ' ListNode is an empty copy of the parent that collects the children in their new
            ' order.
            ListNode = Clone(TreeNode)
            ListNode.Nodes.Clear()
            'set up list of sources
            'Find lowest source
            Another = True
            ' Each pass scans the remaining children for the one with the smallest upper-case
            ' text, moves a clone of it to ListNode and removes it from the original, until no
            ' child is left.
            While Another
                Node = TreeNode.FirstNode
                Finished = (Node Is Nothing)
                Another = False
                ' Each scan starts from a high character so that ordinary text compares lower.
                LastVal = Chr(255)
                While Not Finished
                    ' Strict less-than means that among equal texts the earliest is taken
                    ' first; for children "b", "A", "c" the passes pick "A", then "b", then
                    ' "c".
                    If UCase(Node.Text) < UCase(LastVal) Then
                        Lowest = Node
                        LastVal = Node.Text
                        Another = True
                    End If
                    Node = Node.NextNode

                    Finished = (Node Is Nothing)
                End While

                If Another Then
                    Dim LowestItem As TreeNode
                    LowestItem = Clone(Lowest)
                    ' Descending order inserts each pick at the front, so the same picks build
                    ' "c", "b", "A".
                    If Ascending Then
                        ListNode.Nodes.Add(LowestItem)
                    Else
                        ListNode.Nodes.Insert(0, LowestItem)
                    End If
                    Lowest.Remove()
                End If
            End While
            'Add ListNode pos and remove TreeNode
            Dim Parent As TreeNode
            Parent = TreeNode.Parent
            ' A root node's sorted copy is appended after the tree's other root nodes rather
            ' than at its old position.
            If Parent Is Nothing Then
                TreeNode.TreeView.Nodes.Add(ListNode)
            Else
                Parent.Nodes.Insert(TreeNode.Index, ListNode)
            End If
            TreeNode.Remove()
            ' ByRef hands the new node back, since the node passed in is no longer in the
            ' tree.
            TreeNode = ListNode
        End If
    End Sub
    Shared Sub SortAscending(ByRef TreeNode As TreeNode)
        Sort(TreeNode, True)
    End Sub
    Shared Sub SortDescending(ByRef TreeNode As TreeNode)
        Sort(TreeNode, False)
    End Sub
#End Region


#Region "DragFunctions"

    ''' <summary>
    ''' The node being dragged, set by DragStart and cleared by DragDrop; one shared field
    ''' serves every tree.
    ''' </summary>
    Shared mDragNode As TreeNode = Nothing
    Shared Function NodeFormat() As DataFormats.Format
        'This is the format used to drag and drop nodes around - 
        ' since we are storing a object, make sure that 
        ' the drop (in format.Name) has anAutoConvert of True
        Return New DataFormats.Format("quadaRaTreeNode", 1)
    End Function
    Shared Sub DragStart(ByVal Data As DataObject, ByVal Node As TreeNode)
        'Store a reference to TreeNoderef and start a node draging
        If Node Is Nothing Then
            Exit Sub
        End If
        mDragNode = Node
        ' DoDragDrop returns only after the drag ends, so a DragDrop call from the target runs
        ' while mDragNode still holds the node.
        Node.TreeView.DoDragDrop(Data, DragDropEffects.Copy Or DragDropEffects.Move)
    End Sub

    Shared Function DragDrop(ByVal Node As TreeNode) As Boolean
        'Do the drag drop to the node specified.
        'Return true if the drop was carried out and the source 
        'node is deleted, false otherwise.

        'the drop may have the same node or one of the paretn
        'nodes of teh drop, if so, return false
        'I have some doubts here, but I can live with it.
        Dim OK As Boolean = False
        ' Dropping a node on itself is refused and clears the stored drag.
        If mDragNode Is Node Then
            mDragNode = Nothing
            'Cannot drop this node
        End If
        ' Dropping a node onto one of its own descendants is refused as well.
        If IsInBranch(Node, mDragNode) Then mDragNode = Nothing
        If mDragNode Is Nothing Then
            Return False
        End If

        ' The stored node is used rather than the data object, and it always becomes the last
        ' child of the target.
        Move(mDragNode, Node, Position.Within)
        mDragNode = Nothing
        Return True

    End Function

#End Region

#Region "Scroll"
    ''' <summary>
    ''' Result holder for FindLastNonVisible: set to the single root before each search and
    ''' updated to each hidden node passed.
    ''' </summary>
    Shared LastScrollNode As TreeNode

    Shared Sub ScrollUp(ByVal TV As TreeView)
        ' Scrolling works only when the tree has exactly one root node.
        If TV.GetNodeCount(False) = 1 Then
            LastScrollNode = TV.Nodes(0)
            Dim Node As TreeNode
            Node = FindLastNonVisible(TV.Nodes(0))
            If Not Node Is Nothing Then
                Node.EnsureVisible()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks expanded nodes in display order and returns the last hidden node before the first
    ''' visible one, the row just above the view; if the first child is already visible, the
    ''' root held in LastScrollNode is returned.
    ''' </summary>
    Private Shared Function FindLastNonVisible(ByVal Node As TreeNode) As TreeNode
        Dim one As TreeNode
        For Each one In Node.Nodes
            If one.IsVisible = False Then
                LastScrollNode = one
            Else
                Return LastScrollNode
            End If
            ' Collapsed branches are skipped since their children are never shown.
            If one.IsExpanded() Then
                Dim SubNode As TreeNode
                SubNode = FindLastNonVisible(one)
                If Not SubNode Is Nothing Then
                    Return SubNode
                End If
            End If
        Next
        ' Nothing means this branch ended without meeting a visible node.
        Return Nothing
    End Function
    ''' <summary>
    ''' Set once the walk in FindScrollDown has passed a visible node; ScrollDown resets it
    ''' before each search.
    ''' </summary>
    Shared VisibleFound As Boolean
    Shared Sub ScrollDown(ByVal TV As TreeView)
        If TV.GetNodeCount(False) = 1 Then
            VisibleFound = False
            Dim Node As TreeNode
            Node = FindScrollDown(TV.Nodes(0))
            If Not Node Is Nothing Then
                Node.EnsureVisible()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks expanded nodes in display order and returns the first hidden node that comes after
    ''' a visible one, the row just below the view, so bringing it into view scrolls the tree
    ''' down.
    ''' </summary>
    Private Shared Function FindScrollDown(ByVal Node As TreeNode) As TreeNode
        Dim one As TreeNode
        For Each one In Node.Nodes
            If one.IsVisible Then
                VisibleFound = True
            Else
                If VisibleFound Then
                    Return one
                End If
            End If
            If one.IsExpanded() Then
                Dim SubNode As TreeNode
                SubNode = FindScrollDown(one)
                If Not SubNode Is Nothing Then
                    Return SubNode
                End If
            End If
        Next
        Return Nothing
    End Function
#End Region
End Class
