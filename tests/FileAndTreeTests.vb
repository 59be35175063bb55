' Tests open, edit, save and reopen menu designs by clicking the main window's menus through
' Click, with TreeOf fetching the design tree from the window's MDI children. Each window test
' creates a BoxCloser in the same Using as frmMain, so the modal windows the program opens are
' answered from the timer while the click that opened them waits, and the Shown list gives the
' number to assert on. SampleSite gives a test its own folder from NewFolder with a copy of the
' shipped design. Outline and Settings flatten the tree and its properties into strings, so a
' whole design can be compared before and after a save, an undo or a redo.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports MenuDesigner
Imports MenuDesigner.ixberoThisApp

''' <summary>
''' Menu design files (File menu) and the tree commands, driven through the main window as a user
''' drives them, or through MenuTree as frmMain builds it.
''' </summary>
Public Class FileAndTreeTests
    Inherits ProgramSetup

    ''' <summary>
    ''' Answers each modal window the program opens as a user would (Cancel, No, Close or OK) and
    ''' counts them; the tip of the day is closed without being counted.
    ''' </summary>
    Private Class BoxCloser
        Inherits System.Windows.Forms.Timer
        ''' <summary>
        ''' Titles of the modal windows in the order seen; a window that is still open at the next
        ''' tick is added again.
        ''' </summary>
        Public Shown As New List(Of String)
        ''' <summary>The new-menu wizard's entries (name, value, ...), or a name for a save dialog.</summary>
        Public Wizard() As Object, SaveAs As String
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread, including inside the message loop of
        ''' ShowDialog or a message box, so it can answer a window while the menu click that opened
        ''' it has not returned.
        ''' </summary>
        Public Sub New()
            Interval = 100
            Start()
        End Sub
        ''' <summary>
        ''' Each tick handles at most one modal window: every branch below ends in Return, which
        ''' also stops the For Each before closing a form changes Application.OpenForms.
        ''' </summary>
        Protected Overrides Sub OnTick(ByVal e As EventArgs)
            For Each F As Form In Application.OpenForms
                If F.Modal Then
                    ' The tip of the day is still answered below but left out of Shown, so the
                    ' counts do not depend on whether it appears at start-up.
                    If Not TypeOf F Is quadaRa.TipOfTheDay Then Shown.Add(F.Text)
                    If F.GetType.Name = "NewWizard" AndAlso Wizard IsNot Nothing Then
                        For i As Integer = 0 To Wizard.Length - 1 Step 2
                            ' Wizard holds pairs, each a non-public instance property of the
                            ' wizard and its value; {"ImageDir", "images"} sets ImageDir to
                            ' "images". An odd-length array would read past its end at i + 1.
                            F.GetType.GetProperty(Wizard(i), BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(F, Wizard(i + 1), Nothing)
                        Next
                        ' Cleared before the pages are stepped through, so the pairs are applied
                        ' only once even if the wizard is still open at the next tick.
                        Wizard = Nothing
                        Dim NextButton As Button = F.Controls.OfType(Of Button).First(Function(B) B.Text = "Next >")
                        ' Next > is pressed eight times to go through the pages; First throws when
                        ' no button has exactly that text.
                        For i As Integer = 1 To 8
                            NextButton.PerformClick()
                        Next
                    End If
                    ' With SaveAs set, a modal window holding a combo box is taken to be the save
                    ' dialog, its DropDown-style combo the name field; clearing SaveAs means a
                    ' later save dialog gets Cancel instead.
                    If SaveAs IsNot Nothing AndAlso F.Controls.OfType(Of ComboBox).Any Then
                        F.Controls.OfType(Of ComboBox).First(Function(C) C.DropDownStyle = ComboBoxStyle.DropDown).Text = SaveAs
                        SaveAs = Nothing
                        ' The & is stripped from the button text so that "&Save" matches too.
                        F.Controls.OfType(Of Button).First(Function(B) B.Text.Replace("&", "") = "Save").PerformClick()
                        Return
                    End If
                    ' Answers are tried in this order, so a window with both Cancel and OK gets
                    ' Cancel and a question offering No and Yes gets No; only buttons placed
                    ' directly on the form are seen.
                    For Each Answer As String In New String() {"Cancel", "No", "Close", "OK", "Finish"}
                        For Each C As Control In F.Controls
                            If TypeOf C Is Button AndAlso C.Text = Answer Then
                                CType(C, Button).PerformClick()
                                Return
                            End If
                        Next
                    Next
                    ' A modal window with none of these buttons is simply closed.
                    F.Close()
                    Return
                End If
            Next
        End Sub
    End Class

    ''' <summary>A site folder holding a copy of the shipped sample design and two pages.</summary>
    Private Shared Function SampleSite() As String
        Dim Site As String = NewFolder()
        ' The design is copied in as MENU.html. The news page puts line breaks inside its title,
        ' and the drop test expects the title read as "Latest News".
        System.IO.File.Copy(quadaRa.Functions.File.AppPath & "/help/SAMPLE_MENU.html", Site & "/MENU.html")
        System.IO.File.WriteAllText(Site & "/about.html", "<html><head><title>About Us</title></head></html>")
        System.IO.File.WriteAllText(Site & "/news.html", "<html><head>" & vbCrLf & "<title>" & vbCrLf & "Latest News</title></head></html>")
        Return Site
    End Function

    ''' <summary>Clicks the main window's menu item found by the texts along its path.</summary>
    Private Shared Sub Click(ByVal Main As Form, ByVal ParamArray Path() As String)
        Dim Items As Menu.MenuItemCollection = Main.Menu.MenuItems
        Dim Found As MenuItem = Nothing
        ' Each name is looked for among the items of the level above, with & removed so "File"
        ' matches "&File"; when two items share a text the last one wins. Recent-file entries are
        ' found by their text, which is the file's path.
        For Each Name As String In Path
            Found = Nothing
            For Each Item As MenuItem In Items
                If Item.Text.Replace("&", "") = Name Then Found = Item
            Next
            ' A missing item fails the test here instead of throwing later on Nothing.
            Assert.NotNull(Found)
            Items = Found.MenuItems
        Next
        Found.PerformClick()
    End Sub

    ''' <summary>The design tree in the main window, Nothing when no design is open.</summary>
    Private Shared Function TreeOf(ByVal Main As Form) As MenuTree
        For Each Child As Form In Main.MdiChildren
            ' Only a design window whose panel holds a control counts, and the tree is taken to be
            ' that panel's first control; after File > Close none is found.
            If TypeOf Child Is frmMenuDesign AndAlso CType(Child, frmMenuDesign).Panel.Controls.Count > 0 Then
                Return CType(CType(Child, frmMenuDesign).Panel.Controls(0), MenuTree)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Every node with its type, texts and flags, as the menu file keeps them.</summary>
    Private Shared Function Outline(ByVal Node As MenuNode) As String
        ' A page with no children gives "Page:About|about.html|_blank|Who we are|" followed by its
        ' four flags written as True or False, the colour's ARGB number and "()"; the nested
        ' brackets put the shape of the tree into the string, so a move changes it even when every
        ' node keeps its fields.
        Dim S As String = Node.NodeType.ToString & ":" & Node.Title & "|" & Node.Url & "|" & Node.Target & "|" & _
            Node.MouseOverText & "|" & Node.NewFlag & Node.Bold & Node.Italic & Node.ExcludedFromMenu & Node.Colour.ToArgb & "("
        For Each Child As MenuNode In Node.Nodes
            S &= Outline(Child)
        Next
        Return S & ")"
    End Function

    Private Shared Function Find(ByVal Node As MenuNode, ByVal Title As String) As MenuNode
        ' Depth first, a node before its children, so the first match in that order is returned;
        ' Nothing when no node has the title.
        If Node.Title = Title Then Return Node
        For Each Child As MenuNode In Node.Nodes
            Find = Find(Child, Title)
            If Find IsNot Nothing Then Return Find
        Next
        Return Nothing
    End Function

    Private Shared Function Settings(ByVal Tree As MenuTree) As String
        ' Properties and style values joined with "|" so that one Assert.Equal checks them all
        ' after the design is reopened.
        With Tree.MenuProperties
            Settings = .WebDirectory & "|" & .GenMenuFileName & "|" & .MainPage & "|" & .BannerPage & "|" & .WantBannerPage & "|" & .StatusBar & "|" & _
                .Prefix & "|" & .Suffix & "|" & .HeadHTML & "|" & .CompressionOn & "|" & .WebImageDirectory
        End With
        With Tree.MenuStyle
            Settings &= "|" & .MenuStyleNo & "|" & .BannerSize & "|" & .ColourBackgroundHEX & "|" & .FrameSetSpacing
        End With
    End Function

    <Fact>
    Public Sub SavedMenuOpensAgainFromTheRecentList()
        Dim Site As String = SampleSite()
        Dim File As String = Site & "/MENU.html"
        ' Passing the file to frmMain opens it at start-up, as opening from the command line does.
        Using Boxes As New BoxCloser, Main As New frmMain(File)
            Main.Show()
            Dim Tree As MenuTree = TreeOf(Main)
            Tree.SelectedNode = Tree.RootNode
            ' The test goes on to use SelectedNode as the new folder, then after Insert Page and
            ' Move Right as the new page inside it.
            Click(Main, "Insert", "Folder")
            CType(Tree.SelectedNode, MenuNode).Title = "Extras"
            Click(Main, "Insert", "Page")
            Click(Main, "Edit", "Move", "Right")
            Dim Page As MenuNode = Tree.SelectedNode
            Page.Title = "About"
            Page.Url = "about.html"
            Page.Target = "_blank"
            Page.MouseOverText = "Who we are"
            Page.NewFlag = True
            Page.Bold = True
            Page.Colour = Color.Red
            Page.ExcludedFromMenu = True
            Tree.MenuProperties.StatusBar = "Our site"
            Tree.MenuProperties.Prefix = "<p>Start</p>"
            Tree.MenuProperties.WantBannerPage = True
            Tree.MenuProperties.BannerPage = "news.html"
            Tree.MenuProperties.CompressionOn = True
            Tree.MenuStyle.MenuStyleNo = 3
            Tree.MenuStyle.BannerSize = 20
            Tree.MenuStyle.BackgroundColour = Color.Yellow
            ' Snapshot of the design taken before saving, to compare with the design read back
            ' from the file.
            Dim Saved As String = Outline(Tree.RootNode) & Settings(Tree)

            ' a changed design asks to be saved before it closes; Cancel keeps it open
            Click(Main, "File", "Close")
            ' The one window is the question about saving the changes; BoxCloser answers Cancel.
            Assert.Equal(1, Boxes.Shown.Count)
            Assert.Same(Tree, TreeOf(Main))
            Assert.True(Main.Menu.MenuItems(0).MenuItems(5).Enabled) ' Save, during the trial
            Click(Main, "File", "Save")
            Click(Main, "File", "Close")
            ' Once saved, Close asks nothing and the design window goes.
            Assert.Null(TreeOf(Main))

            ' The recent list shows the path with backslashes, so the entry is found by that form
            ' of the name.
            Click(Main, "File", File.Replace("/", "\"))
            Assert.Equal(Saved, Outline(TreeOf(Main).RootNode) & Settings(TreeOf(Main)))
            ' Still one window: saving, closing and reopening asked nothing more.
            Assert.Equal(1, Boxes.Shown.Count)
            Click(Main, "File", "Close")
        End Using
    End Sub

    ''' <summary>
    ''' A new design from the wizard keeps its banner; once saved under a name it is listed as
    ''' recent. Cancel at the warning for a name outside the web site leaves the file, the name and
    ''' the unsaved state as they were.
    ''' </summary>
    <Fact>
    Public Sub NewDesignIsSavedWithItsBannerAndListedAsRecent()
        Dim Site As String = SampleSite()
        ' Backslash form, which is how the design's FileName and the recent list give the name.
        Dim File As String = Site.Replace("/", "\") & "\NEW.html"
        System.IO.Directory.CreateDirectory(Site & "/images")
        Using Boxes As New BoxCloser, Main As New frmMain()
            Main.Show()
            ' Names of the wizard's non-public properties with their values, set by BoxCloser once
            ' the wizard opens.
            Boxes.Wizard = New Object() {"WebSite", Site.Replace("/", "\") & "\", "ImageDir", "images", "GenFileName", "index.html", _
                "Banner", True, "BannerPage", "news.html", "MainPage", "about.html"}
            Click(Main, "File", "New...")
            Dim Tree As MenuTree = TreeOf(Main)
            Assert.True(Tree.HasBanner)
            ' A design that has no name yet makes Save open the save dialog, so the name is set
            ' for BoxCloser first.
            Boxes.SaveAs = Site & "/NEW.html"
            Click(Main, "File", "Save")
            Assert.Equal(File, Tree.FileName)
            Assert.True(Main.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem).Any(Function(I) I.Visible AndAlso I.Text = File))
            ' The write time is kept so the end of the test can show the later, refused saves did
            ' not write the file.
            Dim Saved As Date = System.IO.File.GetLastWriteTimeUtc(File)

            Tree.MenuProperties.StatusBar = "Changed"
            ' Marks the design as having unsaved changes, which the end of the test expects to
            ' find still set.
            quadaRa.ProgServices.HasChanged()
            ' OUT.html lies in a new folder outside the web site, so Save As warns and BoxCloser
            ' cancels; moving WebDirectory then puts the file itself outside the site, so Save
            ' warns and is cancelled too.
            Boxes.SaveAs = NewFolder() & "/OUT.html"
            Dim Count As Integer = Boxes.Shown.Count
            Click(Main, "File", "Save As...")
            Tree.MenuProperties.WebDirectory = NewFolder()
            Click(Main, "File", "Save")
            ' One save dialog plus one warning for each of the two saves.
            Assert.Equal(Count + 3, Boxes.Shown.Count) ' the save dialog and a warning for each save
            Assert.Equal(File, Tree.FileName)
            Assert.True(quadaRa.ProgServices.HasItChanged())
            Assert.Equal(Saved, System.IO.File.GetLastWriteTimeUtc(File))
            Click(Main, "File", "Close")
        End Using
    End Sub

    Private Shared Function Editor(ByVal Parent As Control, ByVal Label As String) As quadaRa.epPanel
        ' Searches the whole control tree depth first, since the editors sit inside nested
        ' containers of the properties window.
        For Each C As Control In Parent.Controls
            If TypeOf C Is quadaRa.epPanel AndAlso CType(C, quadaRa.epPanel).LabelText = Label Then Return CType(C, quadaRa.epPanel)
            Editor = Editor(C, Label)
            If Editor IsNot Nothing Then Return Editor
        Next
        Return Nothing
    End Function

    ''' <summary>Edit > Cut, Copy and Paste act on the selected text of the focused property field.</summary>
    <Fact>
    Public Sub EditMenuCutsCopiesAndPastesTheFocusedField()
        Using Boxes As New BoxCloser, Main As New frmMain()
            Main.Show()
            Click(Main, "File", "Open Sample")
            Dim Props As Form = Main.MdiChildren.First(Function(F) TypeOf F Is frmProperties)
            Props.Activate()
            Dim Field As TextBoxBase = Editor(Props, "No of backup copies").PanelRight.Controls.OfType(Of TextBoxBase).First
            Dim Value As String = Field.Text
            Field.Focus()
            Field.SelectAll()
            ' The clipboard is set to something else first, so the next assertion proves that Copy
            ' wrote the field's text.
            Clipboard.SetText("x")
            Click(Main, "Edit", "Copy")
            Assert.Equal(Value, Clipboard.GetText())
            Click(Main, "Edit", "Cut")
            ' The whole text was selected, so Cut leaves the field empty.
            Assert.Equal("", Field.Text)
            Click(Main, "Edit", "Paste")
            Assert.Equal(Value, Field.Text)
            Click(Main, "File", "Close")
        End Using
    End Sub

    <Fact>
    Public Sub OpenSampleShowsTheShippedDesign()
        Using Boxes As New BoxCloser, Main As New frmMain()
            Main.Show()
            Click(Main, "File", "Open Sample")
            Dim Tree As MenuTree = TreeOf(Main)
            Assert.Empty(Boxes.Shown)
            ' The sample is opened where it ships, with its web directory as the help folder in
            ' backslash form with a trailing backslash.
            Assert.Equal(quadaRa.Functions.File.AppPath.Replace("/", "\") & "\help\", Tree.MenuProperties.WebDirectory)
            Assert.Equal("Menu Settings", Find(Tree.RootNode, "Menu Style").Parent.Text)
            ' GetNodeCount(True) counts every node below the root at all depths, not the root
            ' itself.
            Assert.Equal(6, Tree.RootNode.GetNodeCount(True))
            Click(Main, "File", "Close")
        End Using
    End Sub

    <Fact>
    Public Sub OpeningAFileThatIsNoMenuDesignIsRefused()
        Dim Site As String = SampleSite()
        Using Boxes As New BoxCloser, Main As New frmMain(Site & "/about.html")
            Main.Show()
            Assert.Null(TreeOf(Main))
            ' The one window is the notice that the file is not a menu design.
            Assert.Equal(1, Boxes.Shown.Count)
            ' The refused file must not be added to the recent list.
            Assert.DoesNotContain(Main.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem), Function(I) I.Visible AndAlso I.Text.EndsWith("about.html"))
        End Using
    End Sub

    ''' <summary>
    ''' A page another tool renamed, with the link in the design file's list, is renamed in the
    ''' tree when the design opens, and the changed links are listed.
    ''' </summary>
    <Fact>
    Public Sub OpeningFollowsLinksRenamedInTheDesignFile()
        Dim Site As String = SampleSite()
        Dim Text As String = System.IO.File.ReadAllText(Site & "/MENU.html")
        ' A web tool may also write a link in another form, which is passed over.
        System.IO.File.WriteAllText(Site & "/MENU.html", Text.Replace("<a href=""indexmenustyle.htm"">", "<a href=""style/colours.htm"">") _
            .Replace("<a href=""indexfilenew.htm"">", "<a href=""indexfilenew.htm"" >"))
        Using Boxes As New BoxCloser, Main As New frmMain(Site & "/MENU.html")
            Main.Show()
            Assert.Equal("style/colours.htm", Find(TreeOf(Main).RootNode, "Menu Style").Url)
            ' The one window lists the links that changed.
            Assert.Equal(1, Boxes.Shown.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SavingKeepsTheNumberOfBackups()
        Dim File As String = NewFolder() & "/MENU.html"
        Dim Program As String = quadaRa.ProgServices.ProgramName
        Dim Kept As String = quadaRa.Config.GetSetting(Program, "apiBackup", "No")
        ' The backup count is set to 2 only while FileIO is built and restored straight after, so
        ' the asserts show the count is read when FileIO is constructed.
        quadaRa.Config.SaveSetting(Program, "apiBackup", "No", "2")
        Dim Design As New quadaRa.IO.FileIO()
        quadaRa.Config.SaveSetting(Program, "apiBackup", "No", Kept)
        System.IO.File.WriteAllText(File, "1")
        Design.OpenRecentFile(File)
        ' Between saves the file is overwritten by hand; the asserts expect each save to shift the
        ' older copies along, so after three saves .bak1 holds "3", .bak2 holds "2" and "1" is
        ' gone.
        For Each Text As String In New String() {"2", "3", "4"}
            Assert.True(Design.FileSave("Menu Design", "htm", "html"))
            System.IO.File.WriteAllText(File, Text)
        Next
        Assert.Equal("4", System.IO.File.ReadAllText(File))
        Assert.Equal("3", System.IO.File.ReadAllText(File & ".bak1"))
        Assert.Equal("2", System.IO.File.ReadAllText(File & ".bak2"))
        Assert.False(System.IO.File.Exists(File & ".bak3"))
    End Sub

    ''' <summary>
    ''' Each command changes the tree and Undo gives back the tree before it; Redo gives back the
    ''' tree after the last one.
    ''' </summary>
    <Fact>
    Public Sub EditCommandsAreUndoneAndRedone()
        Dim Site As String = SampleSite()
        ' Each row names the node to select by title, then the menu path of the command.
        Dim Steps()() As String = { _
            New String() {"Menu", "Edit", "Add", "Page"}, _
            New String() {"Menu", "Edit", "Add", "Folder"}, _
            New String() {"Node Properties", "Edit", "Move", "Up"}, _
            New String() {"Node Properties", "Edit", "Move", "Right"}, _
            New String() {"Menu Style", "Edit", "Move", "Left"}, _
            New String() {"Menu Settings", "Insert", "Folder"}, _
            New String() {"Node Properties", "Edit", "Convert F<>P"}, _
            New String() {"Node Properties", "Edit", "Exclude from Menu"}, _
            New String() {"Menu", "Edit", "Reset New Flags"}, _
            New String() {"Menu", "Edit", "Sort Folder", "Descending"}, _
            New String() {"Node Properties", "Edit", "Delete"}}
        Using Boxes As New BoxCloser, Main As New frmMain(Site & "/MENU.html")
            Main.Show()
            Dim Tree As MenuTree = TreeOf(Main)
            Dim Before As String = Nothing, After As String = Nothing
            ' Off so the Delete step asks nothing and BoxCloser's count stays at the one window
            ' expected.
            quadaRa.OnOffIndicator.OnOffValue("ConfirmDelete") = False
            For Each Command() As String In Steps
                Tree.SelectedNode = Find(Tree.RootNode, Command(0))
                Before = Outline(Tree.RootNode)
                ' Skip(1) drops the node title, leaving the menu path.
                Click(Main, Command.Skip(1).ToArray())
                After = Outline(Tree.RootNode)
                ' A command that left the tree as it was would make the Undo check below prove
                ' nothing.
                Assert.NotEqual(Before, After)
                Click(Main, "Edit", "Undo")
                Assert.Equal(Before, Outline(Tree.RootNode))
            Next
            ' After the last Undo, Redo must bring back the tree as the last command, Delete, left
            ' it.
            Click(Main, "Edit", "Redo")
            Assert.Equal(After, Outline(Tree.RootNode))
            ' Reset New Flags shows the number of flags it reset, the only window in the loop.
            Assert.Equal(1, Boxes.Shown.Count) ' the count of new flags reset

            ' the Properties window counts the pages
            Dim Pages As quadaRa.epStatus = Editor(Main.MdiChildren.OfType(Of frmProperties)().First, "No of Pages")
            ' The Properties window's page count after the commands, redo included.
            Assert.Equal("3", Pages.TypeObject.ToString)

            ' with Confirm Delete on, No keeps the page
            quadaRa.OnOffIndicator.OnOffValue("ConfirmDelete") = True
            Tree.SelectedNode = Find(Tree.RootNode, "Menu Style")
            Dim Kept As String = Outline(Tree.RootNode)
            ' With confirmation on, Delete asks; BoxCloser answers No (or Cancel if offered), so
            ' the page stays and a second window is counted.
            Click(Main, "Edit", "Delete")
            Assert.Equal(Kept, Outline(Tree.RootNode))
            Assert.Equal(2, Boxes.Shown.Count)
            quadaRa.OnOffIndicator.OnOffValue("ConfirmDelete") = False
            Click(Main, "File", "Save")
            Click(Main, "File", "Close")
        End Using
    End Sub

    ''' <summary>
    ''' Files dropped on the tree become pages titled from their pages; on a folder with Drop into
    ''' folders they go inside it.
    ''' </summary>
    <Fact>
    Public Sub DroppedFilesBecomePagesWithTheirTitles()
        Dim Site As String = SampleSite()
        Dim Dir As String = Site.Replace("/", "\") & "\"
        Using Boxes As New BoxCloser, Main As New frmMain(Site & "/MENU.html")
            Main.Show()
            Dim Tree As MenuTree = TreeOf(Main)
            ' Nothing as the target drops at the end of the root; the title is read from the
            ' page's title element.
            Tree.DropAtPoint(Nothing, New String() {Dir & "about.html"}, False)
            Dim Page As MenuNode = Tree.RootNode.LastNode
            Assert.Equal("about.html", Page.Url)
            Assert.Equal("About Us", Page.Title)

            Dim Folder As MenuNode = Find(Tree.RootNode, "Menu Settings")
            Tree.DropIntoFolders = True
            ' With Drop into Folders on, both files go inside the folder; news.html lands at index
            ' 2 and the folder ends with four children.
            Tree.DropAtPoint(Folder, New String() {Dir & "news.html", Dir & "about.html"}, False)
            Assert.Equal("Latest News", Folder.Nodes(2).Text)
            Assert.Equal(4, Folder.Nodes.Count)
            ' A folder dragged into its own branch stays where it is, branch and all.
            GetType(MenuTree).GetField("DragNode", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Tree, Folder)
            ' The target is the folder's own first child, so the folder must stay in the tree with
            ' its four children.
            Tree.DragMenuNode(CType(Folder.Nodes(0), MenuNode), False)
            Assert.Same(Tree, Folder.TreeView)
            Assert.Equal(4, Folder.Nodes.Count)
            Assert.Empty(Boxes.Shown)
            Click(Main, "File", "Save")
            Click(Main, "File", "Close")
        End Using
    End Sub

    ''' <summary>
    ''' View > Text and View > Symbol change what every node shows; Reset gives back titles.
    ''' </summary>
    <Fact>
    Public Sub ViewModesChangeWhatTheNodesShow()
        Dim Site As String = SampleSite()
        Using Boxes As New BoxCloser, Main As New frmMain(Site & "/MENU.html")
            Main.Show()
            Dim Tree As MenuTree = TreeOf(Main)
            Dim Page As MenuNode = Find(Tree.RootNode, "Menu Style")
            Click(Main, "View", "Text", "URL")
            ' In URL view the node text is "URL=" followed by its link.
            Assert.Equal("URL=indexmenustyle.htm", Page.Text)
            Click(Main, "View", "Symbol", "New Flag")
            Assert.Equal(Tree.UserImageList.IndexOf(quadaRa.Functions.File.AppPath & "\images\z_new_small_grey.gif"), Page.ImageIndex)
            ' IndexOf gives -1 when the image is not in the list, which would also equal an unset
            ' ImageIndex, so the image must be found.
            Assert.NotEqual(-1, Page.ImageIndex)
            Click(Main, "View", "Reset")
            Assert.Equal("Menu Style", Page.Text)
            Click(Main, "View", "Nodes", "Expand")
            Assert.True(Page.Parent.IsExpanded)
            Click(Main, "View", "Nodes", "Contract")
            Assert.False(Page.Parent.IsExpanded)
            ' The image name is given relative to the site folder, so the file is copied there
            ' first; an empty name removes the tree's background.
            System.IO.File.Copy(quadaRa.Functions.File.AppPath & "/images/doc1.gif", Site & "/back.gif")
            Tree.MenuStyle.BackGroundImage = "back.gif"
            Assert.NotNull(Tree.BackgroundImage)
            Tree.MenuStyle.BackGroundImage = ""
            Assert.Null(Tree.BackgroundImage)
            Click(Main, "File", "Close")
        End Using
    End Sub

    ''' <summary>
    ''' File > Generate writes the menu page from the style's template, with a script line for
    ''' every node of the tree.
    ''' </summary>
    <Fact>
    Public Sub GenerateWritesTheTreeIntoTheMenuPage()
        Dim Site As String = SampleSite()
        Using Boxes As New BoxCloser, Main As New frmMain(Site & "/MENU.html")
            Main.Show()
            Dim Tree As MenuTree = TreeOf(Main)
            ' The quotes check that text goes into the script escaped, as \" inside a quoted
            ' string.
            CType(Tree.RootNode.FirstNode, MenuNode).MouseOverText = "say ""hi"""
            Tree.MenuProperties.HeadHTML = "<p class=""head"">Our menu</p>"
            Click(Main, "File", "Generate Menu Files")
            Dim Page As String = System.IO.File.ReadAllText(Tree.MenuProperties.WebDirectory & Tree.MenuProperties.GenMenuFileName)
            Assert.Contains("treeData.add(new RootNode(", Page)
            Assert.Contains("""Menu Style""", Page)
            Assert.Contains("indexmenustyle.htm", Page)
            Assert.Contains("say \""hi\""", Page)
            ' The head HTML is written out by outputFrame.write with its quotes escaped the same
            ' way.
            Assert.Contains("outputFrame.write(""<p class=\""head\"">Our menu</p>"")", Page)
            ' No #STATUS BAR TEXT marker may be left in the generated page.
            Assert.DoesNotContain("#STATUS BAR TEXT", Page)
            Click(Main, "File", "Close")
        End Using
    End Sub

End Class
