Imports quadaRa.Base
Imports System.ComponentModel
Imports quadaRa.WebTree
Imports quadaRa.Functions
Imports quadaRa


    
Partial Public Class frmMain : Inherits System.Windows.Forms.Form

    Private Enum CmdStatus
        Initial
        Open
    End Enum

#Region " Start Menu Enumeration "
    ''' <summary>
    ''' Close is set to -1, so the members after it number from 0 upward: NewMenu is 0, OpenMenu 1,
    ''' Recent1 to Recent4 are 2 to 5, StartFile 6 and OpenSample 7.
    ''' </summary>
    Private Enum StartMenuType
        Close = -1
        NewMenu
        OpenMenu
        Recent1
        Recent2
        Recent3
        Recent4
        StartFile
        OpenSample
    End Enum
#End Region

#Region " View Menu Tab Names "
    Private Enum TabOption  'Tab definitions
        Web
        Menu
        Style
        Node
        Status
    End Enum
    Private Enum TabViewOption  'Tab definitions
        View
        Close
    End Enum
#End Region

#Region " Window Handler Interface "

    ''' <summary>
    ''' The tips source is the application folder from File.AppPath plus a backslash and tips, and
    ''' the dialog is modal, so the main window waits until it closes.
    ''' </summary>
    Private Sub MenuHelpTipOfDay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpTipOfDay.Click
        Dim TipsForm As New quadaRa.TipOfTheDay(quadaRa.Functions.File.AppPath & "\tips")
        TipsForm.ShowDialog()
    End Sub

    Private Sub MenuHelpSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpSupport.Click
        Dim SupportForm As New SupportForm
        SupportForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Forwards each status text to the main status bar, passing Nothing as the second argument to
    ''' SetBar.
    ''' </summary>
    Private Sub StatusDisplay_Display(ByVal text As String) Handles StatusDisplay.Display
        MenuStatus.SetBar(text, Nothing)
    End Sub
    ''' <summary>
    ''' Clears the arrange check before calling LayoutMdi, so the Resize events that cascading
    ''' raises on the child windows do not call Arrange and pull them back into the docked layout.
    ''' SetControls(True) gives each window its title-bar buttons back.
    ''' </summary>
    Private Sub MenuWindowCascade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWindowCascade.Click
        MenuWindowArrange.Checked = False
        SetControls(True)
        Me.ActivateAllIfNone()
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    ''' <summary>
    ''' Restores the windows only when all three are minimized; if even one is showing, the
    ''' minimized ones stay down. All three windows must already exist, because each WindowState is
    ''' read.
    ''' </summary>
    Private Sub ActivateAllIfNone()
        If MDProperties.WindowState = FormWindowState.Minimized AndAlso _
           MDWebSite.WindowState = FormWindowState.Minimized AndAlso _
           MDTreeDesign.WindowState = FormWindowState.Minimized Then
            MDProperties.WindowState = FormWindowState.Normal
            MDWebSite.WindowState = FormWindowState.Normal
            MDTreeDesign.WindowState = FormWindowState.Normal
        End If
    End Sub

    Private Sub MenuWindowTileHorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWindowTileHorizontal.Click
        MenuWindowArrange.Checked = False
        SetControls(True)
        Me.ActivateAllIfNone()
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub MenuWindowTileVertical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWindowTileVertical.Click
        MenuWindowArrange.Checked = False
        SetControls(True)
        Me.ActivateAllIfNone()
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    ''' <summary>
    ''' Acts as a toggle. When arranged, it only releases the arrangement and leaves the windows
    ''' where they are. Otherwise the design window gets half the client width, and the right-hand
    ''' column is split 60% to the web site window and 40% to properties.
    ''' </summary>
    Private Sub MenuWindowArrange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWindowArrange.Click
        If MenuWindowArrange.Checked Then
            MenuWindowArrange.Checked = False
            Me.UnDock()
        Else
            Me.Arrange(0.5, 0.6)
        End If

    End Sub

    ''' <summary>
    ''' Ratio1 is the design window's share of the client width, and Ratio2 is the web site window's
    ''' share of the right column's height. Example: client 1000 by 700, status bar 22, toolbar 28.
    ''' The design window is 500 wide and 700-22-28-4 = 646 high. The web window sits at left 500,
    ''' is 1000-500-4 = 496 wide and 646*0.6 = 387.6 high, which becomes 388 when converted to
    ''' Integer. Properties starts at top 388 with height 646-388 = 258.
    ''' </summary>
    Private Sub Arrange(ByVal Ratio1 As Double, ByVal Ratio2 As Double)
        If Not MDTreeDesign Is Nothing Then
            ' Every size set below raises Resize on a child window, and those handlers call
            ' Arrange again. The flag makes the nested calls return at once, so they cannot
            ' recurse.
            If DoingRatio Then Exit Sub
            DoingRatio = True
            ' While this is False, closing the web site or properties window only minimizes it,
            ' and closing the design window is passed on to frmMain_Closing.
            OKtoCloseForms = False
            Try
                MDTreeDesign.Dock = DockStyle.None ' so we can resize!
                MDWebSite.Dock = DockStyle.None ' so we can resize!
                MDProperties.Dock = DockStyle.None ' so we can resize!

                ' A minimized or maximized MDI child ignores explicit bounds, so every window is
                ' restored before it is sized.
                MDTreeDesign.WindowState = FormWindowState.Normal 'unmaximized
                MDWebSite.WindowState = FormWindowState.Normal 'unmaximized
                MDProperties.WindowState = FormWindowState.Normal 'unmaximized

                MDTreeDesign.Width = ClientSize.Width * Ratio1
                MDTreeDesign.Left = 0
                MDTreeDesign.Top = 0
                ' Leaves room for the status bar and toolbar, plus a 4-pixel margin.
                MDTreeDesign.Height = ClientSize.Height - md_StatusBar.Height - ToolBar.Height - 4

                MDWebSite.Left = MDTreeDesign.Left + MDTreeDesign.Width
                MDWebSite.Top = 0
                ' The right column starts where the design window ends and takes the remaining
                ' width less 4 pixels.
                MDWebSite.Width = ClientSize.Width - MDTreeDesign.Width - 4
                MDWebSite.Height = MDTreeDesign.Height * Ratio2

                MDProperties.Left = MDWebSite.Left
                MDProperties.Top = MDWebSite.Top + MDWebSite.Height
                MDProperties.Width = MDWebSite.Width
                ' Properties takes whatever height the web site window leaves, so the right column
                ' always matches the design window's height.
                MDProperties.Height = MDTreeDesign.Height - MDWebSite.Height

                MDTreeDesign.WindowState = FormWindowState.Normal
                MDWebSite.WindowState = FormWindowState.Normal

                ' All three windows are now showing, so their menu checks are set to match.
                MenuWindowArrange.Checked = True
                MenuWindowWeb.Checked = True
                MenuWindowMenu.Checked = True
                MenuWindowProps.Checked = True

                ' Hides the minimize, maximize and close buttons so the arranged windows cannot be
                ' moved out of the layout from their title bars.
                SetControls(False)
            Catch
            End Try
            DoingRatio = False
        End If
    End Sub

    ''' <summary>
    ''' Recomputes both ratios from the current sizes, so the proportions survive a resize of the
    ''' main window. Example: a 500-wide design window in a 1000-wide client gives 0.5, and it
    ''' becomes 600 wide when the client grows to 1200.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not MenuWindowArrange Is Nothing AndAlso MenuWindowArrange.Checked AndAlso Not MDTreeDesign Is Nothing Then
            ' A zero client width, for example while the main window is minimized, would give a
            ' ratio that is not finite, so that pass is skipped.
            If ClientSize.Width > 0 Then
                Arrange(MDTreeDesign.Width / ClientSize.Width, (MDWebSite.Height / MDTreeDesign.Height))
            End If
        End If
    End Sub

    ''' <summary>
    ''' True gives the three child windows their title-bar buttons; False removes them. A window
    ''' that does not exist yet is skipped.
    ''' </summary>
    Private Sub SetControls(ByVal Setting As Boolean)
        If Not MDWebSite Is Nothing Then MDWebSite.ControlBox = Setting
        If Not MDProperties Is Nothing Then MDProperties.ControlBox = Setting
        If Not MDTreeDesign Is Nothing Then MDTreeDesign.ControlBox = Setting
    End Sub
    ''' <summary>
    ''' When the user drags the design window's edge while arranged, its new width becomes the width
    ''' ratio and the web window's height ratio is kept. Left is pinned back to 0 afterwards. The
    ''' menu check follows whether the window is minimized.
    ''' </summary>
    Private Sub MDTreeDesign_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MDTreeDesign.Resize
        If Not MenuWindowArrange Is Nothing AndAlso MenuWindowArrange.Checked Then
            Arrange(MDTreeDesign.Width / ClientSize.Width, (MDWebSite.Height / MDTreeDesign.Height))
            MDTreeDesign.Left = 0
        End If
        MenuWindowMenu.Checked = (MDTreeDesign.WindowState <> FormWindowState.Minimized)
    End Sub

    ''' <summary>
    ''' The width ratio comes from the space left of the web window. Example: client 1000, web
    ''' window 400 wide gives (1000-400)/1000 = 0.6.
    ''' </summary>
    Private Sub WebSite_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MDWebSite.Resize
        If Not MenuWindowArrange Is Nothing AndAlso MenuWindowArrange.Checked Then
            Arrange((ClientSize.Width - MDWebSite.Width) / ClientSize.Width, (MDWebSite.Height / MDTreeDesign.Height))
        End If
        MenuWindowWeb.Checked = (MDWebSite.WindowState <> FormWindowState.Minimized)
    End Sub

    ''' <summary>
    ''' Both ratios come from the properties window. Example: design height 646 and properties
    ''' height 300 give a web window ratio of (646-300)/646, about 0.536.
    ''' </summary>
    Private Sub MDProperties_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MDProperties.Resize
        If Not MenuWindowArrange Is Nothing AndAlso MenuWindowArrange.Checked Then
            Arrange((ClientSize.Width - MDProperties.Width) / ClientSize.Width, ((MDTreeDesign.Height - MDProperties.Height) / MDTreeDesign.Height))
        End If
        MenuWindowProps.Checked = (MDProperties.WindowState <> FormWindowState.Minimized)
    End Sub

    ''' <summary>
    ''' Releases the arrangement first, so the window can be handled on its own with its buttons
    ''' back. A Normal window is minimized; a minimized or maximized one is activated and restored
    ''' to Normal. The web and properties items below work the same way.
    ''' </summary>
    Private Sub MenuWindowMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWindowMenu.Click
        UnDock()
        If MDTreeDesign.WindowState = FormWindowState.Normal Then
            MDTreeDesign.WindowState = FormWindowState.Minimized
        Else
            RestoreWindow(MDTreeDesign)
        End If
    End Sub

    ''' <summary>
    ''' Activates the window and restores it to Normal. Mono keeps a minimized child at its icon
    ''' size until its bounds are set; while minimized it still reports the place it left, so that
    ''' place is given back.
    ''' </summary>
    Private Sub RestoreWindow(ByVal Child As Form)
        Dim Place As Rectangle = Child.Bounds
        Dim Minimized As Boolean = (Child.WindowState = FormWindowState.Minimized)
        Child.Activate()
        Child.WindowState = FormWindowState.Normal
        If Minimized Then Child.Bounds = Place
    End Sub

    Private Sub MenuWindowWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWindowWeb.Click
        UnDock()
        If MDWebSite.WindowState = FormWindowState.Normal Then
            MDWebSite.WindowState = FormWindowState.Minimized
        Else
            RestoreWindow(MDWebSite)
        End If
    End Sub

    Private Sub MenuWindowProps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWindowProps.Click
        UnDock()
        If MDProperties.WindowState = FormWindowState.Normal Then
            MDProperties.WindowState = FormWindowState.Minimized
        Else
            RestoreWindow(MDProperties)
        End If
    End Sub

    ''' <summary>
    ''' Closing the design window is treated as closing the program. The flag is set so later close
    ''' requests for the other child windows go through, and the same CancelEventArgs is handed to
    ''' frmMain_Closing, so a cancel set there also stops this close.
    ''' </summary>
    Private Sub MDTreeDesign_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MDTreeDesign.Closing
        If OKtoCloseForms Then Exit Sub
        OKtoCloseForms = True
        frmMain_Closing(Nothing, e)
    End Sub

    ''' <summary>
    ''' Unless the program is closing, the close is cancelled and the window is only minimized and
    ''' unchecked. It is undocked first because the arrangement no longer holds.
    ''' </summary>
    Private Sub MDProperties_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MDProperties.Closing
        If OKtoCloseForms Then Exit Sub
        e.Cancel = True
        Me.UnDock()
        MDProperties.WindowState = FormWindowState.Minimized
        MenuWindowProps.Checked = False
    End Sub

    Private Sub MDWebSite_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MDWebSite.Closing
        If OKtoCloseForms Then Exit Sub
        e.Cancel = True
        Me.UnDock()
        MDWebSite.WindowState = FormWindowState.Minimized
        MenuWindowWeb.Checked = False
    End Sub

    ''' <summary>
    ''' Moves no windows; it only ends the arranged mode and gives the buttons back, so later Resize
    ''' events no longer re-run Arrange.
    ''' </summary>
    Private Sub UnDock()
        MenuWindowArrange.Checked = False
        Me.SetControls(True)
    End Sub


