Public Class WebSiteForm

    ''' <summary>
    ''' Runs before the form is shown. InitializeMenu must come before Initialise: the menu items
    ''' exist before Web is built, and Web exists before the Load handler starts clicking menu
    ''' items.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeMenu()

        ' An empty site string is passed at construction, so the folder to show is supplied later
        ' through the Directory property or a drop onto the tree.
        Initialise("")
    End Sub

#Region " Class Authentics "
    ''' <summary>
    ''' Docks the text box, the browser and Panel2 all to Fill inside Panel1, so they sit on top of
    ''' one another and only visibility decides which one shows. Then it builds Web around the four
    ''' controls that ViewSwap later shows and hides.
    ''' </summary>
    Private Sub Initialise(ByVal WebSite As String)
        SuspendLayout()
        ' Keeps the form hidden while the controls are rearranged. ResumeLayout(False) at the end
        ' resumes layout without forcing an immediate pass.
        Visible = False

        'Implement the client-site Status Bar text
        StatusBar1.Text = ""

        RichTextBox1.Visible = False
        RichTextBox1.BackColor = Color.White
        RichTextBox1.Dock = DockStyle.Fill
        RichTextBox1.Text = ""

        ' Panel2 is hidden here and made visible again a few lines below, after its docking is
        ' set.
        Panel2.Visible = False
        Panel1.Dock = DockStyle.Fill

        AxWebBrowser2.Dock = DockStyle.Fill
        AxWebBrowser2.Visible = False

        Panel2.Dock = DockStyle.Fill
        Panel2.Visible = True

        m_Site = New dtURL(WebSite)
        ' Web receives the tree, browser, statistics panel and text box, and the form keeps a
        ' WithEvents reference so its ColourNode, ViewPage and DisplayStatusText events reach the
        ' handlers below.
        Web = New WebTree(TreeView1, AxWebBrowser2, Panel2, RichTextBox1)

        ResumeLayout(False)
    End Sub
#End Region

#Region " Class Properties "
    Public Property Directory() As String
        Get
            Return Web.Directory
        End Get
        Set(ByVal Value As String)
            Web.Directory = Value
        End Set
    End Property

    ''' <summary>
    ''' These strings are the same ones the Load handler compares against the saved "View" setting,
    ''' so a stored value must match one of them exactly to be restored.
    ''' </summary>
    Private Shared mViewOptions() As String = {"Tree Only", "Preview", "Preview Only", "Statistics", "Source", "Links"}
    Public Shared ReadOnly Property ViewOptions() As String()
        Get
            ' The shared array itself is returned, not a copy.
            Return mViewOptions
        End Get
    End Property

    ''' <summary>
    ''' If the browser is hidden (for example in Source view), the view first switches to Preview
    ''' Only, which hides the tree. In Preview view the browser is already visible, so the current
    ''' layout is kept.
    ''' </summary>
    Public Sub DisplayURL(ByVal URL As String)
        If Not AxWebBrowser2.Visible Then
            ViewSwap(WebTree.DisplayMode.PreViewOnly)
        End If

        Web.DisplayPage(URL)
    End Sub

    Private m_Site As dtURL
    Public ReadOnly Property CurrentView() As WebTree.DisplayMode
        Get
            ' Select Case True takes the first checked item in this order. ViewSwap leaves exactly
            ' one checked, so in normal use the order does not matter.
            Select Case True
                Case MenuViewTreeOnly.Checked
                    Return WebTree.DisplayMode.TreeOnly
                Case MenuViewStats.Checked
                    Return WebTree.DisplayMode.Statistics
                Case MenuViewPreview.Checked
                    Return WebTree.DisplayMode.PreView
                Case MenuViewPreviewOnly.Checked
                    Return WebTree.DisplayMode.PreViewOnly
                Case MenuViewSource.Checked
                    Return WebTree.DisplayMode.Source
                Case MenuViewLinks.Checked
                    Return WebTree.DisplayMode.Links
            End Select

            ' Reached only when no view item is checked, which makes Tree Only the fallback.
            Return WebTree.DisplayMode.TreeOnly
        End Get
    End Property

    ''' <summary>
    ''' Every check mark and every content control is cleared first, then only the pieces for the
    ''' chosen mode are turned back on, so no control from the previous view stays visible.
    ''' TreeView1 is the only control not hidden up front.
    ''' </summary>
    Public Sub ViewSwap(ByVal DisplayOption As WebTree.DisplayMode)
        MenuViewTreeOnly.Checked = False
        MenuViewPreview.Checked = False
        MenuViewPreviewOnly.Checked = False
        MenuViewStats.Checked = False
        MenuViewSource.Checked = False
        MenuViewLinks.Checked = False

        RichTextBox1.Visible = False
        AxWebBrowser2.Visible = False
        Panel1.Visible = False
        Panel2.Visible = False
        Splitter1.Visible = False

        ' A value not matched below leaves every content panel and the splitter hidden, with no
        ' view item checked.
        Select Case DisplayOption
            Case WebTree.DisplayMode.TreeOnly
                Text = "WeldaVex - Tree only"
                TreeView1.Visible = True
                TreeView1.Dock = DockStyle.Fill
                MenuViewTreeOnly.Checked = True

            Case WebTree.DisplayMode.PreView
                Text = "WeldaVex - Preview"
                Splitter1.Visible = True
                TreeView1.Visible = True
                TreeView1.Dock = DockStyle.Left
                Panel1.Visible = True
                AxWebBrowser2.Visible = True
                AxWebBrowser2.Width = Panel1.Width
                AxWebBrowser2.Height = Panel1.Height
                MenuViewPreview.Checked = True

            Case WebTree.DisplayMode.PreViewOnly
                Text = "WeldaVex - Preview Only"
                Splitter1.Visible = False
                ' The tree is hidden, but its dock is still reset to Left, so it is already docked
                ' correctly when a later mode shows it again.
                TreeView1.Visible = False
                TreeView1.Dock = DockStyle.Left
                Panel1.Visible = True
                AxWebBrowser2.Visible = True
                AxWebBrowser2.Width = Panel1.Width
                AxWebBrowser2.Height = Panel1.Height
                MenuViewPreviewOnly.Checked = True

            Case WebTree.DisplayMode.Statistics
                Text = "WeldaVex - Statistics"
                Splitter1.Visible = True
                TreeView1.Visible = True
                TreeView1.Dock = DockStyle.Left
                Panel1.Visible = True
                Panel2.Visible = True
                MenuViewStats.Checked = True

            Case WebTree.DisplayMode.Source
                Text = "WeldaVex - Source"
                Splitter1.Visible = True
                TreeView1.Visible = True
                TreeView1.Dock = DockStyle.Left
                Panel1.Visible = True
                ' Source and Links both show the same read-only text box. In this method they
                ' differ only in the title and the checked item.
                RichTextBox1.Visible = True
                MenuViewSource.Checked = True

            Case WebTree.DisplayMode.Links
                Text = "WeldaVex - Links"
                Splitter1.Visible = True
                TreeView1.Visible = True
                TreeView1.Dock = DockStyle.Left
                Panel1.Visible = True
                RichTextBox1.Visible = True
                MenuViewLinks.Checked = True

        End Select

        ' Web is told the mode only after the layout is done, and the menu handlers call
        ' Web.Display right after this.
        Web.CurrentDisplayMode = DisplayOption
    End Sub

    Private WithEvents Web As WebTree
    Public Sub Display()
        Web.Display()
    End Sub

    Public ReadOnly Property WebSite() As WebTree
        Get
            Return Web
        End Get
    End Property

    ''' <summary>
    ''' Passes the arguments straight through to Web. The optional defaults let a caller restart
    ''' colouring with no arguments.
    ''' </summary>
    Public Sub ReColour(Optional ByVal First As Boolean = True, Optional ByVal NextNode As TreeNode = Nothing)
        Web.ReColour(First, NextNode)
    End Sub

    ''' <summary>
    ''' Colour is ByRef, so a subscriber can change it. Web_ColourNode relays this event, so the
    ''' changed colour flows back to Web.
    ''' </summary>
    Public Event ColourNode(ByVal url As String, ByRef colour As Color)
#End Region

#Region " Form Menus "
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    Friend WithEvents MenuViewWebSite As IconMenuItem

    Friend WithEvents MenuViewAll As IconMenuItem
    Friend WithEvents MenuViewHTMLOnly As IconMenuItem
    Friend WithEvents MenuViewExcludeFP As IconMenuItem
    Friend WithEvents MenuViewRefresh As IconMenuItem
    Friend WithEvents MenuViewStats As IconMenuItem
    Friend WithEvents MenuPreview As IconMenuItem
    Friend WithEvents MenuViewPreview As IconMenuItem
    Friend WithEvents MenuViewPreviewOnly As IconMenuItem
    Friend WithEvents MenuViewTreeOnly As IconMenuItem
    Friend WithEvents MenuBrowse As IconMenuItem
    Friend WithEvents MenuPreviewAllFiles As IconMenuItem
    Friend WithEvents MenuPreviewStandardHTMLFiles As IconMenuItem
    Friend WithEvents MenuView As IconMenuItem
    Friend WithEvents MenuViewSource As IconMenuItem
    Friend WithEvents MenuViewLinks As IconMenuItem

    ''' <summary>
    ''' Builds a single top-level "WeldaVex" menu holding Browse, View and Preview. The first
    ''' constructor argument of each item is a number kept as given.
    ''' </summary>
    Private Sub InitializeMenu()
        MainMenu1 = New MainMenu

        MenuViewWebSite = New IconMenuItem(0, "WeldaVex")

        MenuBrowse = New IconMenuItem(0, "Browse")
        MenuViewAll = New IconMenuItem(0, "All")
        MenuViewHTMLOnly = New IconMenuItem(1, "HTML Only")
        MenuViewExcludeFP = New IconMenuItem(2, "Exclude FrontPage Dir's")
        MenuViewRefresh = New IconMenuItem(3, "Refresh")

        MenuView = New IconMenuItem(1, "View", "vertwin.ico")
        MenuViewTreeOnly = New IconMenuItem(0, "Tree Only")
        MenuViewPreview = New IconMenuItem(1, "Preview")
        MenuViewPreviewOnly = New IconMenuItem(2, "Preview Only")
        MenuViewStats = New IconMenuItem(3, "Statistics")
        MenuViewSource = New IconMenuItem(4, "Source")
        MenuViewLinks = New IconMenuItem(5, "Links")

        MenuPreview = New IconMenuItem(2, "Preview")
        MenuPreviewAllFiles = New IconMenuItem(0, "All Files")
        MenuPreviewStandardHTMLFiles = New IconMenuItem(1, "Standard HTML Files")

        SuspendLayout()

        ' MergeOrder 41 with MenuMerge.Add places this menu after the main menu's item of the same
        ' order when the two are merged (Mono's Replace removes the main menu's first item instead).
        MenuViewWebSite.MergeOrder = 41
        MainMenu1.MenuItems.AddRange(New IconMenuItem() {MenuViewWebSite})

        MenuViewWebSite.MenuItems.AddRange(New IconMenuItem() {MenuBrowse, MenuView, MenuPreview})
        MenuViewWebSite.MergeType = MenuMerge.Add

        MenuBrowse.MenuItems.AddRange(New IconMenuItem() {MenuViewAll, MenuViewHTMLOnly, MenuViewExcludeFP, MenuViewRefresh})
        MenuView.MenuItems.AddRange(New IconMenuItem() {MenuViewTreeOnly, MenuViewPreview, MenuViewPreviewOnly, _
            MenuViewStats, MenuViewSource, MenuViewLinks})
        MenuPreview.MenuItems.AddRange(New IconMenuItem() {MenuPreviewAllFiles, MenuPreviewStandardHTMLFiles})

        ' These defaults (All, Tree Only, Standard HTML Files) only set check marks. Setting
        ' Checked does not raise Click, so Web's own flags are not changed here.
        MenuViewAll.Checked = True
        MenuViewTreeOnly.Checked = True
        MenuPreviewStandardHTMLFiles.Checked = True

        MenuViewWebSite.OwnerDraw = False

        Menu = MainMenu1

        ResumeLayout(False)
    End Sub

    Private Sub frmWebSite_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Forces a known starting layout through the normal click path (ViewSwap plus Display)
        ' before any saved settings are applied.
        MenuViewTreeOnly.PerformClick()

        If Config.GetSetting(ProgServices.ProgramName, "WebSite", "HTML") = "On" Then
            ' This works as "turn on" only because the item starts unchecked and its handler
            ' toggles the check.
            MenuViewHTMLOnly.PerformClick()
        End If

        If Config.GetSetting(ProgServices.ProgramName, "WebSite", "ExcludeFP") = "On" Then
            MenuViewExcludeFP.PerformClick()
        End If

        ' A missing or unrecognised value leaves the Tree Only view set above. A recognised one
        ' calls Display a second time for the new mode.
        Select Case Config.GetSetting(ProgServices.ProgramName, "WebSite", "View")
            Case "Tree Only"
                MenuViewTreeOnly.PerformClick()
            Case "Statistics"
                MenuViewStats.PerformClick()
            Case "Preview"
                MenuViewPreview.PerformClick()
            Case "Preview Only"
                MenuViewPreviewOnly.PerformClick()
            Case "Source"
                MenuViewSource.PerformClick()
            Case "Links"
                MenuViewLinks.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' Clears both filters together, both on the menu and on Web.
    ''' </summary>
    Private Sub MenuViewAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewAll.Click
        MenuViewExcludeFP.Checked = False
        MenuViewHTMLOnly.Checked = False
        MenuViewAll.Checked = True

        Web.ViewFPD = False
        Web.ViewHTML = False
    End Sub

    Private Sub MenuViewHTMLOnly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewHTMLOnly.Click
        ' Toggles the check mark and copies it to Web. Unchecking it does not check All again.
        MenuViewHTMLOnly.Checked = Not MenuViewHTMLOnly.Checked

        Web.ViewHTML = MenuViewHTMLOnly.Checked
        MenuViewAll.Checked = False
    End Sub

    Private Sub MenuViewExcludeFP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewExcludeFP.Click
        MenuViewExcludeFP.Checked = Not MenuViewExcludeFP.Checked

        ' Web.ViewFPD follows the exclude check, so checked means the excluded folders are hidden.
        Web.ViewFPD = MenuViewExcludeFP.Checked
        MenuViewAll.Checked = False
    End Sub

    Private Sub MenuViewRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewRefresh.Click
        ' Web.Refresh is the tree's own refresh, not the form's repaint.
        Web.Refresh()
    End Sub

    Private Sub MenuViewTreeOnly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewTreeOnly.Click
        ' The mode is set before Display, so Web already knows which panel to fill when it
        ' redraws. The other view handlers follow the same order.
        ViewSwap(WebTree.DisplayMode.TreeOnly)
        Web.Display()
    End Sub

    Private Sub MenuViewStats_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewStats.Click
        ViewSwap(WebTree.DisplayMode.Statistics)
        Web.Display()
    End Sub

    Private Sub MenuViewPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewPreview.Click
        ViewSwap(WebTree.DisplayMode.PreView)
        Web.Display()
    End Sub

    Private Sub MenuViewPreviewOnly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewPreviewOnly.Click
        ViewSwap(WebTree.DisplayMode.PreViewOnly)
        Web.Display()
    End Sub

    Private Sub MenuViewSource_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewSource.Click
        ViewSwap(WebTree.DisplayMode.Source)
        Web.Display()
    End Sub

    Private Sub MenuViewLinks_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuViewLinks.Click
        ViewSwap(WebTree.DisplayMode.Links)
        Web.Display()
    End Sub

    Private Sub Web_ColourNode(ByVal url As String, ByRef colour As Color) Handles Web.ColourNode
        ' Forwards the event to the form's subscribers. The ByRef colour they set is passed back
        ' to Web unchanged in form.
        RaiseEvent ColourNode(url, colour)
    End Sub

    ''' <summary>
    ''' The url argument is ignored. Clicking Preview runs the same ViewSwap and Display path as the
    ''' menu, and the page itself is left to Web.
    ''' </summary>
    Private Sub Web_ViewPage(ByVal url As String) Handles Web.ViewPage
        MenuViewPreview.PerformClick()
    End Sub

    ''' <summary>
    ''' The two Preview items act as a pair of options: exactly one is checked, and
    ''' Web.BrowseALLFiles follows the All Files item.
    ''' </summary>
    Private Sub MenuPreviewAllFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPreviewAllFiles.Click
        MenuPreviewAllFiles.Checked = True
        MenuPreviewStandardHTMLFiles.Checked = False
        Web.BrowseALLFiles = True
    End Sub

    Private Sub MenuPreviewStandardHTMLFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPreviewStandardHTMLFiles.Click
        MenuPreviewAllFiles.Checked = False
        MenuPreviewStandardHTMLFiles.Checked = True
        Web.BrowseALLFiles = False
    End Sub

    Private Sub Web_DisplayStatusText(ByVal Text As String) Handles Web.DisplayStatusText
        ' When the form is maximized, the Resize handler hides StatusBar1, so the text is sent to
        ' ProgServices instead of the hidden bar.
        If Me.WindowState = FormWindowState.Maximized Then
            ProgServices.DisplayStatusText = Text
        Else
            Me.StatusBar1.Text = Text
        End If
    End Sub

    Private Sub frmWebSite_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ' Pairs with Web_DisplayStatusText, which chooses its target with the same maximized test.
        If Me.WindowState = FormWindowState.Maximized Then
            StatusBar1.Visible = False
        Else
            StatusBar1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only file drops are handled, matching what DragEnter accepts. Web is pointed at the first
    ''' dropped path and then redrawn.
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim MyFiles As Array
            Dim NewDir As String

            ' Assign the files to an array.
            MyFiles = e.Data.GetData(DataFormats.FileDrop, True)
            ' Use the first dropped entry as the new directory.
            If MyFiles.GetUpperBound(0) >= 0 Then
                ' GetUpperBound(0) >= 0 guarantees at least one entry. An empty path is skipped,
                ' so the current folder stays.
                NewDir = MyFiles.GetValue(0)
                If NewDir <> "" Then
                    Web.DisplaySubDir(NewDir)
                    Web.Display()
                End If
            End If
        End If
    End Sub

    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        ' Allowing Copy only for file drops means any other kind of dragged data shows the no-drop
        ' cursor and never reaches the DragDrop handler.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
#End Region

End Class
