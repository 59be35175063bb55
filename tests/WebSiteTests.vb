Imports quadaRa

''' <summary>
''' The web site window as frmMain joins it: a WebSiteForm whose ColourNode event colours the pages
''' and whose Directory is the web directory of Menu Properties, kept with backslashes.
''' </summary>
Public Class WebSiteTests
    Inherits ProgramSetup

    Shared Sub New()
        ' The program reads its resources\ (the menus' icons) from its own folder; here that of the tests.
        GetType(Functions.File).GetField("m_ResourcesDir", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static) _
            .SetValue(Nothing, System.IO.Path.GetDirectoryName(New Uri(GetType(WebSiteTests).Assembly.CodeBase).LocalPath) & "/resources")
    End Sub

    ''' <summary>Two pages (index.html in the menu, about.htm not), a style sheet, a sub folder
    ''' with a page and a FrontPage folder.</summary>
    Private Shared Function NewSite() As String
        Dim Site As String = NewFolder()
        System.IO.Directory.CreateDirectory(Site & "/sub")
        System.IO.Directory.CreateDirectory(Site & "/_vti_cnf")
        System.IO.File.WriteAllText(Site & "/index.html", "<html><head><title>Home</title></head><body><a href=""about.htm"">About</a> <a href=""gone.html"">Gone</a></body></html>")
        System.IO.File.WriteAllText(Site & "/about.htm", "<html><head><title>About Us</title></head></html>")
        System.IO.File.WriteAllText(Site & "/style.css", "body{}")
        System.IO.File.WriteAllText(Site & "/sub/page.html", "<html></html>")
        Site = Replace(Site, "/", "\")
        dtURL.Base = Site & "\"
        Return Site
    End Function

    Private Shared Function NewWindow(ByVal Site As String) As WebSiteForm
        Dim Form As New WebSiteForm
        AddHandler Form.ColourNode, AddressOf MenuColour
        Form.WebSite.ViewHTML = False
        Form.WebSite.ViewFPD = False
        Form.Directory = Site
        Return Form
    End Function

    ''' <summary>As MenuTree.GetURLDisplayColour: index.html is linked, other pages are not.</summary>
    Private Shared Sub MenuColour(ByVal url As String, ByRef colour As Color)
        If url.EndsWith("\index.html") Then
            colour = Color.LightGreen
        ElseIf url.Contains(".htm") Then
            colour = WebTree.NotInMenuColour
        End If
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal Parent As Control) As T
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T Then Return CType(Child, T)
            Dim Found As T = Find(Of T)(Child)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    Private Shared Function Names(ByVal Node As TreeNode) As String
        Dim List As New List(Of String)
        For Each Child As TreeNode In Node.Nodes
            List.Add(Child.Text)
        Next
        List.Sort(StringComparer.Ordinal)
        Return Join(List.ToArray, " ")
    End Function

    <Fact>
    Public Sub LoadingTheSiteListsItsFoldersAndFilesAndMarksUnlinkedPages()
        Dim Site As String = NewSite()
        Using Form As WebSiteForm = NewWindow(Site)
            Dim Top As TreeNode = Find(Of TreeView)(Form).Nodes(0)
            Assert.Equal(Site, Top.Text)
            Assert.Equal("_vti_cnf about.htm index.html style.css sub", Names(Top))
            Dim Colours = Top.Nodes.Cast(Of TreeNode).ToDictionary(Function(N) N.Text, Function(N) N.BackColor)
            Assert.Equal(WebTree.NotInMenuColour, Colours("about.htm"))
            Assert.Equal(Color.LightGreen, Colours("index.html"))
            Assert.Equal(Color.AntiqueWhite, Colours("style.css"))
            Assert.Equal(Color.Tan, Colours("_vti_cnf"))
            ' Folders are read when opened: until then a placeholder child.
            Assert.Equal("Dummy", Names(Top.Nodes.Cast(Of TreeNode).First(Function(N) N.Text = "sub")))
        End Using
    End Sub

    ''' <summary>The window's menu merged into a main menu ordered as frmMain's (File 10 and Web
    ''' Site 41, both Replace), as an MDI parent merges its active child's menu; its Browse items
    ''' then filter the tree.</summary>
    <Fact>
    Public Sub MergedMenuKeepsTheMainMenuAndItsBrowseItemsFilterTheTree()
        Using Form As WebSiteForm = NewWindow(NewSite())
            Dim Main As New MainMenu
            Main.MenuItems.Add(New MenuItem("File") With {.MergeOrder = 10, .MergeType = MenuMerge.Replace})
            Main.MenuItems.Add(New MenuItem("Web Site") With {.MergeOrder = 41, .MergeType = MenuMerge.Replace})
            Main.MenuItems.Add(New MenuItem("Tools") With {.MergeOrder = 50})
            Main.MergeMenu(Form.Menu)
            Assert.Equal("File,Web Site,WeldaVex,Tools", Join(Main.MenuItems.Cast(Of MenuItem).Select(Function(M) M.Text).ToArray, ","))

            Dim Browse As MenuItem = Main.MenuItems(2).MenuItems(0)
            Dim Top As TreeNode
            Browse.MenuItems(1).PerformClick()      ' HTML Only
            Top = Find(Of TreeView)(Form).Nodes(0)
            Assert.Equal("_vti_cnf about.htm index.html sub", Names(Top))
            Browse.MenuItems(2).PerformClick()      ' Exclude FrontPage Dir's
            Top = Find(Of TreeView)(Form).Nodes(0)
            Assert.Equal("about.htm index.html sub", Names(Top))
            Browse.MenuItems(0).PerformClick()      ' All
            Top = Find(Of TreeView)(Form).Nodes(0)
            Assert.Equal("_vti_cnf about.htm index.html style.css sub", Names(Top))
        End Using
    End Sub

    ''' <summary>The views a page selected in the tree is shown in: Preview Only shows it in the
    ''' browser as Preview does, Links lists its links through galnoRo's parser.</summary>
    <Fact>
    Public Sub PreviewOnlyAndLinksViewsShowTheSelectedPage()
        Dim Site As String = NewSite()
        Using Form As WebSiteForm = NewWindow(Site)
            Form.Show()
            Form.ViewSwap(WebTree.DisplayMode.PreViewOnly)
            Form.WebSite.DisplaySubDir(Site & "\index.html")
            Assert.Equal(Site & "\index.html", Find(Of AxSHDocVw.AxWebBrowser)(Form).Text)

            Form.ViewSwap(WebTree.DisplayMode.Links)
            Form.Display()
            Dim Text As RichTextBox = Find(Of RichTextBox)(Form)
            Dim Until As Date = Now.AddSeconds(10)
            Do While Text.Text = "" AndAlso Now < Until
                Application.DoEvents()
            Loop
            Dim Lines() As String = Split(Text.Text, vbLf)
            Assert.StartsWith("Exists", Lines(0))
            Assert.EndsWith("about.htm", Lines(0).TrimEnd)
            Assert.StartsWith("INVALID", Lines(1))
        End Using
    End Sub

    ''' <summary>A page selected before the tree is reloaded (Refresh, a new web directory) or read
    ''' again (Find URL of a page the site has not) is selected no more: the next view shows the
    ''' blank page.</summary>
    <Fact>
    Public Sub ReloadedTreeKeepsNoRemovedPageSelected()
        Dim Site As String = NewSite()
        Using Form As WebSiteForm = NewWindow(Site)
            Form.Show()
            Form.ViewSwap(WebTree.DisplayMode.PreView)
            Dim Browser As AxSHDocVw.AxWebBrowser = Find(Of AxSHDocVw.AxWebBrowser)(Form)
            For Each Reload As Action In New Action() {Sub() Form.WebSite.Refresh(), Sub() Form.WebSite.DisplaySubDir(Site & "\gone.html"), Sub() Form.Directory = ""}
                Form.WebSite.DisplaySubDir(Site & "\sub\page.html")
                Assert.Equal(Site & "\sub\page.html", Browser.Text)
                Reload()
                Form.WebSite.Display()
                Assert.EndsWith("\blank.html", Browser.Text)
            Next
        End Using
    End Sub

    ''' <summary>A folder dropped onto the web tree (a Linux file manager gives "/" paths) is
    ''' selected in the tree.</summary>
    <Fact>
    Public Sub FolderDroppedOnTheTreeIsSelected()
        Dim Site As String = NewSite()
        Using Form As WebSiteForm = NewWindow(Site)
            Dim Tree As TreeView = Find(Of TreeView)(Form)
            Dim Data As New DataObject(DataFormats.FileDrop, New String() {Replace(Site, "\", "/") & "/sub"})
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(Tree, New Object() {New DragEventArgs(Data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal(Site & "\sub", Tree.SelectedNode?.FullPath)
        End Using
    End Sub

End Class
