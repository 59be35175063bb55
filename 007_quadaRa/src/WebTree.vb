Imports System.Windows.Forms
Imports AxSHDocVw
Imports quadaRa.Common
Imports quadaRa.dtFileDir
Imports quadaRa.Data
Imports quadaRa.Types
Imports quadaRa.Functions
Imports quadaRa.Base
Imports quadaRa.HTML
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports quadaRa.galnoRo

Partial Public Class WebTree


#Region " Code added by ixberoNewDeclaration event of ixberoNewClass 04/05/2004 08:25:56 "

#End Region

#Region " Code added by ixberoNewTypes event of ixberoNewClass 04/05/2004 08:25:56 "

#End Region

#Region " Code added by ixberoNewEnums event of ixberoNewClass 04/05/2004 08:25:56 "

    ''' <summary>
    ''' Selects what Display shows for the selected node: TreeOnly shows nothing, Statistics fills
    ''' the panel with file details, PreView navigates the browser, and Source and Links pass the
    ''' file to DisplaySource; PreViewOnly navigates the browser as PreView does.
    ''' </summary>
    Public Enum DisplayMode
        TreeOnly
        Statistics
        PreView
        PreViewOnly
        Source
        Links
    End Enum

#End Region

#Region " Code added by ixberoNewEvents event of ixberoNewClass 04/05/2004 08:25:56 "

    ''' <summary>
    ''' Raised once per file node with its full disk path and a default colour; a handler changes
    ''' the colour through the ByRef argument, and the node's BackColor is set to whatever comes
    ''' back.
    ''' </summary>
    Public Event ColourNode(ByVal URL As String, ByRef Colour As Color)
    ''' <summary>
    ''' These settings are Shared, so a change made through one WebTree also applies to every other
    ''' instance the next time it loads its tree.
    ''' </summary>
    Private Shared mViewHTML As Boolean = False
    Private Shared mViewFPD As Boolean = False
    Private Shared FPDirColour As Color = Color.Tan
    ''' <summary>
    ''' Pages count as unlinked only when their BackColor equals this value; Color.Equals also
    ''' compares the colour's name and known-colour state, so a ColourNode handler must assign this
    ''' exact value and not an equal ARGB colour.
    ''' </summary>
    Private Shared NotInMenu As Color = Color.LightPink

    Public Event ViewPage(ByVal URL As String)

    Public Event DisplayStatusText(ByVal Text As String)

#End Region

#Region " Code added by ixberoNewFunctions event of ixberoNewClass 04/05/2004 08:25:56 "
    Public Shared Property NotInMenuColour() As Color
        Get
            Return NotInMenu
        End Get

        Set(ByVal Value As Color)
            NotInMenu = Value
        End Set
    End Property


#End Region
#Region " Code added by ImportInheritedCode event of ixberoNewClass 04/05/2004 08:25:56 "
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
#End Region
#Region " Code added by ixberoNewCode event of ixberoNewClass 04/05/2004 08:25:56 "


    ' Code added by ixberoNewCode event of ixberoNewClass 18/06/2004 09:24:53 
    Friend WithEvents ContextMenuTV As New ContextMenu

    ' Code added by ixberoNewCode event of ixberoNewClass 18/06/2004 22:40:42 
    Friend WithEvents PopUpView As New MenuItem
    Friend PopUpSep As New MenuItem
    Friend WithEvents PopUpEdit As New MenuItem
    Friend WithEvents PopUpDelete As New MenuItem
    Friend WithEvents PopUpRename As New MenuItem

    ''' <summary>
    ''' The parser reports back through Parser_FinishedParsing, which uses CurrentURL to discard
    ''' results for a file that is no longer selected.
    ''' </summary>
    Private Parser As galnoRo.HTMLParser
    Private ParserThread As Thread

    Private WithEvents TV As TreeView

    Private aTimer As New System.Timers.Timer()

    Private CurrentURL As String = ""
    Private CurrentAction As galnoRo.HTMLParser.ParseAction = -1
    ''' <summary>
    ''' Decremented each time a parse finishes.
    ''' </summary>
    Private mNoParsing As Integer = 0
    Private BlankHTML As String = Functions.File.AppResources & "\blank.html"

    Private mWebSiteDir As String = ""
    Private mTopNode As TreeNode
    ''' <summary>
    ''' GetDir strips this prefix from a node path when the path starts with it.
    ''' </summary>
    Private cTopDir As String = "Invalid Directory"

    Private WithEvents mPanel As Panel

    ''' <summary>
    ''' Display in Statistics mode loads the selected file into this object, which builds its
    ''' property controls on mPanel.
    ''' </summary>
    Dim mFile As New File_with_EditPanel("", "File in weldavex")

#End Region

    Private components As System.ComponentModel.IContainer

    Private mAxWebBrowser1 As AxWebBrowser
    Private mRichText As System.Windows.Forms.RichTextBox
    Public Sub New(ByVal TreeView As TreeView, _
            ByVal AxWebBrowser1 As AxWebBrowser, _
            ByVal Panel As Panel, _
            ByVal RichText As System.Windows.Forms.RichTextBox)
        MyBase.New()

        ' All tree behaviour depends on node FullPath: the top node's text is the site directory,
        ' so every node's FullPath is its real disk path.
        TV = TreeView
        If Not (TV Is Nothing) Then
            TV.HideSelection = False
            TV.Sorted = True
            ' ImageList1 is still Nothing at this point; InitializeComponent creates it, and the
            ' image list is assigned again afterwards.
            TV.ImageList = ImageList1

            TV.Nodes.Clear()
        End If

        'This call is required by the Windows.Forms Component Designer.
        InitializeComponent()
        If Not (TV Is Nothing) Then
            TV.ImageList = ImageList1
        End If
        mAxWebBrowser1 = AxWebBrowser1

        mPanel = Panel
        ' Init must follow InitializeComponent, because it adds the context menu to the components
        ' container that InitializeComponent creates.
        Init()

        mDisplayMode = DisplayMode.TreeOnly

        mRichText = RichText

    End Sub

    Private Sub Init()
        ContextMenuTV.MenuItems.AddRange(New MenuItem() {PopUpView, PopUpEdit, PopUpSep, PopUpDelete, PopUpRename})
        PopUpView.DefaultItem = True
        ' The Index values match the order given to AddRange. PopUpView, as the default item, is
        ' also the item a double-click runs.
        PopUpView.Index = 0
        PopUpView.Text = "View Page"
        PopUpEdit.Index = 1
        PopUpEdit.Text = "Edit File"
        PopUpSep.Index = 2
        PopUpSep.Text = "-"
        PopUpDelete.Index = 3
        PopUpDelete.Text = "Delete"
        PopUpRename.Index = 4
        PopUpRename.Text = "Rename"
        PopUpRename.Visible = False
        ' Adding the menu to the container means it is disposed together with the image list.
        Me.components.Add(ContextMenuTV)
    End Sub

    Public Property Directory() As String
        Get
            Return mWebSiteDir
        End Get
        Set(ByVal Value As String)
            ' remove trailing backslash if it exists ...
            If Value.EndsWith("\") Then
                ' One trailing backslash is dropped so node paths join with a single separator,
                ' e.g. "C:\Site\" becomes "C:\Site". Any assignment, even of the same value,
                ' rebuilds the whole tree.
                Value = Mid(Value, 1, Len(Value) - 1)
            End If

            mWebSiteDir = Value

            LoadSite()
        End Set
    End Property

    Private mDisplayMode As DisplayMode
    Public Property CurrentDisplayMode() As DisplayMode
        Get
            Return mDisplayMode
        End Get
        Set(ByVal Value As DisplayMode)
            ' Only stores the mode; the view changes on the next Display call, i.e. the next
            ' selection.
            mDisplayMode = Value

        End Set
    End Property
    Public WriteOnly Property ViewHTML() As Boolean

        Set(ByVal Value As Boolean)
            ' True limits file nodes to names containing ".htm"; the tree is rebuilt straight
            ' away.
            mViewHTML = Value
            LoadSite()
        End Set
    End Property
    Public WriteOnly Property ViewFPD() As Boolean

        Set(ByVal Value As Boolean)
            ' True hides system folders; false lists them with a tan background and different
            ' icons.
            mViewFPD = Value
            LoadSite()
        End Set
    End Property
    Public Sub Refresh()
        LoadSite()
    End Sub
    Private Sub LoadSite()
        TV.SelectedNode = Nothing
        TV.Nodes.Clear()

        Dim TopNode As TreeNode

        ' With no directory set, a single placeholder node is tagged "Read" so that clicks and
        ' expands never try to list it from disk.
        If mWebSiteDir = "" Then
            TopNode = New TreeNode("No weldavex defined")
            TopNode.Tag = "Read"
            TV.Nodes.Add(TopNode)
        Else
            TopNode = New TreeNode(mWebSiteDir)
            ' ReadNode overwrites this tag with "Read" straight after the node is added.
            TopNode.Tag = mWebSiteDir
            TopNode.SelectedImageIndex = 0
            TopNode.ImageIndex = 0


            TV.Nodes.Add(TopNode)

            ReadNode(TopNode)

            ReadSubDir(TopNode)
        End If

        ' Kept as the starting point for DisplaySubDir.
        mTopNode = TopNode
        TopNode.Expand()

    End Sub
    Private Sub ReadSubDir(ByVal TopNode As TreeNode)
        Dim ChildNode As TreeNode
        Dim Dir As String = mWebSiteDir

        For Each ChildNode In TopNode.Nodes
            ' A child is expanded only when its path, with any cTopDir prefix removed, occurs
            ' within the site directory string (case-insensitive); each match is read, selected
            ' and searched in turn.
            If InStr(Dir, GetDir(ChildNode.FullPath), CompareMethod.Text) > 0 Then
                ReadNode(ChildNode)
                TV.SelectedNode = ChildNode
                ChildNode.EnsureVisible()

                ReadSubDir(ChildNode)
            End If
        Next

    End Sub
    Public Function DisplaySubDir(ByVal dir As String) As Boolean
        Dim Dirs() As String
        Dim found As Boolean = False

        ' The site prefix match is case-sensitive. Mid skips the prefix plus its separator: with
        ' site "C:\Site" and dir "C:\Site\a\b" (or "C:/Site/a/b"), the rest is "a\b", split into
        ' {"a","b"}, and the tree is opened at a, then b.
        If InStr(Functions.URL.ConvertForwardSlash(dir), mWebSiteDir) = 1 Then
            dir = Mid(dir, Len(mWebSiteDir) + 2)

            Dirs = Split(Functions.URL.ConvertForwardSlash(dir), "\")

            FindSubDir(0, Dirs, mTopNode)

            ' True means only that the prefix matched; FindSubDir may still find no node with a
            ' matching name.
            found = True
        End If

        Return found
    End Function

    Private Sub FindSubDir(ByVal i As Integer, ByVal Dirs() As String, ByVal TopNode As TreeNode)
        Dim ChildNode As TreeNode

        ' The node is re-read first, so its children exist before they are compared; this also
        ' collapses every branch off the path (see RemoveSubDirs).
        ReadNode(TopNode)
        For Each ChildNode In TopNode.Nodes
            ' The name comparison is case-sensitive, and the search stops at the first matching
            ' child, selecting it and going one level deeper until the last name is reached.
            If Dirs(i) = ChildNode.Text Then
                ChildNode.EnsureVisible()
                TV.SelectedNode = ChildNode
                ChildNode.EnsureVisible()
                If i < UBound(Dirs) Then
                    FindSubDir(i + 1, Dirs, ChildNode)
                End If
                Return




            End If

        Next


    End Sub
    ''' <summary>
    ''' Rebuilds one folder node from disk: subfolders first, each marked unread with a placeholder
    ''' child, then files, each coloured. Only this node and its ancestors stay loaded.
    ''' </summary>
    Private Sub ReadNode(ByVal TopNode As TreeNode)
        Dim NewColour As Color
        Dim node As TreeNode
        Dim Loc As String
        Dim Error1 As Boolean = False
        Dim FPDir As Boolean
        Dim subdir As String
        Dim Width As Integer
        Dim ok As Boolean


        TV.BeginUpdate()
        ' "Read" marks the folder as listed; "" marks an unread folder and "File" marks a file
        ' node. Handlers everywhere switch on these three tags.
        TopNode.Tag = "Read"


        TopNode.Nodes.Clear()

        ' Branches not on this node's path are reset to unread and collapsed, so only one path of
        ' the tree is loaded at a time.
        RemoveSubDirs(TopNode, TV.Nodes(0))
        If Not (TV.SelectedNode Is Nothing) AndAlso TV.SelectedNode.TreeView Is Nothing Then TV.SelectedNode = Nothing

        Loc = GetDir(TopNode.FullPath)

        Width = Len(Loc)

        Dim flist() As String
        Dim j As Integer

        Try
            flist = System.IO.Directory.GetDirectories(Loc)
            For j = 0 To UBound(flist)
                ' Width + 2 skips the folder path and its backslash, leaving only the entry's
                ' name, e.g. "C:\Site\_borders" with Loc "C:\Site" gives "_borders".
                subdir = Mid(flist(j), Width + 2)
                FPDir = False
                Select Case subdir
                    Case "_borders" : FPDir = True
                    Case "_derived" : FPDir = True
                    Case "_themes" : FPDir = True
                    Case "_private" : FPDir = True
                    Case "_fpclass" : FPDir = True
                    Case "_vti_script" : FPDir = True
                    Case "_vti_txt" : FPDir = True
                    Case "_vti_cnf" : FPDir = True
                    Case "_vti_pvt" : FPDir = True
                End Select

                ' Any folder starting with "_vti_" counts as a system folder, not just those named
                ' above.
                If subdir.StartsWith("_vti_") Then
                    FPDir = True
                End If

                ok = True
                If mViewFPD Then
                    If FPDir Then
                        ok = False
                    End If

                End If

                If ok Then
                    node = New TreeNode(subdir)
                    node.Tag = ""      ' not read
                    node.ImageIndex = 1
                    ' Image indices: 1/2 for a normal folder, 6/7 for a system folder, 3 for
                    ' pages, 4 for other files, 0 for the top node.
                    node.SelectedImageIndex = 2

                    If FPDir Then
                        node.BackColor = FPDirColour
                        node.ImageIndex = 6
                        node.SelectedImageIndex = 7
                    End If

                    TopNode.Nodes.Add(node)
                    ' The placeholder child makes the expand glyph appear; its empty tag lets
                    ' later Tag.ToString calls work, and BeforeExpand replaces it by reading the
                    ' folder.
                    node.Nodes.Add("Dummy")
                    node.FirstNode.Tag = ""
                End If

            Next
        Catch ex As Exception
            ' If the folder cannot be listed, the node turns pink with the error text appended,
            ' and its files are not read.
            Error1 = True
            TopNode.BackColor = Color.LightPink
            TopNode.Text = TopNode.Text & " - " & ex.Message


        End Try
        If Not Error1 Then

            Try
                flist = System.IO.Directory.GetFiles(Loc)
                For j = 0 To UBound(flist)
                    ok = True
                    If mViewHTML Then
                        ' This is a substring test on the whole lower-cased path, so ".html" names
                        ' and any path containing ".htm" also pass.
                        ok = InStr(LCase(flist(j)), ".htm", CompareMethod.Text) > 0
                    End If
                    If ok Then
                        node = New TreeNode(Mid(flist(j), Width + 2))
                        node.Tag = "File"
                        TopNode.Nodes.Add(node)
                        NewColour = Color.AntiqueWhite
                        ' Files inside a system-coloured folder take that folder's colour, and
                        ' ColourNode is not raised for them.
                        If TopNode.BackColor.Equals(FPDirColour) Then
                            NewColour = FPDirColour
                        Else
                            RaiseEvent ColourNode(node.FullPath, NewColour)

                        End If
                        node.BackColor = NewColour

                        node.ImageIndex = 4

                        If InStr(LCase(flist(j)), ".htm", CompareMethod.Text) > 0 Then
                            node.ImageIndex = 3
                        End If

                        node.SelectedImageIndex = node.ImageIndex
                    End If

                Next
            Catch ex As Exception
                Functions.Msg.ProgErr("Web read", "Unable to read files within directory" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
            End Try

        End If


        TV.EndUpdate()
    End Sub
    ''' <summary>
    ''' E.g. with cTopDir "Invalid Directory", "Invalid Directory\a" becomes "a"; any other value is
    ''' returned unchanged.
    ''' </summary>
    Private Function GetDir(ByVal value As String) As String
        GetDir = value

        If Mid(GetDir, 1, Len(cTopDir)) = cTopDir Then
            GetDir = Mid(GetDir, Len(cTopDir) + 2)
        End If
    End Function
    Private Sub RemoveSubDirs(ByVal Tnode As TreeNode, ByVal top As TreeNode)
        Dim node As TreeNode

        For Each node In top.Nodes
            ' Tnode itself and its ancestors are walked into; every other branch is reset.
            If String.Compare(Tnode.FullPath, node.FullPath, True) = 0 OrElse Tnode.FullPath.StartsWith(node.FullPath & TV.PathSeparator, StringComparison.OrdinalIgnoreCase) Then
                RemoveSubDirs(Tnode, node)
            Else
                ' Folders already read and found empty are left as they are, file nodes are never
                ' touched, and every other node is emptied, tagged unread, given a placeholder
                ' child and collapsed.
                If Not (node.Tag.ToString = "Read" And node.GetNodeCount(False) = 0) Then
                    If node.Tag.ToString <> "File" Then
                        node.Nodes.Clear()
                        node.Tag = ""
                        node.Nodes.Add("Dummy")
                        node.FirstNode.Tag = ""
                        node.Collapse()
                    End If
                End If
            End If


        Next
    End Sub

    Public Sub WSBeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles TV.BeforeExpand
        Dim Node As TreeNode = e.Node

        ' Only unread folders are listed, so collapsing and re-expanding a read folder keeps its
        ' nodes.
        If Node.Tag.ToString = "" Then
            ReadNode(Node)
        End If

    End Sub
    Public Sub WSMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TV.MouseDown
        RaiseEvent DisplayStatusText("")
        Dim Node As TreeNode = TV.GetNodeAt(e.X, e.Y)
        Dim numhtml As Integer
        Dim files() As String
        Dim pagetitle As String
        Dim i, j As Integer
        Dim subnode As TreeNode
        Dim totalhtml As Integer


        If Not (Node Is Nothing) Then
            ' Clicking an unread folder reads it first, so its tag becomes "Read" before the
            ' Select below.
            If Node.Tag.ToString = "" Then
                ReadNode(Node)
            End If


            Select Case Node.Tag.ToString
                Case "Read"

                    ' Starting at -1 makes numhtml the upper bound of the unlinked list: with 5
                    ' page children of which 2 are unlinked, numhtml ends at 1 and the status
                    ' reads "Unlinked web pages 2 of 5", since Str gives positive numbers a
                    ' leading space.
                    numhtml = -1
                    totalhtml = 0
                    For Each subnode In Node.Nodes

                        If InStr(LCase(subnode.Text), ".htm", CompareMethod.Text) > 0 Then
                            If subnode.BackColor.Equals(NotInMenu) Then
                                numhtml += 1
                            End If
                            totalhtml += 1
                        End If
                    Next

                    j = numhtml

                    ReDim files(j)
                    If j > -1 Then

                        i = 0
                        For Each subnode In Node.Nodes

                            If InStr(LCase(subnode.Text), ".htm", CompareMethod.Text) > 0 Then
                                If subnode.BackColor.Equals(NotInMenu) Then
                                    files(i) = subnode.FullPath
                                    i += 1
                                End If
                            End If
                        Next

                        RaiseEvent DisplayStatusText("Unlinked web pages" & Str(numhtml + 1) & " of" & Str(totalhtml))

                    Else
                        RaiseEvent DisplayStatusText("No files to drag")


                    End If
                Case "File"

                    If Not Node.FullPath = "" Then

                        ReDim files(0)
                        files(0) = Node.FullPath
                        ' The status shows the file name with its page title in brackets.
                        pagetitle = GetPageTitle(files(0))
                        RaiseEvent DisplayStatusText(Node.Text & " [" & pagetitle & "]")

                    End If

            End Select

            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Right-clicking selects the node first, so the menu handlers act on the clicked
                ' node; the selection also runs Display.
                Node.TreeView.SelectedNode = Node

                ContextMenuTV.Show(TV, New Point(e.X, e.Y))
            End If
        End If

    End Sub
    Private Sub TV_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TV.ItemDrag
        Dim Node As TreeNode = e.Item

        If Not (Node Is Nothing) Then
            DragStart(Node)
        End If
    End Sub

    ''' <summary>
    ''' Drag data is a FileDrop list of full disk paths: for a folder, its unlinked pages, i.e. page
    ''' children coloured exactly NotInMenu; for a file, just that file.
    ''' </summary>
    Private Sub DragStart(ByVal Node As TreeNode)
        Dim objdrag As DataObject = New DataObject
        Dim subnode As TreeNode
        Dim files() As String
        Dim i, j As Integer
        Dim totalhtml As Integer


        If Node Is Nothing Then

            Exit Sub
        End If

        ' An unread folder is read first so its page children exist to be counted.
        If Node.Tag.ToString = "" Then
            ReadNode(Node)
        End If

        Select Case Node.Tag.ToString
            Case "Read"
                j = -1
                totalhtml = 0
                For Each subnode In Node.Nodes

                    If InStr(LCase(subnode.Text), ".htm", CompareMethod.Text) > 0 Then
                        If subnode.BackColor.Equals(NotInMenu) Then
                            j += 1
                        End If
                        totalhtml += 1
                    End If
                Next

                ' i is the upper bound of the list, -1 when no page is unlinked, so ReDim
                ' files(-1) gives an empty array and nothing is dragged.
                i = j

                ReDim files(i)
                If i > -1 Then

                    j = 0
                    For Each subnode In Node.Nodes

                        If InStr(LCase(subnode.Text), ".htm", CompareMethod.Text) > 0 Then
                            If subnode.BackColor.Equals(NotInMenu) Then
                                files(j) = subnode.FullPath
                                j += 1
                            End If
                        End If
                    Next
                    RaiseEvent DisplayStatusText("Unlinked web pages" & Str(i + 1) & " of" & Str(totalhtml))


                    ' The True argument lets the data be converted to other formats; DoDragDrop
                    ' returns only when the drop ends.
                    objdrag.SetData(DataFormats.FileDrop, True, files)
                    TV.DoDragDrop(objdrag, DragDropEffects.Copy Or DragDropEffects.Move)

                Else
                    RaiseEvent DisplayStatusText("No files to drag")


                End If
            Case "File"

                If Not Node.FullPath = "" Then
                    ReDim files(0)
                    files(0) = Node.FullPath

                    RaiseEvent DisplayStatusText(Node.Text)
                    objdrag.SetData(DataFormats.FileDrop, True, files)
                    TV.DoDragDrop(objdrag, DragDropEffects.Copy Or DragDropEffects.Move)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Called with no arguments it starts at the top node and recurses through all loaded children;
    ''' nodes under unread folders are only placeholders and are not visited.
    ''' </summary>
    Public Sub ReColour(Optional ByVal First As Boolean = True, Optional ByVal NextNode As TreeNode = Nothing)
        Dim Node As TreeNode
        Dim NewColour As Color

        Dim Nodes As TreeNode


        If First Then
            Nodes = TV.Nodes(0)
        Else
            Nodes = NextNode
        End If

        For Each Node In Nodes.Nodes
            If Node.Tag.ToString = "File" Then
                ' Every file here goes through ColourNode starting from AntiqueWhite, including
                ' files in system folders, which ReadNode colours with FPDirColour instead.
                NewColour = Color.AntiqueWhite

                RaiseEvent ColourNode(Node.FullPath, NewColour)

                Node.BackColor = NewColour

            End If
            If Node.GetNodeCount(False) > 0 Then
                ReColour(False, Node)
            End If

        Next

    End Sub
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WebTree))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        '''
        '''ImageList1
        '''
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent

    End Sub

    Private Sub PopUpView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopUpView.Click
        Dim Node As TreeNode

        If Not (TV.SelectedNode Is Nothing) Then
            Node = TV.SelectedNode
            ' Passes the full disk path of whatever is selected, folder or file; the host decides
            ' how to view it.
            RaiseEvent ViewPage(Node.FullPath)
        End If
    End Sub

    Private Sub PopUpDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopUpDelete.Click
        Dim Node As TreeNode
        Dim File As String
        Dim error1 As Exception

        If Not (TV.SelectedNode Is Nothing) Then
            Node = TV.SelectedNode
            ' Confirmation is asked only when the ConfirmDelete setting is on.
            If OnOffIndicator.OnOffValue("ConfirmDelete") Then
                If MsgBox("Do you wish to delete file - " & Node.Text, MsgBoxStyle.OkCancel, "Confirm Delete") = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If

            File = Node.FullPath
            Try
                ' A folder path makes File.Delete throw, so folders go to the error branch; the
                ' node is removed only after the delete call returns.
                System.IO.File.Delete(File)
                RaiseEvent DisplayStatusText("File deleted [" & Node.Text & "]")

                Node.Remove()

                Beep()
            Catch error1
                Functions.Msg.FileErr("Delete file", "Unable to delete file", error1)
            End Try

        End If
    End Sub
    Private Sub PopUpEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopUpEdit.Click
        Dim File As String
        Dim proc As New Process()
        Dim start As New ProcessStartInfo()
        Dim Error1 As Exception

        If Not (TV.SelectedNode Is Nothing) Then
            File = TV.SelectedNode.FullPath
            ' File.Exists is false for folders, so Edit works only on files.
            If System.IO.File.Exists(File) Then

                Try
                    ProgServices.MouseHourGlass()
                    start.FileName = File
                    start.Verb = "Edit"
                    RaiseEvent DisplayStatusText("Loading Editor for file: " & TV.SelectedNode.Text)
                    ' The "Edit" verb opens the file with the program registered to edit its type.
                    ShellVerbs.EditVerb.Start(start)
                    ProgServices.MouseNormal()

                Catch Error1
                    ProgServices.MouseNormal()
                    Functions.Msg.FileErr("Edit File", "Error occured trying to invoke another application", Error1)

                End Try
            End If
        End If

    End Sub
    Private Sub PopUpRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopUpRename.Click
        MsgBox("Not implemented")
    End Sub
    Private Sub WebTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TV.DoubleClick
        PopUpView.PerformClick()
    End Sub
    Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        ' Runs on every selection, including those made in code by ReadSubDir, FindSubDir and
        ' right-clicks.
        Display()
    End Sub
    Public Sub DisplayPage(ByVal URL As String)
        ' Nothing is navigated while the browser is hidden.
        If mAxWebBrowser1.Visible Then

            If CanBrowse(URL) Then

                ' Any bookmark part is removed before navigating.
                URL = dtURL.RemoveBookmark(URL)

                mAxWebBrowser1.Navigate(URL)

            Else
                ' Files that cannot be previewed show the blank page instead of the previous one.
                mAxWebBrowser1.Navigate(BlankHTML)
            End If
        End If
    End Sub

    Private m_BrowseALLFiles As Boolean = False
    Public WriteOnly Property BrowseALLFiles() As Boolean

        Set(ByVal Value As Boolean)
            m_BrowseALLFiles = Value
        End Set
    End Property

    Private Function CanBrowse(ByVal url As String) As Boolean
        Dim Val As Boolean

        ' This is called from DisplayPage
        ' ... it becomes a one stop shop for filtering the urls that will
        '     be displayed in the preview Window

        Val = True
        ' With BrowseALLFiles set every URL passes; otherwise external URLs always pass, local
        ' ones pass by extension, and anything else passes only if it is a directory.
        If Not m_BrowseALLFiles Then
            ' ... Filter out the data 

            ' Filter out external urls 
            Dim Furl As New dtURL("")

            Furl.FullURL = url


            Select Case Furl.External
                Case False
                    ' Select All Others 

                    Select Case LCase(Furl.Extension)
                        Case ".htm" : Val = True
                        Case ".html" : Val = True
                        Case ".gif" : Val = True
                        Case ".jpg" : Val = True
                        Case ".jpeg" : Val = True
                        Case ".xml" : Val = True
                        Case ".xsd" : Val = True
                        Case ".xsl" : Val = True
                        Case Else
                            ' E.g. "C:\Site\a.css" is local with extension ".css", not a
                            ' directory, so the result is False and DisplayPage shows the blank
                            ' page.
                            Dim FF As New dtFile(url)

                            Select Case FF.isDirectory
                                Case True : Val = True
                                Case Else : Val = False
                            End Select
                    End Select
                Case True
                    Val = True
            End Select
        End If

        CanBrowse = Val

        ' The status text is set on every call, whichever way it goes.
        If Not Val Then
            RaiseEvent DisplayStatusText("Unable to Preview in Browser")
        Else
            RaiseEvent DisplayStatusText(url & " - Preview")

        End If

    End Function


    Public Sub Display()
        Dim File As String

        ' With no selection the blank page is shown in every mode but TreeOnly.
        If (TV.SelectedNode Is Nothing) Then
            RaiseEvent DisplayStatusText("No file selected")

            File = BlankHTML

            Select Case mDisplayMode
                Case DisplayMode.TreeOnly
                Case Else
                    DisplayPage(File)
            End Select
            Exit Sub
        End If


        File = TV.SelectedNode.FullPath
        Select Case mDisplayMode
            Case DisplayMode.TreeOnly
            Case DisplayMode.Statistics
                DisplayDetails(File)
            Case DisplayMode.PreView, DisplayMode.PreViewOnly
                DisplayPage(File)
            Case DisplayMode.Source
                DisplaySource(File, galnoRo.HTMLParser.ParseAction.HTML)
            Case DisplayMode.Links
                DisplaySource(File, galnoRo.HTMLParser.ParseAction.Links)
        End Select


    End Sub
    Private Function DisplayDetails(ByVal File As String) As String

        ' The panel's old property controls are cleared before the new file is loaded.
        mFile.ClearPropertiesMenu(mPanel)


        mFile.Value = File ' file

        ' An epEnd control is added to the panel before the property controls are built.
        mPanel.Controls.Add(New epEnd)

        mFile.CreatePropertiesMenu(mPanel)

    End Function
    ''' <summary>
    ''' Parses the file on ParserThread with galnoRo's HTMLParser: the HTML action colours the
    ''' source and Links gathers the links. Each call makes a new parser, so one still running is
    ''' left alone and only the latest, Parser, reaches Parser_FinishedParsing.
    ''' </summary>
    Private Sub DisplaySource(ByVal File As String, ByVal Action As galnoRo.HTMLParser.ParseAction)
        CurrentURL = File
        CurrentAction = Action
        mRichText.Text = ""
        If Not System.IO.File.Exists(File) Then Exit Sub

        Dim P As New galnoRo.HTMLParser
        ' The event comes on the parser's thread; the result is shown on the UI thread.
        AddHandler P.FinishedParsing, Sub(URL As String) If mRichText.IsHandleCreated Then mRichText.BeginInvoke(New MethodInvoker( _
            Sub()
                If P Is Parser Then Parser_FinishedParsing(URL) Else mNoParsing -= 1
            End Sub))
        Parser = P
        P.SetString(System.IO.File.ReadAllText(File), File, Action)
        mNoParsing += 1
        ParserThread = New Thread(AddressOf P.Parse)
        ParserThread.IsBackground = True
        ParserThread.Start()
    End Sub
    Private Sub Parser_FinishedParsing(ByVal URL As String)
        mNoParsing -= 1

        RaiseEvent DisplayStatusText(URL)

        ' Results for a file that is no longer current are dropped, so a slow parse cannot
        ' overwrite a newer one.
        If CurrentURL = URL Then
            Try

                ' The result is applied according to the current mode: RTF for Source, plain link
                ' text for Links; any error while applying it is ignored.
                Select Case mDisplayMode
                    Case DisplayMode.Source

                        mRichText.Rtf = Parser.RTF
                    Case DisplayMode.Links
                        mRichText.Text = Parser.Links

                End Select
            Catch
            End Try
        End If

    End Sub
End Class