#End Region

#Region " TreeView Status Handler "
    ''' <summary>
    ''' An empty file name shows BlankHTML, so the preview clears instead of keeping the previous
    ''' page.
    ''' </summary>
    Private Sub MenuTree_PleaseDisplay(ByVal FileName As String) Handles MenuTree.PleaseDisplay
        If FileName = "" Then
            MDWebSite.DisplayURL(BlankHTML)
        Else
            MDWebSite.DisplayURL(FileName)
        End If
    End Sub

#End Region

#Region " View Menu Handler "

    ''' <summary>
    ''' Layout is suspended while the undo/redo object fills the panel, then resumed with a layout
    ''' pass, so the controls are laid out once before the dialog opens.
    ''' </summary>
    Private Sub MenuViewUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewUndo.Click
        Dim EditForm As New frmEditForm(ProgServices.ProgramName, "UNDO")
        EditForm.Panel.FindForm.SuspendLayout()
        mUnDoReDo.CreatePropertiesMenu(EditForm.Panel)
        EditForm.Panel.FindForm.ResumeLayout(True)
        EditForm.ShowDialog()
    End Sub


    Private Sub MenuFileMenuStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileMenuStyle.Click
        Dim EditForm As New frmEditForm("Menu Style", "Style")
        MenuTree.MenuStyle.CreatePropertiesMenu(EditForm.Panel)
        EditForm.HelpFile = HelpFile & "indexmenustyle.htm"
        EditForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' WebDirectory is copied to the web site window after the dialog closes, however it was
    ''' closed, so the window browses the directory that is now set.
    ''' </summary>
    Private Sub MenuFileMenuProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileMenuProperties.Click
        Dim EditForm As New frmEditForm("Menu Properties", "MenuProps")
        MenuTree.MenuProperties.CreatePropertiesMenu(EditForm.Panel)
        EditForm.HelpFile = HelpFile & "indexmenuproperties.htm"
        EditForm.ShowDialog()
        MDWebSite.Directory = MenuTree.MenuProperties.WebDirectory
    End Sub

    ''' <summary>
    ''' Does nothing when no node is selected or the selected node has no URL. Otherwise the web
    ''' site window opens the sub-directory of the node's full URL and redraws.
    ''' </summary>
    Private Sub PopupFindURLinWebSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupFindURLinWebSite.Click
        Dim tmpMenuTree As ixberoThisApp.MenuTree = MenuTree
        Dim ThisItem As ixberoThisApp.MenuNode

        If MenuTree.SelectedNode Is Nothing Then Exit Sub
        ThisItem = CType(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
        If ThisItem.Url <> "" Then
            MDWebSite.WebSite.DisplaySubDir(ThisItem.URLobject.FullURL)
            MDWebSite.WebSite.Display()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other view items, this one swaps to the tree view without calling Display.
    ''' </summary>
    Private Sub MenuTreeOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTreeOnly.Click
        If MDWebSite Is Nothing Then Exit Sub
        MDWebSite.ViewSwap(DisplayMode.TreeOnly)
    End Sub

    ''' <summary>
    ''' Each of these view items switches the web site window's mode and then calls Display to
    ''' redraw in that mode. They do nothing if the window does not exist.
    ''' </summary>
    Private Sub MenuStatistics_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStatistics.Click
        If MDWebSite Is Nothing Then Exit Sub
        MDWebSite.ViewSwap(DisplayMode.Statistics)
        MDWebSite.Display()
    End Sub

    Private Sub MenuPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPreview.Click
        If MDWebSite Is Nothing Then Exit Sub
        MDWebSite.ViewSwap(DisplayMode.Preview)
        MDWebSite.Display()
    End Sub

    Private Sub MenuPreviewOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPreviewOnly.Click
        If MDWebSite Is Nothing Then Exit Sub
        MDWebSite.ViewSwap(DisplayMode.PreviewOnly)
        MDWebSite.Display()
    End Sub

    Private Sub MenuSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSource.Click
        If MDWebSite Is Nothing Then Exit Sub
        MDWebSite.ViewSwap(DisplayMode.Source)
        MDWebSite.Display()
    End Sub

    Private Sub MenuLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLinks.Click
        If MDWebSite Is Nothing Then Exit Sub
        MDWebSite.ViewSwap(DisplayMode.Links)
        MDWebSite.Display()
    End Sub


#End Region

#Region " Tools Menu Handler "

    ''' <summary>
    ''' The check is toggled by hand and its new state is copied into the confirm-delete setting.
    ''' </summary>
    Private Sub MenuToolsConfirmDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuToolsConfirmDelete.Click
        MenuToolsConfirmDelete.Checked = Not MenuToolsConfirmDelete.Checked
        mConfirmDelete.Value = MenuToolsConfirmDelete.Checked
    End Sub

#End Region

#Region " ProgramName Button Menu Handlers "
    ''' <summary>
    ''' Both items reuse the File menu handlers through PerformClick, so each dialog has only one
    ''' code path.
    ''' </summary>
    Private Sub MenuMenuStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMenuStyle.Click
        MenuFileMenuStyle.PerformClick()
    End Sub

    Private Sub MenuMenuProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMenuProperties.Click
        MenuFileMenuProperties.PerformClick()
    End Sub

#End Region

#Region " Pop Up Context Menu "

    Private Sub ContextMenuWeb_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuWeb.Popup
        Me.SetWebSitePopUp()
    End Sub

    ''' <summary>
    ''' Clears every view check, then checks only the one that matches the current view. If the web
    ''' site window does not exist, or its view is not listed here, no item is checked.
    ''' </summary>
    Private Sub SetWebSitePopUp()
        MenuTreeOnly.Checked = False
        MenuPreview.Checked = False
        MenuPreviewOnly.Checked = False
        MenuStatistics.Checked = False
        MenuSource.Checked = False
        MenuLinks.Checked = False
        If MDWebSite Is Nothing Then Exit Sub
        Select Case MDWebSite.CurrentView
            Case DisplayMode.Links
                MenuLinks.Checked = True
            Case DisplayMode.Preview
                MenuPreview.Checked = True
            Case DisplayMode.PreviewOnly
                MenuPreviewOnly.Checked = True
            Case DisplayMode.Source
                MenuSource.Checked = True
            Case DisplayMode.Statistics
                MenuStatistics.Checked = True
            Case DisplayMode.TreeOnly
                MenuTreeOnly.Checked = True
        End Select
    End Sub
#End Region

#Region " Support Drag/Drop "
    ''' <summary>
    ''' e.X and e.Y are screen coordinates, so they are converted to the tree's client space. A
    ''' negative Y means the pointer is above the tree, which scrolls it up; any other position
    ''' scrolls it down on every DragOver. Drops are never accepted here, because the effect is
    ''' always None.
    ''' </summary>
    Private Sub MDTreeDesign_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MDTreeDesign.DragOver

        Dim ClientPoint As Point
        Dim ScrolledPoint As Point

        ClientPoint = New Point(e.X, e.Y)
        ScrolledPoint = MenuTree.PointToClient(ClientPoint)

        e.Effect = DragDropEffects.None
        If (ScrolledPoint.Y < 0) Then
            ixberoTreeNode.ScrollUp(MenuTree)
        Else
            ixberoTreeNode.ScrollDown(MenuTree)
        End If
    End Sub

    ''' <summary>
    ''' A non-empty name is shown in the title; an empty name leaves the title without a file name.
    ''' </summary>
    Private Sub MenuTree_FileNameChanged(ByVal NewName As String) Handles MenuTree.FileNameChanged
        If NewName.Length > 0 Then
            Me.Text = "Menu Designer 3.2 - " & NewName
        Else
            Me.Text = "Menu Designer 3.2 "
        End If
    End Sub

    ''' <summary>
    ''' A design once written is added to the recent files and the recent list is rebuilt.
    ''' </summary>
    Private Sub MenuTree_FileSaved(ByVal FileName As String) Handles MenuTree.FileSaved
        m_recentfiles.AddRecentFile(FileName)
        Me.ResetRecentList()
    End Sub
#End Region

#Region " Support Delete using Keyboard "
    ''' <summary>
    ''' Delete and Insert reuse the Edit menu handlers. V acts only when the modifiers are exactly
    ''' Control and Shift, so adding Alt does nothing.
    ''' </summary>
    Private Sub MenuTree_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MenuTree.KeyUp
        Select Case e.KeyCode
            Case Keys.Delete
                Me.MenuEditDelete.PerformClick()
            Case Keys.Insert
                Me.MenuEditAddPage.PerformClick()
            Case Keys.V
                If e.Modifiers = (Keys.Control Or Keys.Shift) Then
                    Me.PopUpViewWebPage.PerformClick()
                End If

        End Select
    End Sub
#End Region

End Class

''' <summary>
''' RunInstaller(True) lets the installation tools find this class and call its Install, Commit,
''' Rollback and Uninstall overrides.
''' </summary>
<RunInstaller(True)> _
Public Class InstallerHelp
    Inherits System.Configuration.Install.Installer

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    ' We override the Install method to display a custom message.
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        ' The base Install runs first. After that, the folder that holds the installed assembly is
        ' found from the assemblypath context parameter.
        MyBase.Install(stateSaver)
        Dim DirPath As String = ""


        Try
            With Me.Context
                ' With no parameters DirPath stays empty, so the message about being unable to
                ' expand help also appears later.
                If .Parameters.Count = 0 Then
                    MsgBox("Install error - Dictionary.Count = 0")
                    Exit Try
                End If
                For Each o As Object In Context.Parameters.Keys
                    Dim skey As String = CType(o, String)
                    ' Keys are compared case-sensitively with a lowercase name.
                    If skey = "assemblypath" Then
                        DirPath = Context.Parameters(skey)
                    End If
                Next

            End With
        Catch ex As Exception
            MsgBox("Install error" & ex.Message & vbCrLf & ex.StackTrace)
        End Try

        If DirPath <> "" Then
            ' Cuts off the file name after the last backslash. Example: C:\App\md.exe has its last
            ' backslash at position 7, and Mid(1, 6) gives C:\App. A path without a backslash
            ' becomes empty.
            Dim Pos As Integer = InStrRev(DirPath, "\")
            If Pos > 0 Then
                DirPath = Mid(DirPath, 1, Pos - 1)
            Else
                DirPath = ""
            End If
        End If
        If DirPath <> "" Then
            ' The help.con archive is expanded into a help folder beside the assembly.
            Me.ExpandHelp(DirPath & "\help.con", DirPath & "\help")
        Else
            MsgBox("Install error - unable to expand help file")
        End If

    End Sub

    ''' <summary>
    ''' Shared so it can be called without an installer instance; File.Expand is given a caption,
    ''' the source file and the target folder.
    ''' </summary>
    Public Shared Sub ExpandHelp(ByVal HelpFile As String, ByVal HelpFolder As String)
        File.Expand("Expanding Help Files", HelpFile, HelpFolder)
    End Sub

    ' We override the Commit method to display a custom message.
    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)

        ' With no saved state, a message is shown and the base Commit is skipped.
        If savedState Is Nothing Then
            MsgBox("Commit Error !")
        Else
            MyBase.Commit(savedState)
            MsgBox("The Commit method of 'MyInstallerSample' has been called")
        End If
    End Sub

    Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
        MyBase.Rollback(savedState)
    End Sub

    ' We override the Uninstall method to display a custom message.
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)

        ' With no saved state, the base Uninstall and all file removal are skipped.
        If savedState Is Nothing Then

            MsgBox("Uninstallation Error !")

        Else
            ' After the base Uninstall, the install folder is found the same way Install finds it,
            ' and then the help, log and tool-tip files are removed from it.
            MyBase.Uninstall(savedState)

            Dim DirPath As String = ""

            Try
                With Me.Context
                    If .Parameters.Count = 0 Then
                        MsgBox("Uninstall error - Dictionary.Count = 0")
                        Exit Try
                    End If
                    For Each o As Object In Context.Parameters.Keys
                        Dim skey As String = CType(o, String)
                        If skey = "assemblypath" Then
                            DirPath = Context.Parameters(skey)
                        End If
                    Next
                End With
            Catch ex As Exception
                MsgBox("Uninstall error" & ex.Message)
            End Try

            If DirPath <> "" Then
                Dim Pos As Integer = InStrRev(DirPath, "\")
                If Pos > 0 Then
                    DirPath = Mid(DirPath, 1, Pos - 1)
                Else
                    DirPath = ""
                End If
            End If
            If DirPath <> "" Then
                File.RemoveHelp(DirPath)
                File.RemoveLogFiles(DirPath)
                File.RemoveToolTips(DirPath)
            Else
                MsgBox("Uninstall error - unable to remove help and log files")
            End If
        End If
    End Sub
End Class
