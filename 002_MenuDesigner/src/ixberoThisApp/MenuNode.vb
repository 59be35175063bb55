Imports quadaRa
Imports quadaRa.HTML
Imports Microsoft.VisualBasic.ControlChars
Imports quadaRa.Functions
Namespace ixberoThisApp

''' <summary>
''' Holds one menu entry, the root, a folder or a page, as a tree-view node. Its title, link,
''' symbols, target, hover text and style flags live in value objects that the panel editors edit in
''' place. Setters store a value and then refresh the node's text, image or font from its MenuTree's
''' view mode and style, and that refresh does nothing until the node is in a tree. Moves and sorts
''' clone the branch, insert the clone, remove the original and call SetNodes on the clone. Print
''' methods write the node out, and Read loads the fields in PrintMenu's order.
''' </summary>
Public Class MenuNode
    Inherits System.Windows.Forms.TreeNode

    ''' <summary>
    ''' Shared counter that hands out node IDs. Every construction takes the next value, clones
    ''' included, so a clone's Key differs from its source's.
    ''' </summary>
    Private Shared gID As Long = 1
    ''' <summary>
    ''' This node's ID from gID; Key builds the script identifier from it.
    ''' </summary>
    Private m_ID As Long
    ''' <summary>
    ''' Each field is a value object rather than a plain value, so CreatePropertiesMenu can give the
    ''' same object to its editor; the public properties read and write its Value.
    ''' </summary>
    Private mTitle As New dtString("")
    Private mType As MenuNodeType
    Private mURL As New dtURL("")
    Private mOpenSymbol As New dtSymbolFile("")
    Private mClosedSymbol As New dtSymbolFile("")
    Private mTarget As New dtString("")
    Private mMouseover As New dtString("")
    Private mXref As New dtString("")
    Private mBold As New dtBoolean(False)
    Private mItalic As New dtBoolean(False)
    Private mExcluded As New dtBoolean(False)
    Private mNewFlag As New dtBoolean(False)
    ''' <summary>
    ''' Black is the default, and PrintJavascript adds no colour for it because its OLE value is 0.
    ''' </summary>
    Private mColour As New dtColour(System.Drawing.Color.Black)

    Private Shared mCurrentNode As MenuNode

    ''' <summary>
    ''' SetSymbols looks up every symbol path in this list, so it must be assigned through ImageList
    ''' before any node in a tree refreshes its symbols.
    ''' </summary>
    Private Shared s_Imagelist As quadaRa.UserImageList
    ''' <summary>
    ''' Set by the Url setter when a new value differs; read and cleared by anyURLChanged.
    ''' </summary>
    Private Shared mAnyURLchanged As Boolean = False
    ''' <summary>
    ''' Choice list for the Target editor, shared by every node's panel.
    ''' </summary>
    Private Shared mValidTargets As New dtResourceFile("validtargets.txt", True, False)

    ''' <summary>
    ''' Gives the base node the text Untitled, matching the default title that NewItem stores.
    ''' </summary>
    Public Sub New(ByVal Type As MenuNodeType)
        MyBase.New("Untitled")
        NewItem(Type, "Untitled")
    End Sub

    ''' <summary>
    ''' Unlike the one-argument form, this leaves the TreeNode text unset; the text appears once
    ''' Title or SetTitles runs.
    ''' </summary>
    Public Sub New(ByVal Type As MenuNodeType, ByVal title As String)
        NewItem(Type, title)
    End Sub

    ''' <summary>
    ''' Stores the title and type and takes the next ID. A root starts with the home image from the
    ''' application's images folder as its open symbol. Other types start with no symbol, so
    ''' SetSymbols falls back to the style defaults.
    ''' </summary>
    Public Sub NewItem(ByVal Type As MenuNodeType, ByVal title As String)
        Me.mTitle.Value = title
        Me.mType = Type
        If Me.mType = MenuNodeType.Root Then
            Me.mOpenSymbol.Value = AppPath() & "\images\page-def-home.gif"
        End If
        Me.m_ID = MenuNode.gID
        gID += 1
    End Sub

    ReadOnly Property isPage() As Boolean
        Get
            Return mType = MenuNodeType.Page
        End Get
    End Property

    ''' <summary>
    ''' Write-only, because nodes only read the list internally; assign it before nodes are shown.
    ''' </summary>
    Shared WriteOnly Property ImageList() As quadaRa.UserImageList
        Set(ByVal value As quadaRa.UserImageList)
            s_Imagelist = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the node's open symbol object, and the closed one only for folders; roots and pages
    ''' get Nothing because they show a single symbol.
    ''' </summary>
    Sub SymbolFiles(ByRef Open As dtSymbolFile, ByRef Closed As dtSymbolFile)
        Open = Me.mOpenSymbol
        If mType = MenuNodeType.Folder Then
            Closed = Me.mClosedSymbol
        Else
            Closed = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds a fresh node of the same type and copies every field through the property setters.
    ''' The clone is not yet in a tree, so the setters' refreshes exit early and the caller must
    ''' call SetNodes after inserting it. The clone gets a new ID. With All set, the whole branch
    ''' below is copied too, through CopyBranches.
    ''' </summary>
    Function Clone(ByVal All As Boolean) As MenuNode
        Dim Node As MenuNode = New MenuNode(Me.mType)
        Node.Title = Me.mTitle.Value
        Node.Url = Me.mURL.Value
        Node.OpenSymbol = Me.mOpenSymbol.Value
        Node.ClosedSymbol = Me.mClosedSymbol.Value
        Node.Target = Me.mTarget.Value
        Node.MouseOverText = Me.mMouseover.Value
        Node.Bold = Me.mBold.Value
        Node.Italic = Me.mItalic.Value
        Node.Colour = Me.mColour.Value
        Node.ExcludedFromMenu = Me.mExcluded.Value
        Node.NewFlag = Me.mNewFlag.Value
        Node.xRef = Me.mXref.Value
        If All Then
            Node.CopyBranches(Me)
        End If
        Return Node
    End Function

    ReadOnly Property NodeType() As MenuNodeType
        Get
            Return Me.mType
        End Get
    End Property

    Property Title() As String
        Get
            Return mTitle.Value
        End Get
        Set(ByVal Value As String)
            ' Text is written directly first, then SetTitles may replace it when the tree shows
            ' another view, such as URL.
            Me.mTitle.Value = Value
            Me.Text = Value
            SetTitles(False)
        End Set
    End Property

    Property Url() As String
        Get
            Return Me.mURL.Value
        End Get
        Set(ByVal Value As String)
            ' Only a real change raises the shared flag, so assigning the same link again does not
            ' count.
            If Value <> Me.mURL.Value Then
                mAnyURLchanged = True
            End If
            Me.mURL.Value = Value
            SetTitles(False)
            SetSymbols(False) ' Just in case the property has been set to Status
        End Set
    End Property
    ''' <summary>
    ''' Read-once: returns whether any node's link changed since the last read and clears the flag,
    ''' so a second call straight after returns False.
    ''' </summary>
    Overloads Shared ReadOnly Property anyURLChanged() As Boolean
        Get
            Dim Changed As Boolean = mAnyURLchanged
            mAnyURLchanged = False
            Return Changed
        End Get
    End Property

    Public ReadOnly Property URLobject() As dtURL
        Get
            Return Me.mURL
        End Get
    End Property

    ''' <summary>
    ''' Open symbol's file name without its folder. For C:\app\images\home.gif the last backslash is
    ''' at 14, so Mid starts at 15 and returns home.gif. With no backslash InStrRev gives 0, Mid
    ''' starts at 1 and the whole value comes back. An empty symbol yields an empty name.
    ''' </summary>
    ReadOnly Property OpenName() As String
        Get
            Dim i As Integer = InStrRev(Me.mOpenSymbol.Value, "\", -1, CompareMethod.Text) + 1
            Return Mid(Me.mOpenSymbol.Value, i)
        End Get
    End Property
    Property OpenSymbol() As String
        Get
            Return Me.mOpenSymbol.Value
        End Get
        Set(ByVal Value As String)
            ' The Root, Page and Folder images all depend on this value, so the symbols are
            ' refreshed.
            Me.mOpenSymbol.Value = Value
            SetSymbols(False)
        End Set
    End Property

    ''' <summary>
    ''' Same as OpenName for the closed symbol; it is empty when no closed symbol is set, and
    ''' SymbolImgLink relies on that to skip the tag.
    ''' </summary>
    ReadOnly Property ClosedName() As String
        Get
            Dim i As Integer = InStrRev(Me.mClosedSymbol.Value, "\", -1, CompareMethod.Text) + 1
            Return Mid(Me.mClosedSymbol.Value, i)
        End Get
    End Property
    Property ClosedSymbol() As String
        Get
            Return Me.mClosedSymbol.Value
        End Get
        Set(ByVal Value As String)
            Me.mClosedSymbol.Value = Value
            SetSymbols(False)
        End Set
    End Property

    Property Target() As String
        Get
            Return Me.mTarget.Value
        End Get
        Set(ByVal Value As String)
            ' Refreshes the text because the Target view shows this value.
            Me.mTarget.Value = Value
            SetTitles(False)
        End Set
    End Property

    Property MouseOverText() As String
        Get
            Return Me.mMouseover.Value
        End Get
        Set(ByVal Value As String)
            Me.mMouseover.Value = Value
            SetTitles(False)
        End Set
    End Property

    ''' <summary>
    ''' PrintMenu writes and Read loads this value, but unlike the other setters it triggers no
    ''' display refresh.
    ''' </summary>
    Property xRef() As String
        Get
            Return Me.mXref.Value
        End Get
        Set(ByVal Value As String)
            Me.mXref.Value = Value
        End Set
    End Property

    Property Bold() As Boolean
        Get
            Return Me.mBold.Value
        End Get
        Set(ByVal Value As Boolean)
            ' Bold is applied as a font, so the fonts are refreshed.
            Me.mBold.Value = Value
            SetFonts(False)
        End Set
    End Property
    ''' <summary>
    ''' Decides whether the exported title gets bold tags. The node's own flag wins. Otherwise
    ''' MenuStyle.Bold fills two flags: the first makes every node bold, and the second applies only
    ''' to folders and the root. A page without its own flag is never made bold by the second flag.
    ''' The node must be in a MenuTree.
    ''' </summary>
    ReadOnly Property WillBeBold() As Boolean
        Get
            If Me.mBold.Value Then Return True
            ' World Bold may include All Folders, Pages or both
            Dim WorldAll, WorldPages As Boolean
            Dim CurrentTree As MenuTree = Me.TreeView
            CurrentTree.MenuStyle.Bold(WorldAll, WorldPages)
            If WorldAll Then
                Return True
            ElseIf Me.NodeType <> MenuNodeType.Page Then 'so it is a folder or root
                Return WorldPages
            Else
                Return False 'Catches Page cases
            End If
        End Get
    End Property

    Property Italic() As Boolean
        Get
            Return Me.mItalic.Value
        End Get
        Set(ByVal Value As Boolean)
            Me.mItalic.Value = Value
            SetFonts(False)
        End Set
    End Property
    ''' <summary>
    ''' Same rule as WillBeBold, using MenuStyle.Italic.
    ''' </summary>
    ReadOnly Property WillBeItalic() As Boolean
        Get
            If Me.mItalic.Value Then Return True
            ' World Italic may include All Folders, Pages or both
            Dim WorldAll, WorldPages As Boolean
            Dim CurrentTree As MenuTree = Me.TreeView
            CurrentTree.MenuStyle.Italic(WorldAll, WorldPages)
            If WorldAll Then
                Return True
            ElseIf Me.NodeType <> MenuNodeType.Page Then 'so it is a folder or root
                Return WorldPages
            Else
                Return False 'Catches Page cases
            End If
        End Get
    End Property
    ''' <summary>
    ''' Refreshes fonts, symbols and text for this node and recursively for every descendant. Move
    ''' and sort call it on the inserted clone because the clone's own setters ran while it was
    ''' outside the tree.
    ''' </summary>
    Sub SetNodes()
        SetFonts(False)
        SetSymbols(False)
        SetTitles(False)
        Dim N As MenuNode
        For Each N In Me.Nodes
            N.SetNodes()
        Next N
    End Sub
    ''' <summary>
    ''' Lets the tree's MenuStyle apply this node's font, but only when the node is in a tree that
    ''' has both properties and a style; otherwise it returns silently. With All set, the same is
    ''' done for every descendant.
    ''' </summary>
    Sub SetFonts(ByVal All As Boolean)
        Dim menu As MenuTree = Me.TreeView
        If menu Is Nothing Then Exit Sub
        Dim Prop As MenuProperties = menu.MenuProperties
        If Prop Is Nothing Then Exit Sub
        Dim prof As MenuStyle = menu.MenuStyle
        If prof Is Nothing Then Exit Sub
        prof.SetFont(Me)
        If All Then
            Dim N As MenuNode
            For Each N In Me.Nodes
                N.SetFonts(True)
            Next N
        End If
    End Sub


    ''' <summary>
    ''' Chooses what the node shows from the tree's view mode, falling back to the title when the
    ''' node is not in a tree. A mode not listed leaves Text unchanged.
    ''' </summary>
    Sub SetTitles(ByVal All As Boolean)
        Dim menu As MenuTree
        Dim ViewText As MenuTree.ViewText = MenuTree.ViewText.Title
        menu = Me.TreeView
        If Not menu Is Nothing Then
            ViewText = menu.MenuViewText
        End If

        Select Case ViewText
            Case MenuTree.ViewText.Title
                Me.Text = Me.mTitle.Value
            Case MenuTree.ViewText.URL
                Me.Text = "URL=" & Me.mURL.Value
            Case MenuTree.ViewText.Target
                Me.Text = "Target=" & Me.mTarget.Value
            Case MenuTree.ViewText.MouseOver
                Me.Text = "MouseOver=" & Me.mMouseover.Value
            Case MenuTree.ViewText.OpenSymbol
                Me.Text = "Open Symbol=" & Me.mOpenSymbol.Value
            ' In the closed-symbol view, roots and pages show their open symbol because they have
            ' only one.
            Case MenuTree.ViewText.ClosedSymbol
                If NodeType = MenuNodeType.Folder Then
                    Me.Text = "Closed Symbol=" & Me.mClosedSymbol.Value
                Else
                    Me.Text = "Closed Symbol=" & Me.mOpenSymbol.Value
                End If

        End Select
        If All Then
            Dim N As MenuNode
            For Each N In Me.Nodes
                N.SetTitles(True)
            Next N
        End If

    End Sub
    ''' <summary>
    ''' Picks two image paths: FileName for the selected image and Symbol for the normal image, both
    ''' looked up by path in the shared image list. Normal view uses the node's own symbols or the
    ''' style defaults. URL status view colours the node by link state. New flag view shows whether
    ''' the flag is set.
    ''' </summary>
    Sub SetSymbols(ByVal All As Boolean)

        Dim Symbol, SymOpen, SymClosed, SymPage As String
        Dim menu As MenuTree = Me.TreeView
        If menu Is Nothing Then Exit Sub
        ' Style defaults come back by reference in page, closed, open order, and the variable
        ' names here follow that order.
        menu.MenuStyle.Symbols(SymPage, SymClosed, SymOpen)
        Dim FileName As String

        Select Case menu.MenuViewSymbol
            Case MenuTree.ViewSymbol.Normal ' Original Symbols
                Select Case NodeType
                    ' A root uses one path, its open symbol or the style's closed default, for
                    ' both images.
                    Case MenuNodeType.Root
                        If Me.OpenSymbol = "" Then
                            FileName = SymClosed
                        Else
                            FileName = Me.OpenSymbol
                        End If
                        Symbol = FileName

                    Case MenuNodeType.Page
                        If Me.OpenSymbol = "" Then
                            FileName = SymPage
                        Else
                            FileName = Me.OpenSymbol
                        End If
                        Symbol = FileName

                    ' A folder takes its selected image from the open symbol and its normal image
                    ' from the closed symbol, each falling back to a style default when blank.
                    Case MenuNodeType.Folder
                        If Me.OpenSymbol = "" Then
                            FileName = SymClosed
                        Else
                            FileName = Me.OpenSymbol
                        End If
                        If Me.ClosedSymbol = "" Then
                            Symbol = SymOpen
                        Else
                            Symbol = Me.ClosedSymbol
                        End If
                End Select
            Case MenuTree.ViewSymbol.URLStatus
                'Our URL specific symbols
                'Check for External

                FileName = "zgreen.gif" 'It exists
                ' Later tests override earlier ones, so precedence runs: empty link, outside base,
                ' unsafe, missing, external, then existing. An external link that does not exist
                ' ends up red. A node with no link shows the green-red image whatever the other
                ' tests say.
                If Me.URLobject.External Then 'First check for external and ignore broken links
                    FileName = "zblue.gif"
                End If
                If Not Me.URLobject.Exists Then
                    FileName = "zred.gif" 'Missing or not (yet) accessed
                End If
                If Me.URLobject.isUnsafe Then
                    FileName = "zamber.gif" 'Not Missing but does not work
                End If
                If Me.URLobject.isOutsideBase Then
                    FileName = "zamber.gif" 'Not Missing but does not work
                End If
                If Me.Url = "" Then FileName = "zgreenred.gif"
                FileName = AppPath() & "\images\" & FileName
                Symbol = FileName

            Case MenuTree.ViewSymbol.NewFlag
                'Our New Flag
                FileName = "z_new_small_grey.gif"
                ' FileName and Symbol are the same path in this view, so the selected and normal
                ' images match.
                If Me.NewFlag Then FileName = "z_new_small.gif"
                FileName = AppPath() & "\images\" & FileName
                Symbol = FileName
        End Select

        ' IndexOf returns -1 for a path not in the list. A missing normal image falls back to the
        ' red image, and a missing selected image copies the normal index.
        Me.SelectedImageIndex = s_Imagelist.IndexOf(FileName)
        Me.ImageIndex = s_Imagelist.IndexOf(Symbol)
        If Me.ImageIndex = -1 Then
            Me.ImageIndex = s_Imagelist.IndexOf(AppPath() & "\images\zred.gif")
        End If
        If Me.SelectedImageIndex = -1 Then
            Me.SelectedImageIndex = Me.ImageIndex 'Leave both these lines, invalid images are checked for at Save time
        End If

        If All Then
            Dim N As MenuNode
            For Each N In Me.Nodes
                N.SetSymbols(True)
            Next N
        End If

    End Sub
    ''' <summary>
    ''' Resolves the node's symbol paths against the style defaults and returns them by reference.
    ''' Folders fill Open and Closed; every other type fills only Page, leaving the unused outputs
    ''' as the caller passed them. Nothing is set when the node is not in a tree.
    ''' </summary>
    Private Sub GetSymbols(ByRef Open As String, ByRef Closed As String, ByRef Page As String)
        'This function should not be called unless it's Parent Menutree has been set

        Dim SymClosed As String = ""
        Dim SymOpen As String = ""
        Dim SymPage As String = ""
        Dim menu As MenuTree = Me.TreeView
        If menu Is Nothing Then Exit Sub
        menu.MenuStyle.Symbols(SymPage, SymClosed, SymOpen)
        If Me.NodeType = MenuNodeType.Folder Then
            If Me.OpenSymbol = "" Then
                Open = SymClosed
            Else
                Open = Me.OpenSymbol
            End If

            If Me.ClosedSymbol = "" Then
                Closed = SymOpen
            Else
                Closed = Me.ClosedSymbol
            End If
        Else
            If Me.OpenSymbol = "" Then
                Page = SymPage
            Else
                Page = Me.OpenSymbol
            End If
        End If

    End Sub

    Property ExcludedFromMenu() As Boolean
        Get
            Return Me.mExcluded.Value
        End Get
        Set(ByVal Value As Boolean)
            ' Exclusion is shown through the font, so the fonts are refreshed.
            Me.mExcluded.Value = Value
            SetFonts(False)
        End Set
    End Property
    Sub ToggleExcluded()

        ' Goes through the property so the font is refreshed as well.
        Me.ExcludedFromMenu = Not Me.mExcluded.Value

    End Sub

    Property NewFlag() As Boolean
        Get
            Return Me.mNewFlag.Value
        End Get
        Set(ByVal Value As Boolean)
            Me.mNewFlag.Value = Value
            ' Refreshes symbols because the New flag view draws this value.
            SetSymbols(False)
        End Set
    End Property

    Property Colour() As System.Drawing.Color
        Get
            Return Me.mColour.Value
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.mColour.Value = Value
            SetFonts(False)
        End Set
    End Property

    ''' <summary>
    ''' Only the root can never be deleted.
    ''' </summary>
    ReadOnly Property CanDelete() As Boolean
        Get
            If Me.mType = MenuNodeType.Root Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' A page asks for confirmation only when the ConfirmDelete option is on. A folder also asks
    ''' whenever it has direct children, whatever the option says. A No answer leaves the tree
    ''' untouched; otherwise the node goes with its whole branch and the deletion is recorded as a
    ''' named transaction.
    ''' </summary>
    Sub Delete()
        If Me.CanDelete = True Then
            Select Case NodeType
                Case MenuNodeType.Page
                    If OnOffIndicator.OnOffValue("ConfirmDelete") Then
                        If MsgBox("Do you wish to delete this page - " & Title, MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                    Me.Remove()
                    quadaRa.ProgServices.EndTransaction("Delete Page")
                    Exit Sub
                Case MenuNodeType.Folder
                    'We are not going to allow you to delete the Root
                    'If this folder contains children and we are asking to confirm the action
                    'or we anyway need to confirm if the folder contains children
                    If OnOffIndicator.OnOffValue("ConfirmDelete") Or Me.GetNodeCount(False) > 0 Then
                        If MsgBox("Confirm deletion of Folder - " & Title & Chr(13) & Chr(10) _
                            & "and ALL its contents", MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                    Me.Remove()
                    quadaRa.ProgServices.EndTransaction("Delete Folder")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Needs a previous sibling and a parent; a node at the top level of the tree has no parent and
    ''' cannot move.
    ''' </summary>
    ReadOnly Property CanMoveUp() As Boolean
        Get
            If Me.mType = MenuNodeType.Root Then Return False
            If Me.PrevNode Is Nothing Then Return False
            If Me.Parent Is Nothing Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Moves by cloning the branch rather than moving the node, so any reference to Me afterwards
    ''' points to a removed node; the clone is selected instead.
    ''' </summary>
    Sub MoveUp()
        If Me.CanMoveUp = True Then
            ' Painting is suspended so the moment when both copies are in the tree is not drawn.
            Me.TreeView.BeginUpdate()
            Dim NewNode As MenuNode = Me.Clone(True)
            ' Index-1 puts the clone before the previous sibling. From index 3 it goes in at 2,
            ' the original shifts to 4 and is removed, and the clone stays at 2.
            Me.Parent.Nodes.Insert(Me.Index - 1, NewNode)
            ' Runs while the original is still in the tree, before Remove.
            quadaRa.ixberoTreeNode.SetExpand(Me, NewNode)
            Me.Remove()
            NewNode.SetNodes()
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()
            NewNode.TreeView.EndUpdate()
        End If
        'Note Updates transaction log as does the Menu
    End Sub

    ReadOnly Property CanMoveDown() As Boolean
        Get
            If Me.mType = MenuNodeType.Root Then Return False
            If Me.NextNode Is Nothing Then Return False
            If Me.Parent Is Nothing Then Return False
            Return True
        End Get
    End Property
    Sub MoveDown()
        If Me.CanMoveDown = True Then
            Me.TreeView.BeginUpdate()
            Dim NewNode As MenuNode = Me.Clone(True)
            ' Index+2 lands after the next sibling because the original still holds its slot. From
            ' index 3 the next sibling is at 4 and the clone goes in at 5; removing the original
            ' leaves the clone at 4.
            Me.Parent.Nodes.Insert(Me.Index + 2, NewNode)
            quadaRa.ixberoTreeNode.SetExpand(Me, NewNode)
            Me.Remove()
            NewNode.SetNodes()
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()
            NewNode.TreeView.EndUpdate()
        End If
        'Note Updates transaction log as does the Menu
    End Sub

    ''' <summary>
    ''' A node can move left only when its parent is a folder that has a parent itself, so children
    ''' of the root stay under the root.
    ''' </summary>
    ReadOnly Property CanMoveLeft() As Boolean
        Get
            If Me.mType = MenuNodeType.Root Then Return False
            Dim Parent As MenuNode = CType(Me.Parent, MenuNode)
            If Parent Is Nothing Then Return False
            If Parent.mType = MenuNodeType.Root Then Return False
            Parent = Parent.Parent
            If Parent Is Nothing Then Return False
            Return True
        End Get
    End Property
    Sub MoveLeft()
        If Me.CanMoveLeft = True Then
            Me.TreeView.BeginUpdate()

            ' The parent's index is taken before anything changes. The clone goes just after the
            ' parent in the grandparent, so a parent at 2 puts the clone at 3.
            Dim ParentIndex As Integer = CType(Me.Parent, MenuNode).Index
            Dim Parent As MenuNode = CType(CType(Me.Parent, MenuNode).Parent, MenuNode)
            Dim NewNode As MenuNode = Me.Clone(True)
            Parent.Nodes.Insert(ParentIndex + 1, NewNode)
            quadaRa.ixberoTreeNode.SetExpand(Me, NewNode)
            Me.Remove()
            NewNode.SetNodes()
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()
            NewNode.TreeView.EndUpdate()
        End If
        'Note Updates transaction log as does the Menu
    End Sub

    ''' <summary>
    ''' True when a folder sibling comes before this node. The loop keeps the last such folder,
    ''' which is the nearest one above.
    ''' </summary>
    ReadOnly Property CanMoveRight() As Boolean
        Get
            Dim PrevChild As MenuNode = Nothing
            If Me.mType = MenuNodeType.Root Then Return False
            If Me.Parent Is Nothing Then Return False
            For Each B As MenuNode In Me.Parent.Nodes
                If B Is Me Then Exit For
                If B.mType = MenuNodeType.Folder Then PrevChild = B
            Next B
            If PrevChild Is Nothing Then Return False
            Return True
        End Get
    End Property
    Sub MoveRight()
        Dim B As MenuNode
        Dim PrevChild As MenuNode = Nothing
        If Me.CanMoveRight = True Then
            ' After Exit For, B is Me, so the clone below is of this node, and PrevChild is the
            ' nearest folder above it.
            For Each B In Me.Parent.Nodes
                If B Is Me Then Exit For
                If B.mType = MenuNodeType.Folder Then PrevChild = B
            Next B
            If PrevChild Is Nothing Then Exit Sub 'Should never happen
            Me.TreeView.BeginUpdate()
            Dim NewNode As MenuNode = B.Clone(True)
            ' The node becomes the last child of that folder.
            PrevChild.Nodes.Add(NewNode)
            quadaRa.ixberoTreeNode.SetExpand(Me, NewNode)
            B.Remove()
            NewNode.SetNodes()
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.EnsureVisible()
            NewNode.TreeView.EndUpdate()

        End If
    End Sub

    ''' <summary>
    ''' Next visible node, used to step the selection down; Nothing at the bottom of the tree.
    ''' </summary>
    Function EditMoveDown() As MenuNode
        Dim NextNode As MenuNode = Me.NextVisibleNode
        If NextNode Is Nothing Then Return Nothing
        Return NextNode
    End Function
    ''' <summary>
    ''' Previous visible node, used to step the selection up; Nothing at the top.
    ''' </summary>
    Function EditMoveUp() As MenuNode
        Dim PrevNode As MenuNode
        With Me.TreeView
            PrevNode = Me.PrevVisibleNode
        End With
        If PrevNode Is Nothing Then Return Nothing
        Return PrevNode
    End Function
    ''' <summary>
    ''' Appends shallow clones of FromNode's children and recurses into each one, so the branch is
    ''' copied depth first in the same order.
    ''' </summary>
    Sub CopyBranches(ByVal FromNode As MenuNode)
        For Each C As MenuNode In FromNode.Nodes
            Dim AChildNode As MenuNode = C.Clone(False)
            Me.Nodes.Add(AChildNode)
            If (C.GetNodeCount(False)) > 0 Then
                AChildNode.CopyBranches(C)
            End If
        Next C
    End Sub


    ''' <summary>
    ''' Only a leaf that is not the root can switch between folder and page, so no page ends up with
    ''' children.
    ''' </summary>
    ReadOnly Property CanConvertFP() As Boolean
        Get
            If Not Me.FirstNode Is Nothing Then Return False
            If Me.mType = MenuNodeType.Root Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Flips the type and clears both symbols so the new type falls back to the style defaults,
    ''' then refreshes the node. Key's letter follows the new type.
    ''' </summary>
    Sub ConvertFP()
        If Me.CanConvertFP Then
            If Me.mType = MenuNodeType.Folder Then
                Me.mType = MenuNodeType.Page
            Else
                Me.mType = MenuNodeType.Folder
            End If
            Me.ClosedSymbol = ""
            Me.OpenSymbol = ""
            Me.SetNodes()
        End If
    End Sub


    ''' <summary>
    ''' Only the root or a folder with at least two children can be sorted.
    ''' </summary>
    ReadOnly Property CanSort() As Boolean
        Get
            If Me.mType = MenuNodeType.Page Then Return False
            If Me.GetNodeCount(False) <= 1 Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Selection sort by display text, ignoring case. Each pass scans the remaining children for
    ''' the lowest UCase text, clones that child with its branch into a childless clone of this
    ''' node, and removes it. Passes stop when one finds nothing. Ascending appends each pick;
    ''' descending inserts at 0, so the last pick comes first. Children b, A, c become A, b, c
    ''' ascending and c, b, A descending.
    ''' </summary>
    Sub Sort(ByVal Ascending As Boolean)
        Dim LowString As String
        Dim LowNode, ChildNode As MenuNode
        Dim EndOfList As Boolean
        If Me.CanSort Then
            Me.TreeView.BeginUpdate()
            'Get a clone of this node (no children)
            Dim NewNode As MenuNode = Me.Clone(False)
            ' copy the children in the clone into temp in Right Order
            Dim ok As Boolean = True
            Do While ok
                ChildNode = Me.FirstNode
                EndOfList = (ChildNode Is Nothing)
                ok = False
                'find a bigger item
                LowString = Chr(255)

                Do While Not EndOfList
                    ' Compares Text, which follows the view mode, so in URL view children sort by
                    ' their shown URL text. Only a strictly lower text replaces the pick, so equal
                    ' texts keep their order when ascending.
                    If UCase(ChildNode.Text) < UCase(LowString) Then
                        LowNode = ChildNode
                        LowString = ChildNode.Text
                        ok = True
                    End If
                    ChildNode = ChildNode.NextNode()
                    EndOfList = (ChildNode Is Nothing)
                Loop
                ' now copy the low member to the temp
                If ok Then
                    Dim NewChild As MenuNode = LowNode.Clone(True)
                    If Ascending Then
                        NewNode.Nodes.Add(NewChild)
                    Else
                        NewNode.Nodes.Insert(0, NewChild)
                    End If

                    LowNode.Remove()
                End If
            Loop
            'now rebuild this branch in the correct order
            Dim Parent As MenuNode = Me.Parent
            If Parent Is Nothing Then
                Me.TreeView.Nodes.Add(NewNode)
            Else
                Parent.Nodes.Insert(Me.Index, NewNode)
            End If
            NewNode.SetNodes()
            NewNode.Expand()
            Me.Remove()
            NewNode.TreeView.SelectedNode = NewNode
            NewNode.TreeView.EndUpdate()
        End If
    End Sub
    Sub SortAscending()
        Sort(True)
    End Sub
    Sub SortDescending()
        Sort(False)
    End Sub

    'Property Window Methods

    Sub CreatePropertiesMenu(ByVal Panel As System.Windows.Forms.Panel)

        ' Builds property editors that are bound to this node's own value objects, so editing
        ' changes the field directly and the Validated handlers then push the value through the
        ' setters. Headings are shared across nodes, while the editors are this node's WithEvents
        ' fields.
        Dim Tree As MenuTree

        ' Refuses to build on a panel that still holds controls, so ValidatePropertiesMenu must
        ' clear the panel first.
        If Panel.Controls.Count > 0 Then
            quadaRa.Functions.Msg.ProgErr( _
            "Program error", _
            "Node panel contains controls")
            Exit Sub
        End If

        ' Layout stays suspended and the panel disabled until all controls are added.
        Panel.FindForm.SuspendLayout()

        epTitleHdg = New quadaRa.epHeading("Node Properties", 1)

        ' The top heading names the node type.
        Select Case mType
            Case MenuNodeType.Folder
                epTitleHdg.Label = "Folder Properties"
            Case MenuNodeType.Page
                epTitleHdg.Label = "Page Properties"
            Case MenuNodeType.Root
                epTitleHdg.Label = "Root Properties"
        End Select


        epTitleBasics = New quadaRa.epHeading("Basics", 2)
        epTitle = New quadaRa.epString("Title", mTitle, "The text for the menu node, this cannot be blank")
        epURL = New quadaRa.epURL("URL/Web Page", mURL, "A hyperlink to a web page, ftp site or an email link")

        epTitleStyle = New quadaRa.epHeading("Style", 2)
        epBold = New quadaRa.epBoolean("Bold", mBold, "Display the Title in a bold font")
        epItalic = New quadaRa.epBoolean("Italic", mItalic, "Display the Title in an italic font")
        epNew = New quadaRa.epBoolean("New Flag", mNewFlag, "Display a 'New' symbol against this menu node")
        epColour = New quadaRa.epColour("Colour", mColour, "Specifies the colour to use for the Title, the value Black implies the node will be displayed in the default colours")

        epTitleControl = New quadaRa.epHeading("Control", 2)
        epExcluded = New quadaRa.epBoolean("Excluded", mExcluded, "Should this node (and its children) be excluded from the generated menu or not, useful if this part of the menu is not yet complete")
        epMouseOver = New quadaRa.epString("Mouse Over", mMouseover, "Text to be used when the user passes the mouse over the menu node")
        epTarget = New quadaRa.epStringList("Target", mTarget, mValidTargets, "The Frameset in which to display the web page, blank implies the default main 'pageFrame'")

        epTitleSym = New quadaRa.epHeading("Symbols ", 2)

        Panel.Enabled = False

        ' Controls go in from the closing epEnd back to the top heading; a new field must follow
        ' the same reverse order.
        Panel.Controls.AddRange(New System.Windows.Forms.Control() {New quadaRa.epEnd, epMouseOver, epTarget, epExcluded, epTitleControl})
        Panel.Controls.AddRange(New System.Windows.Forms.Control() {epColour, epNew, epItalic, epBold, epTitleStyle})

        Tree = Me.TreeView
        ' Only folders get a closed-symbol editor; roots and pages have one symbol.
        Select Case mType
            Case MenuNodeType.Root
                epSymOpen = New quadaRa.epSymbolFile("Root", mOpenSymbol, Tree.UserImageList, _
                    "The symbol to be used for the root node")

                Panel.Controls.AddRange(New System.Windows.Forms.Control() {epSymOpen, epTitleSym})
            Case MenuNodeType.Page
                epSymOpen = New quadaRa.epSymbolFile("Page", mOpenSymbol, Tree.UserImageList, "The symbol to be used for this Page node")
                Panel.Controls.AddRange(New System.Windows.Forms.Control() {epSymOpen, epTitleSym})
            Case MenuNodeType.Folder
                epSymOpen = New quadaRa.epSymbolFile("Open", mOpenSymbol, Tree.UserImageList, "The symbol to be used for this Folder when open")
                epSymClosed = New quadaRa.epSymbolFile("Closed", mClosedSymbol, Tree.UserImageList, "The symbol to be used for this Folder when closed")

                Panel.Controls.AddRange(New System.Windows.Forms.Control() {epSymOpen, epSymClosed, epTitleSym})

        End Select

        Panel.Controls.AddRange(New System.Windows.Forms.Control() {epURL, epTitle, epTitleBasics, epTitleHdg})

        Panel.Enabled = True
        Panel.FindForm.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Placeholder panel for when no node is selected, holding only headings and a prompt; it uses
    ''' the shared headings, so it needs no node.
    ''' </summary>
    Shared Sub CreateNULLPropertiesMenu(ByVal Panel As System.Windows.Forms.Panel)

        If Panel.Controls.Count > 0 Then
            quadaRa.Functions.Msg.ProgErr( _
            "Program error", _
            "Node panel contains controls")
            Exit Sub
        End If

        epTitleHdg = New quadaRa.epHeading("Node Properties", 1)

        epTitleControl = New quadaRa.epHeading(" ", 2)
        epTitleSym = New quadaRa.epHeading("Please select a node to display", 2)

        Panel.Enabled = False


        Panel.Controls.AddRange(New System.Windows.Forms.Control() {epTitleSym, epTitleControl, epTitleHdg})

        Panel.Enabled = True
    End Sub

    ''' <summary>
    ''' Disposes this node's editors and the shared headings, then empties the panel, which
    ''' CreatePropertiesMenu requires before the next build.
    ''' </summary>
    Sub ValidatePropertiesMenu(ByVal Panel As System.Windows.Forms.Panel)
        If Not epTitleHdg Is Nothing Then epTitleHdg.Dispose()
        If Not epTitle Is Nothing Then epTitle.Dispose()
        If Not epURL Is Nothing Then epURL.Dispose()
        If Not epTitleStyle Is Nothing Then epTitleStyle.Dispose()
        If Not epBold Is Nothing Then epBold.Dispose()
        If Not epItalic Is Nothing Then epItalic.Dispose()
        If Not epNew Is Nothing Then epNew.Dispose()
        If Not epColour Is Nothing Then epColour.Dispose()
        If Not epTitleControl Is Nothing Then epTitleControl.Dispose()
        If Not epExcluded Is Nothing Then epExcluded.Dispose()
        If Not epMouseOver Is Nothing Then epMouseOver.Dispose()
        If Not epTarget Is Nothing Then epTarget.Dispose()
        If Not epTitleSym Is Nothing Then epTitleSym.Dispose()
        If Not epSymOpen Is Nothing Then epSymOpen.Dispose()
        If Not epSymClosed Is Nothing Then epSymClosed.Dispose()

        If Not Panel Is Nothing Then Panel.Controls.Clear()
    End Sub
    ''' <summary>
    ''' Fills the fields from one record in the order PrintMenu writes them: title, link,
    ''' mouse-over, closed symbol, open symbol, bold, italic, an unused field, target, excluded, new
    ''' flag, xRef, colour. Values go straight into the fields, so no display refresh happens.
    ''' </summary>
    Friend Sub Read(ByVal CSV As quadaRa.CSV)
        mTitle.Value = CSV.GetHTML
        mURL.Value = CSV.GetHTML
        mMouseover.Value = CSV.GetHTML
        mClosedSymbol.Value = CSV.GetHTML
        If Not mClosedSymbol.Value = "" Then
            ' A symbol name without a backslash is taken to be in the application's images folder
            ' and made into a full path, reversing what PrintMenu strips.
            If InStr(mClosedSymbol.Value, "\", CompareMethod.Text) = 0 Then
                mClosedSymbol.Value = AppPath() & "\images\" & mClosedSymbol.Value
            End If
        End If
        mOpenSymbol.Value = CSV.GetHTML
        If Not mOpenSymbol.Value = "" Then
            If InStr(mOpenSymbol.Value, "\", CompareMethod.Text) = 0 Then
                mOpenSymbol.Value = AppPath() & "\images\" & mOpenSymbol.Value
            End If
        End If
        mBold.Value = CSV.GetBoolean
        mItalic.Value = CSV.GetBoolean
        Dim OS As String = CSV.GetHTML 'OS is no longer in use. It was the operating
        '                               system running on the machine which created this file

        mTarget.Value = CSV.GetHTML
        mExcluded.Value = CSV.GetBoolean
        mNewFlag.Value = CSV.GetBoolean
        mXref.Value = CSV.GetHTML
        ' Colour is stored as an OLE integer, so black reads back as 0.
        mColour.Value = System.Drawing.ColorTranslator.FromOle(CSV.GetInteger)
    End Sub
    Shared ReadOnly Property CurrentNode() As MenuNode
        Get
            Return mCurrentNode
        End Get

    End Property
    ''' <summary>
    ''' Script identifier: F or P plus the ID, so a folder with ID 12 gives F12. Str adds a leading
    ''' space for positive numbers, which Trim removes. The root is always root, so its children
    ''' refer to it by that name.
    ''' </summary>
    Private ReadOnly Property Key() As String
        Get
            Dim idString As String = Trim(Str(m_ID))
            Select Case NodeType
                Case MenuNodeType.Folder
                    Return "F" & idString
                Case MenuNodeType.Page
                    Return "P" & idString
                Case MenuNodeType.Root
                    Return "root"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Writes one script line. A folder gives its own key and its parent's key, a page only the
    ''' parent's key, and the root only its own. All then continue with level, title, link, target,
    ''' open and closed symbol names, mouse-over text and new flag. A folder with ID 3 at level 1
    ''' under the root starts treeData.add(new FolderNode("F3","root",1, and ends ,"0")); when the
    ''' flag is off.
    ''' </summary>
    Sub PrintJavascript(ByVal FileNo As Integer, ByVal Filename As String, ByVal Level As Integer)

        Dim Colour As Integer
        Dim NewFlag As String

        Dim menu As MenuTree = Me.TreeView
        If menu Is Nothing Then Exit Sub
        Dim q As String = QUOTE
        Dim q_comma_q As String = q & "," & q
        Dim Parent As MenuNode = Me.Parent
        Dim Imagelist As String
        Dim URL As String
        Dim title As String
        Select Case Me.NodeType
            Case MenuNodeType.Folder
                Imagelist = "treeData.add(new FolderNode(" & q & Me.Key & q_comma_q & Parent.Key
            Case MenuNodeType.Page
                Imagelist = "treeData.add(new LinkNode(" & q & Parent.Key
            Case MenuNodeType.Root
                Imagelist = "treeData.add(new RootNode(" & q & Me.Key
        End Select

        ' The link is made relative to the output file, and an empty link stays empty rather than
        ' becoming an offset.
        URL = Me.mURL.RelOffset(Filename)
        If Me.Url = "" Then URL = ""
        title = Me.mTitle.Value
        title = StringToHTML(title)
        ' OLE colour 0 is black and counts as no colour; any other value, such as 255 for red,
        ' wraps the title in a font tag. Bold and then italic tags go outside it, giving
        ' <i><b><font ...>title</font></b></i> when all apply.
        Colour = System.Drawing.ColorTranslator.ToOle(Me.mColour.Value)
        If Colour Then
            title = "<font color='" & ColHex(Colour) & "'>" & title & "</font>"
        End If
        If Me.WillBeBold Then title = "<b>" & title & "</b>"
        If Me.WillBeItalic Then title = "<i>" & title & "</i>"

        NewFlag = "0"
        If Me.mNewFlag.Value Then NewFlag = "1"

        PrintLine(FileNo, Imagelist & q & "," & Trim(Str(Level)) & "," & q & title & _
        q_comma_q & URL & q_comma_q & ScriptString(Target) & q_comma_q & OpenName & _
        q_comma_q & ClosedName & q_comma_q & ScriptString(MouseOverText) & q_comma_q & NewFlag & q & "));")

    End Sub
    ''' <summary>
    ''' Text as it stands inside a double-quoted script string: backslashes are doubled before quotes
    ''' are escaped, so a trailing "\" cannot end the string.
    ''' </summary>
    Friend Shared Function ScriptString(ByVal Text As String) As String
        Return Replace(Replace(Text, "\", "\\"), QUOTE, "\" & QUOTE)
    End Function
    ''' <summary>
    ''' Writes one menu-file record: a #Menu, #Folder or #Page tag, the level, then the fields in
    ''' the order Read expects. The bare comma writes an empty field in the slot that Read loads
    ''' into OS and ignores.
    ''' </summary>
    Sub PrintMenu(ByVal FileNo As Integer, ByVal Level As Integer)
        ' Called to produce an Application/Webmenu export file readable by WebMeMngr

        Dim Open, Closed As String
        Dim prefix As String
        Select Case Me.NodeType
            Case MenuNodeType.Folder
                prefix = "#Folder"
            Case MenuNodeType.Page
                prefix = "#Page"
            Case MenuNodeType.Root
                prefix = "#Menu"
        End Select
        Open = Me.mOpenSymbol.Value
        Closed = Me.mClosedSymbol.Value
        ' A symbol inside the application's images folder is saved as a bare file name, which Read
        ' expands again. With AppPath C:\app, C:\app\images\x.gif is saved as x.gif. Other paths
        ' are saved whole.
        If InStr(Open, AppPath() & "\images\") = 1 Then Open = Mid(Open, Len(AppPath() & "\images\") + 1)
        If InStr(Closed, AppPath() & "\images\") = 1 Then Closed = Mid(Closed, Len(AppPath() & "\images\") + 1)

        ' Str gives the level a leading space, so level 2 is written as " 2".
        prefix = prefix & "," & Str(Level) & ","
        PrintLine(FileNo, prefix & CSV.CodeHTML(Me.Title) & CSV.CodeHTML(Me.Url) & _
        CSV.CodeHTML(Me.MouseOverText) & CSV.CodeHTML(Closed) & CSV.CodeHTML(Open) & _
        CSV.CodeBoolean(Me.Bold) & CSV.CodeBoolean(Me.Italic) & "," & _
        CSV.CodeHTML(Me.Target) & CSV.CodeBoolean(Me.ExcludedFromMenu) & _
        CSV.CodeBoolean(Me.NewFlag) & CSV.CodeHTML(Me.xRef) & _
        CSV.CodeColour(Me.Colour))
    End Sub

    ''' <summary>
    ''' Writes one static HTML line: an indent, the node's symbol image from the web image folder,
    ''' an optional new image and the linked title. Level is passed by reference but this method
    ''' never changes it.
    ''' </summary>
    Sub PrintStaticMenu(ByVal FileNo As Integer, ByVal FileName As String, ByRef Level As Integer)
        Dim WebDirectory As String
        Dim SymOpen, SymClosed, SymPage, Name As String
        Dim IndentN As Integer
        Dim FullName As String
        Dim menu As MenuTree = Me.TreeView
        If menu Is Nothing Then Exit Sub
        WebDirectory = menu.MenuProperties.WebDirectory
        Dim WebImageDirectory As String = ToRelAddr(WebDirectory & menu.MenuProperties.WebImageDirectory, FileName)
        Dim URL, Anchor, NewStr, symbol, Indent As String
        'Get the Symbols
        URL = ""
        If Me.NewFlag Then
            NewStr = "<IMG SRC='" & WebImageDirectory & "/z_new.gif'>"
        Else
            NewStr = ""
        End If
        ' GetSymbols' first output lands in SymClosed here. A folder without its own symbol
        ' therefore gets the same default that SetSymbols uses as FileName in Normal view, and a
        ' page gets the style's page symbol.
        GetSymbols(SymClosed, SymOpen, SymPage)
        If Me.NodeType = MenuNodeType.Folder Then
            If Me.OpenSymbol <> "" Then
                FullName = Me.OpenSymbol
            Else
                FullName = SymClosed
            End If
        Else
            If Me.OpenSymbol <> "" Then
                FullName = Me.OpenSymbol
            Else
                FullName = SymPage
            End If
        End If
        ' Only the file name is kept, because the image source is built from the web image folder.
        Name = System.IO.Path.GetFileName(FullName)
        Indent = ""
        ' Runs from 0 to Level inclusive, so level 0 gets four non-breaking spaces and level 2
        ' gets twelve.
        For IndentN = 0 To Level
            Indent = Indent & "&nbsp;&nbsp;&nbsp;&nbsp;"
        Next
        ' The link is made relative only when there is one; otherwise Link receives an empty link.
        If Me.Url <> "" Then
            URL = Me.mURL.RelOffset(FileName)
        End If
        Anchor = Link(URL, Me.mTitle.Value)
        symbol = "<IMG SRC='" & WebImageDirectory & "/" & Name & _
        "' WIDTH='16' HEIGHT='16' ALIGN='TEXTTOP' BORDER='0'>&nbsp;" & _
            NewStr & Anchor & "<BR>"
        PrintLine(FileNo, Indent & symbol)
    End Sub

    ''' <summary>
    ''' Writes a plain anchor for a node that has a link. The href is the link made relative to
    ''' NewBase, and the text is the stored link itself, both with backslashes converted. A node
    ''' without a link writes nothing.
    ''' </summary>
    Sub PrintWebPage(ByVal FileNo As Integer, ByVal NewBase As String)
        ' Print the outline for this node optionally
        ' Start with a simple anchor

        If Me.Url <> "" Then
            Dim URL As String = ConvertBackSlash(Me.mURL.RelOffset(NewBase))
            Dim Title As String = ConvertBackSlash(Me.mURL.Value)
            PrintLine(FileNo, "<a href=" & Chr(34) & URL & Chr(34) & ">" & Title & "</a>")
        End If
    End Sub

    ''' <summary>
    ''' Writes an image tag for the closed and the open symbol of this node and, recursively, of
    ''' every descendant. ImageDirectory is joined to the file name with no separator, so it must
    ''' end with one. Blank symbols are skipped, and a symbol shared by several nodes is written
    ''' once per node.
    ''' </summary>
    Sub SymbolImgLink(ByVal Fileno As Integer, ByVal ImageDirectory As String)
        If Me.ClosedName <> "" Then

            PrintLine(Fileno, "<img border=""0"" src=""" & ImageDirectory & Me.ClosedName & """>")

        End If

        If Me.OpenName <> "" Then
            PrintLine(Fileno, "<img border=""0"" src=""" & ImageDirectory & Me.OpenName & """>")

        End If

        Dim ChildNode As MenuNode
        For Each ChildNode In Me.Nodes
            ChildNode.SymbolImgLink(Fileno, ImageDirectory)
        Next ChildNode
    End Sub

    ''' <summary>
    ''' Like every Validated handler here, this commits only a changed value, and does so through
    ''' the property setter so the tree refreshes; it always ends the editor's transaction.
    ''' </summary>
    Private Sub epBold_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBold.Validated
        If epBold.HasChanged Then
            Me.Bold = epBold.Value(mBold)
        End If
        epBold.EndTransaction()
    End Sub

    ''' <summary>
    ''' Stops focus leaving the title editor while it is blank. Cancelling keeps focus there, so
    ''' Validated does not run and the old title stays.
    ''' </summary>
    Private Sub epTitle_Validating(ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs) Handles epTitle.Validating
        If epTitle.HasChanged Then
            If epTitle.Value(mTitle) = "" Then
                quadaRa.Functions.Msg.ProgMsg("Node Title", "It is not valid to have a blank title")

                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub epTitle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epTitle.Validated
        If epTitle.HasChanged Then
            Me.Title = epTitle.Value(mTitle)
        End If
        epTitle.EndTransaction()
    End Sub

    Private Sub epURL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epURL.Validated
        If epURL.HasChanged Then
            ' Going through Url raises the shared change flag and refreshes the status symbol.
            Me.Url = epURL.Value(mURL)
        End If
        epURL.EndTransaction()
    End Sub

    Private Sub epItalic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epItalic.Validated
        If epItalic.HasChanged Then
            Me.Italic = epItalic.Value(mItalic)
        End If
        epItalic.EndTransaction()
    End Sub

    Private Sub epNew_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epNew.Validated
        If epNew.HasChanged Then
            Me.NewFlag = epNew.Value(mNewFlag)
        End If
        epNew.EndTransaction()
    End Sub

    Private Sub epExcluded_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epExcluded.Validated
        If epExcluded.HasChanged Then
            Me.ExcludedFromMenu = epExcluded.Value(mExcluded)
        End If
        epExcluded.EndTransaction()
    End Sub

    Private Sub epColour_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epColour.Validated
        If epColour.HasChanged Then
            Me.Colour = epColour.Value(mColour)
        End If
        epColour.EndTransaction()
    End Sub

    Private Sub epMouseOver_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMouseOver.Validated
        If epMouseOver.HasChanged Then
            Me.MouseOverText = epMouseOver.Value(mMouseover)
        End If
        epMouseOver.EndTransaction()
    End Sub

    Private Sub epTarget_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epTarget.Validated
        If epTarget.HasChanged Then
            Me.Target = epTarget.Value(mTarget)
        End If
        epTarget.EndTransaction()

    End Sub

    Private Sub epSymClosed_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epSymClosed.Validated
        If epSymClosed.HasChanged Then
            ' Through the setter, so the folder's image updates at once.
            Me.ClosedSymbol = epSymClosed.Value(mClosedSymbol)
        End If
        epSymClosed.EndTransaction()

    End Sub

    Private Sub epSymOpen_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epSymOpen.Validated
        If epSymOpen.HasChanged Then
            Me.OpenSymbol = epSymOpen.Value(mOpenSymbol)
        End If
        epSymOpen.EndTransaction()
    End Sub

    ''' <summary>
    ''' One set of fonts at size 8.25 for the five display styles, built once for the class rather
    ''' than per node.
    ''' </summary>
    Shared mTextSize As Single = 8.25
    Shared FontNormal As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Regular)
    Shared FontBold As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Bold)
    Shared FontItalic As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Italic)
    Shared FontBoldItalic As New Font("Microsoft Sans Serif", _
                mTextSize, FontStyle.Bold Or FontStyle.Italic)
    Shared FontExcluded As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Strikeout)

    ''' <summary>
    ''' The headings are shared by all nodes, while the editors below belong to the node that built
    ''' the panel, so their Handles clauses update that node.
    ''' </summary>
    Shared epTitleHdg, epTitleBasics, epTitleStyle, epTitleControl, epTitleSym As quadaRa.epHeading
    Private WithEvents epTitle As quadaRa.epString
    Private WithEvents epURL As quadaRa.epURL
    Private WithEvents epBold, epItalic, epNew, epExcluded As quadaRa.epBoolean
    Private WithEvents epColour As quadaRa.epColour
    Private WithEvents epMouseOver As quadaRa.epString
    Private WithEvents epTarget As quadaRa.epStringList
    Private WithEvents epSymClosed As quadaRa.epSymbolFile
    Private WithEvents epSymOpen As quadaRa.epSymbolFile

    ''' <summary>
    ''' The numeric values do not follow declaration order (Page 0, Root 1, Folder 2); the code here
    ''' compares only by name.
    ''' </summary>
    Public Enum MenuNodeType
        Page = 0    'One or more links (But not property is provided for Links or their count)
        Folder = 2  'Only
        Root = 1
    End Enum

End Class
End Namespace
