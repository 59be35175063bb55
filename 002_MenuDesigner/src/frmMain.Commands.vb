Imports System.Windows.Forms
Imports System.ComponentModel
Imports quadaRa
Imports quadaRa.Functions
Imports System.Runtime.InteropServices
Imports System.Timers

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

  Private Sub InitToolbar()
    'main buttons on the toolbar which can then be clicked on to activate menus (for Notebook users)
    With ToolBar.Buttons
      ' The order of this array sets the button indices 0 to 20 that ToolBar_ButtonClick switches
      ' on. New is 0, the style/properties drop-down ToolBarMenu is 4, Undo is 6, the expand
      ' toggle is 14 and the web display drop-down is 20. Inserting a button in the middle shifts
      ' every later Case.
      .AddRange(New ToolBarButton() _
      {Me.ToolFileNew, Me.ToolBarFileOpen, Me.ToolBarFileSave, Me.ToolBarFileSaveGenerate, Me.ToolBarMenu, _
       Me.ToolBarFilePreview, Me.ToolBarEditUndo, Me.ToolBarEditRedo, Me.ToolBarEditInsertPage, Me.ToolBarEditInsertFolder, Me.ToolBarEditNode, _
       Me.ToolBarEditDelete, Me.ToolBarEditDropIntoFolders, Me.ToolBarEditSortAsc, Me.ToolBarViewExpand, Me.ToolBarEditMoveUp, _
       Me.ToolBarEditMoveDown, Me.ToolBarEditMoveLeft, Me.ToolBarEditMoveRight, Me.ToolBarHelpContents, Me.ToolBarWebDisplay})
    End With

    With Me.ToolBar
      ' Buttons are 22 by 20 pixels. Because Wrappable is False, all the buttons stay on one row
      ' however narrow the window is.
      .ButtonSize = New System.Drawing.Size(22, 20)
      .DropDownArrows = True
      .ImageList = Me.ImageList
      .Name = "ToolBar"
      .ShowToolTips = True
      .Size = New System.Drawing.Size(424, 20)
      .TabIndex = 1
      .Wrappable = False
    End With

    With Me.ToolFileNew
      .ImageIndex = 0
      .ToolTipText = "Start a New Menu Design"
    End With

    With Me.ToolBarFileOpen
      .ImageIndex = 1
      .ToolTipText = "Open an existing Menu Design"
    End With

    With Me.ToolBarFileSave
      .ImageIndex = 2
      .ToolTipText = "Save your current Menu Design"
    End With

    With Me.ToolBarFileSaveGenerate
      .ImageIndex = 3
      .ToolTipText = "Save your current Menu Design and generate Web Menu"
    End With

    With Me.ToolBarFilePreview
      .ImageIndex = 4
      .ToolTipText = "View the Web Menu"
    End With

    ' The undo and redo buttons start with "not available" tooltips. The UnDoReDo object created
    ' in frmMenu_Load is given these two buttons together with the matching menu items.
    With Me.ToolBarEditUndo
      .ImageIndex = 5
      .ToolTipText = "Undo not currently available"
    End With

    With Me.ToolBarEditRedo
      .ImageIndex = 6
      .ToolTipText = "Redo not currently available"
    End With

    With Me.ToolBarEditInsertPage
      .ImageIndex = 7
      .ToolTipText = "Insert a new Page"
    End With

    With Me.ToolBarEditInsertFolder
      .ImageIndex = 8
      .ToolTipText = "Insert a new Folder"
    End With

    With Me.ToolBarEditNode
      ' ImageIndex values do not follow button order. This button is index 10 but uses image 19,
      ' the sort button (index 13) uses 18, and the menu button (index 4) uses 20.
      .ImageIndex = 19
      .ToolTipText = "Edit properties of the selected node"
    End With

    With Me.ToolBarEditDelete
      .ImageIndex = 9
      .ToolTipText = "Delete the selected node"
    End With

    With Me.ToolBarEditDropIntoFolders
      .ImageIndex = 10
      ' As a toggle, this button shows a pushed state. MenuToolsDropIntoFolders_Click copies its
      ' menu check into Pushed so the two stay in step.
      .Style = ToolBarButtonStyle.ToggleButton
      .ToolTipText = "Drop item into or after Folders"
    End With

    With Me.ToolBarViewExpand
      .ImageIndex = 11
      ' Pushed is set by the expand and contract handlers. ToolBar_ButtonClick chooses the
      ' direction from MenuTree.IsExpanded, not from this state.
      .Style = ToolBarButtonStyle.ToggleButton
      .ToolTipText = "Expand or contract the Menu display"
    End With

    With Me.ToolBarEditMoveUp
      .ImageIndex = 12
      .ToolTipText = "Move selected node Up the Menu"
    End With

    With Me.ToolBarEditMoveDown
      .ImageIndex = 13
      .ToolTipText = "Move selected node Down the Menu"
    End With

    With Me.ToolBarEditMoveLeft
      .ImageIndex = 14
      .ToolTipText = "Move selected node Left out of the Folder"
    End With

    With Me.ToolBarEditMoveRight
      .ImageIndex = 15
      .ToolTipText = "Move selected node Right into a Folder"
    End With

    With Me.ToolBarHelpContents
      .ImageIndex = 16
      .ToolTipText = "See the Help"
    End With

    With Me.ToolBarWebDisplay
      .ImageIndex = 17
      .ToolTipText = "Web Site Display Options"
      ' As a DropDownButton, its arrow opens ContextMenuWeb directly. A click on the button face
      ' raises ButtonClick with index 20.
      .DropDownMenu = ContextMenuWeb
      .Style = ToolBarButtonStyle.DropDownButton
    End With

    With Me.ToolBarEditSortAsc
      .ImageIndex = 18
      .ToolTipText = "Sort Folder into ascending order"
    End With

    With Me.ToolBarMenu
      .ImageIndex = 20
      .ToolTipText = "Edit Menu Style or Properties"
      .DropDownMenu = ContextMenuStyleProps
      ' This uses the same drop-down arrangement as the web button. The arrow opens
      ' ContextMenuStyleProps, and a click on the face (index 4) shows that same menu beneath the
      ' button from ToolBar_ButtonClick.
      Me.ToolBarMenu.Style = ToolBarButtonStyle.DropDownButton
    End With

  End Sub
  ''' <summary>
  ''' Sizes the four status panels and hands them to MenuStatus in the order text, new flag, time,
  ''' date. MenuStatus writes to them from then on.
  ''' </summary>
  Private Sub InitStatusBar()
    PanelNew.Width = 40
    PanelText.Width = 100
    ' The time and date panels size to their contents, and the new-flag panel is a fixed 40
    ' pixels.
    PanelIns.AutoSize = StatusBarPanelAutoSize.Contents
    PanelCaps.AutoSize = StatusBarPanelAutoSize.Contents

    PanelIns.Alignment = HorizontalAlignment.Center
    PanelCaps.Alignment = HorizontalAlignment.Center

    ' Spring lets the status text panel take whatever width the other three panels leave over.
    PanelText.AutoSize = StatusBarPanelAutoSize.Spring
    PanelText.ToolTipText = "Status/Progress"
    PanelNew.ToolTipText = "Is New flag on?"
    PanelCaps.ToolTipText = "Today's date"
    PanelIns.ToolTipText = "Current time"

    'start the new status bar
    MenuStatus.Init(PanelText, PanelNew, PanelCaps, PanelIns)
  End Sub
  ''' <summary>
  ''' Routes each toolbar click to the matching menu item's PerformClick, so the toolbar and the
  ''' menus share one set of handlers.
  ''' </summary>
  Private Sub ToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)

    ' The Case numbers are positions in ToolBar.Buttons as added in InitToolbar, not ImageIndex
    ' values.
    Select Case ToolBar.Buttons.IndexOf(e.Button)

      Case 0 'New Menu
        MenuFileNew.PerformClick()

      Case 1 'Open Menu
        MenuFileOpen.PerformClick()

      Case 2 'Save Menu
        MenuFileSave.PerformClick()

      Case 3 'Save And Generate Menu
        MenuFileSaveGenerate.PerformClick()

      Case 4 'Edit menu properties or style
        ' The point is the button's bottom-left corner in toolbar coordinates, so the menu opens
        ' directly beneath the button face.
        Dim p As New System.Drawing.Point(0, 0)
        p.X = ToolBarMenu.Rectangle.Left
        p.Y = ToolBarMenu.Rectangle.Bottom
        ContextMenuStyleProps.Show(ToolBar, p)

      Case 5 'Preview menu
        MenuFilePreview.PerformClick()

      Case 6 'Undo
        MenuEditUndo.PerformClick()

      Case 7 'Redo
        MenuEditRedo.PerformClick()

      Case 8 'Insert Page
        MenuInsertPage.PerformClick()

      Case 9 'Insert Folder
        MenuInsertFolder.PerformClick()

      Case 10 'Edit Properties
        MenuEditProperties.PerformClick()

      Case 11 'Delete
        MenuEditDelete.PerformClick()

      Case 12 'Drop into Folder Toggle
        MenuToolsDropIntoFolders.PerformClick()

      Case 13 'Sort 
        MenuEditSortAsc.PerformClick()

      Case 14 'View Toggle
        ' One button serves both directions. If the tree is expanded the click contracts it,
        ' otherwise it expands it, and those handlers set the button's Pushed state.
        If MenuTree.IsExpanded Then
          MenuViewNodesContract.PerformClick()
        Else
          MenuViewNodesExpand.PerformClick()
        End If

      Case 15 'Move Up
        MenuEditMoveUp.PerformClick()

      Case 16 'Move down
        MenuEditMoveDown.PerformClick()

      Case 17 'Move left
        MenuEditMoveLeft.PerformClick()

      Case 18 'Move right
        MenuEditMoveRight.PerformClick()

      Case 19 'Help
        MenuHelpContents.PerformClick()

      Case 20 'Web Site Forms
        ' SetWebSitePopUp is called both before the checks and after the clicks. The If tests run
        ' in sequence, and each one reads the Checked state left by the clicks before it.
        SetWebSitePopUp()
        If MenuTreeOnly.Checked Then MenuPreview.PerformClick()
        If MenuPreview.Checked Then MenuPreviewOnly.PerformClick()
        If MenuPreviewOnly.Checked Then MenuStatistics.PerformClick()
        If MenuStatistics.Checked Then MenuSource.PerformClick()
        If MenuSource.Checked Then MenuLinks.PerformClick()
        If MenuLinks.Checked Then MenuTreeOnly.PerformClick()
        SetWebSitePopUp()

    End Select
  End Sub
#Region " Main form declarations"
  'additional menu item values defined in designer

#End Region
#Region " Menu Initialisation"
  ''' <summary>
  ''' Startup order matters here. Recent files and undo/redo are prepared before the form is shown.
  ''' Preferences are read before LoadStartFile, so a file opened at start-up gets the saved
  ''' drop-into-folders value through StartMenu.
  ''' </summary>
  Private Sub frmMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'reset the recent files list
    ResetRecentList()

    'set up undo/redo
    mUnDoReDo = New quadaRa.UnDoReDo(5, MenuEditUndo, MenuEditRedo, ToolBarEditUndo, ToolBarEditRedo)
    ' The undo object raises these events with a file name. SaveStatus writes the current tree to
    ' that file, and RestoreStatus reads one back.
    AddHandler mUnDoReDo.SaveStatus, AddressOf SaveStatus
    AddHandler mUnDoReDo.RestoreStatus, AddressOf RestoreStatus

    Config.GetFormPosition(Me, "Main") 'last to make sure screen size has finished being set
    Me.Show()

    'show tips at startup
    Dim t As New quadaRa.TipOfTheDay(Functions.File.AppPath + "\tips")
    If t.ShowAtStartUp Then t.ShowDialog()

    'set initial size
    MenuWindowArrange.Checked = True

    'setup registration information
    m_Registration = New quadaRa.Registration(60) '60 uses maximum

    ' With no design open, commands start in the Initial state. StartMenu switches them to Open
    ' after a design loads.
    SetCommands(CmdStatus.Initial)

    ' Each tick runs OnTimedEvent, which refreshes the date and time panels through MenuStatus.
    aTimer.SynchronizingObject = Me
    AddHandler aTimer.Elapsed, New ElapsedEventHandler(AddressOf OnTimedEvent)

    'Set the Interval to half a second.
    aTimer.Interval = 500
    aTimer.Enabled = True
    aTimer.AutoReset = True 'cycle

    'initialise preferences
    mPreferences = New Preferences()

    'used to set the dropintofolders control BEFORE the push button appears (for start and open menu)
    Dim pu As Preferences.Type = Preferences.Type.ConfirmDelete
    ' mPreferences is indexed by a Preferences.Type value. The checks are set directly rather than
    ' through a click, so no toggle handler runs here; the tree picks the drop-into-folders value
    ' up later in StartMenu.
    MenuToolsConfirmDelete.Checked = mPreferences(pu)
    pu = Preferences.Type.DropIntoFolders
    MenuToolsDropIntoFolders.Checked = mPreferences(pu)

    ' The indicator takes its starting value from the menu check just set.
    ' MenuToolsPreference_Click updates it whenever preferences are edited.
    mConfirmDelete = New quadaRa.OnOffIndicator("ConfirmDelete", MenuToolsConfirmDelete.Checked)
    mConfirmDelete.Value = MenuToolsConfirmDelete.Checked

    LoadStartFile()


  End Sub
  ''' <summary>
  ''' Opens the file named in mStartFileName, if there is one. An empty name or a path that does not
  ''' exist is skipped without any message.
  ''' </summary>
  Private Sub LoadStartFile()

    'used to load a file at start up (dragged onto the menu command file or double clicked)
    If mStartFileName <> "" Then
      If System.IO.File.Exists(mStartFileName) Then
        StartMenu(StartMenuType.StartFile)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns the help folder under the application path with a trailing backslash, so callers can
  ''' append a file name directly.
  ''' </summary>
  Shared ReadOnly Property HelpFile() As String
    Get
      Return quadaRa.Functions.File.AppPath + "\help\"
    End Get
  End Property
  ''' <summary>
  ''' Runs from the System.Timers Elapsed event every 500 ms, not from a form event.
  ''' </summary>
  Private Sub OnTimedEvent(ByVal source As Object, ByVal e As ElapsedEventArgs)

    MenuStatus.UpdateDateTime()

  End Sub
  ''' <summary>
  ''' Rebuilds the separator and the four recent-file menu items from m_recentfiles. It is called at
  ''' load and after each successful open.
  ''' </summary>
  Private Sub ResetRecentList()

    m_recentfiles.ResetRecentList(MenuRecentSep, Recent1, Recent2, Recent3, Recent4)

  End Sub

#End Region
#Region " Edit Menu Commands"
  Private Sub MenuEditAddPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditAddPage.Click

    MenuTree.AddPage()
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuEditAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditAddFolder.Click

    MenuTree.AddFolder()
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditDelete.Click

    ' Nothing happens without a selection. DirectCast throws if the selected node is not a
    ' MenuNode. After deletion, the properties form and the web site colouring are refreshed.
    If MenuTree.SelectedNode Is Nothing Then Exit Sub
    Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
    m.Delete()
    MDProperties.UpdateDisplayStatus()
    MDWebSite.ReColour(True, Nothing)

  End Sub
  ''' <summary>
  ''' Keeps the expand and contract commands mutually exclusive. It also pushes the toolbar toggle
  ''' to show the expanded state.
  ''' </summary>
  Private Sub MenuViewNodesExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewNodesExpand.Click

    MenuTree.ExpandMenu()
    MenuViewNodesContract.Enabled = True
    MenuViewNodesExpand.Enabled = False
    ToolBarViewExpand.Pushed = True

  End Sub
  ''' <summary>
  ''' Mirrors the expand handler: only Expand stays enabled, and the toolbar toggle is released.
  ''' </summary>
  Private Sub MenuViewNodesContract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewNodesContract.Click

    MenuTree.CollapseMenu()
    MenuViewNodesContract.Enabled = False
    MenuViewNodesExpand.Enabled = True
    ToolBarViewExpand.Pushed = False

  End Sub
  Private Sub MenuInsertPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuInsertPage.Click

    ' When no node is selected, Nothing is passed and MenuTree.InsertPage decides where the page
    ' goes. MenuInsertFolder_Click follows the same pattern.
    If MenuTree.SelectedNode IsNot Nothing Then
      Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
      MenuTree.InsertPage(m)
    Else
      MenuTree.InsertPage(Nothing)
    End If
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuInsertFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuInsertFolder.Click

    If MenuTree.SelectedNode IsNot Nothing Then
      Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
      MenuTree.InsertFolder(m)
    Else
      MenuTree.InsertFolder(Nothing)
    End If
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuEditExcludefromMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditExcludefromMenu.Click

    If MenuTree.SelectedNode Is Nothing Then Exit Sub
    Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
    ' After the toggle, the menu check is read back from the node's ExcludedFromMenu rather than
    ' flipped, so it matches the node. EndTransaction is given a label naming the change.
    m.ToggleExcluded()
    MenuEditExcludefromMenu.Checked = m.ExcludedFromMenu
    EndTransaction("Toggle Exclude from Menu", "")
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuEditResetNewFlags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditResetNewFlags.Click

    MenuTree.ResetNewFlags()
    MDProperties.UpdateDisplayStatus()

  End Sub
#End Region
#Region " Tools Menu Commands"
  ''' <summary>
  ''' The check is flipped by hand, then copied to the toolbar toggle and, when a design is open, to
  ''' the tree. MenuTree is Nothing before any design is opened, which is why the guard is needed.
  ''' </summary>
  Private Sub MenuToolsDropIntoFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuToolsDropIntoFolders.Click

    'toggle dropintofolders
    MenuToolsDropIntoFolders.Checked = Not MenuToolsDropIntoFolders.Checked
    ToolBarEditDropIntoFolders.Pushed = MenuToolsDropIntoFolders.Checked
    If MenuTree IsNot Nothing Then
      MenuTree.DropIntoFolders = MenuToolsDropIntoFolders.Checked
    End If

  End Sub
  ''' <summary>
  ''' Shows the preferences in a modal edit form. Only after the form closes are the two preferences
  ''' read back into the menu checks and the confirm-delete indicator.
  ''' </summary>
  Private Sub MenuToolsPreference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuToolsPreference.Click

    'tools to set the user preferences
    Dim ef As New quadaRa.frmEditForm("User Preferences", "Pref")
    Dim Panel As Panel = ef.Panel
    mPreferences.CreatePropertiesMenu(Panel)
    ef.ShowDialog()
    ef.Dispose()
    ef = Nothing

    'update the menu checks
    Dim pu As Preferences.Type = Preferences.Type.ConfirmDelete
    MenuToolsConfirmDelete.Checked = mPreferences(pu)
    mConfirmDelete.Value = MenuToolsConfirmDelete.Checked
    pu = Preferences.Type.DropIntoFolders
    MenuToolsDropIntoFolders.Checked = mPreferences(pu)
    ToolBarEditDropIntoFolders.Pushed = MenuToolsDropIntoFolders.Checked
    If MenuTree IsNot Nothing Then
      MenuTree.DropIntoFolders = MenuToolsDropIntoFolders.Checked
    End If

  End Sub
  'end user preferences
#End Region
#Region "Move Code"
  ''' <summary>
  ''' Each move shows the hourglass, moves the selected node, closes the change with EndTransaction
  ''' under a label, and refreshes the properties form. Without a selection nothing happens. The
  ''' other three move handlers follow the same steps.
  ''' </summary>
  Private Sub MenuEditMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditMoveUp.Click

    If MenuTree.SelectedNode Is Nothing Then Exit Sub
    ProgServices.MouseHourGlass()
    Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
    m.MoveUp()
    EndTransaction("Move Up", "")
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuEditMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditMoveDown.Click

    If MenuTree.SelectedNode Is Nothing Then Exit Sub
    ProgServices.MouseHourGlass()
    Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
    m.MoveDown()
    EndTransaction("Move Down", "")
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuEditMoveLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditMoveLeft.Click

    If MenuTree.SelectedNode Is Nothing Then Exit Sub
    ProgServices.MouseHourGlass()
    Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
    m.MoveLeft()
    EndTransaction("Move Left", "")
    MDProperties.UpdateDisplayStatus()

  End Sub
  Private Sub MenuEditMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditMoveRight.Click

    If MenuTree.SelectedNode Is Nothing Then Exit Sub
    ProgServices.MouseHourGlass()
    Dim m As ixberoThisApp.MenuNode = DirectCast(MenuTree.SelectedNode, ixberoThisApp.MenuNode)
    m.MoveRight()
    EndTransaction("Move Right", "")
    MDProperties.UpdateDisplayStatus()

  End Sub
#End Region
#Region " Open and Close Commands"
  ''' <summary>
  ''' New, Open, Open Sample and Close all go through StartMenu, which first asks any open design to
  ''' close.
  ''' </summary>
  Private Sub MenuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileNew.Click

    StartMenu(StartMenuType.NewMenu)

  End Sub
  Private Sub MenuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileOpen.Click

    StartMenu(StartMenuType.OpenMenu)

  End Sub

  Private Sub MenuFileOpenSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileOpenSample.Click
    StartMenu(StartMenuType.OpenSample)
  End Sub
  ''' <summary>
  ''' OKtoCloseForms is set to True before the child forms are closed, and StartMenu sets it back to
  ''' False once replacements exist. The design form is disposed as well as closed, while the web
  ''' site and properties forms are only closed. The Window menu checks are cleared to match.
  ''' </summary>
  Private Sub RemoveForms()

    OKtoCloseForms = True

    If MenuTree IsNot Nothing Then MenuTree = Nothing

    If MDTreeDesign IsNot Nothing Then
      MDTreeDesign.Close()
      MDTreeDesign.Dispose()
      MDTreeDesign = Nothing
    End If

    If MDWebSite IsNot Nothing Then
      MDWebSite.Close()
      MDWebSite = Nothing
    End If

    If MDProperties IsNot Nothing Then
      MDProperties.Close()
      MDProperties = Nothing
    End If

    MenuWindowWeb.Checked = False
    MenuWindowMenu.Checked = False
    MenuWindowProps.Checked = False

  End Sub
  'main function to start and setup a menu
  Private Sub StartMenu(ByVal opt As StartMenuType)


    ' MenuClose can set Cancel on this object. StartMenu then returns and leaves the current
    ' design and its forms untouched.
    Dim e As New CancelEventArgs

    DisplayStatusText = "Initialising..."

    'now conclude data collection if anything has been entered
    Me.Text = "Menu Designer 3.2"

    ' If a design is already open, it is asked to close first. Its forms are removed only when
    ' that close is not cancelled.
    If MenuTree IsNot Nothing Then
      MenuTree.MenuClose(e)

      'check cancel
      If e.Cancel Then
        Exit Sub
      End If

      'clear the old menu
      RemoveForms()
    End If

    'set initial commands and push buttons
    SetCommands(CmdStatus.Initial)
    ' Close takes the same path as opening: the old design is closed and the commands are reset.
    ' It then stops before any new forms are built.
    If opt = StartMenuType.Close Then
      Exit Sub
    End If

    'set up screen
    MouseHourGlass()

    SuspendLayout()

    ' The design form becomes an MDI child straight away, and the tree is built on its panel so
    ' the loader has somewhere to draw. The properties and web site forms are parented only after
    ' a load succeeds.
    MDTreeDesign = New frmMenuDesign()
    MDTreeDesign.MdiParent = Me
    MenuTree = New ixberoThisApp.MenuTree(MDTreeDesign.Panel)

    MDProperties = New frmProperties()
    MDWebSite = New WebSiteForm()

    ' OKtoCloseForms stays False from here until RemoveForms runs again.
    OKtoCloseForms = False

    'load the file or start wizard
    Dim Cancelled As Boolean = True
    ' Each option loads through its own routine. Cancelled ends up True when a design was loaded,
    ' and a False result runs the teardown below. For example, clicking Recent3 with only two
    ' recent files gets False back from OpenRecent.
    Select Case opt
      Case StartMenuType.NewMenu
        'New Menu
        inNewWizard = True
        ' inNewWizard is True only while the wizard runs, which makes SaveStatus skip undo
        ' snapshots during that time.
        Cancelled = MenuTree.MenuNewWizard() 'new menu
        inNewWizard = False

      Case StartMenuType.OpenMenu
        'Open Menu
        Cancelled = MenuTree.MenuOpen()

      Case StartMenuType.Recent1
        Cancelled = OpenRecent(1)

      Case StartMenuType.Recent2
        Cancelled = OpenRecent(2)

      Case StartMenuType.Recent3
        Cancelled = OpenRecent(3)

      Case StartMenuType.Recent4
        Cancelled = OpenRecent(4)

      Case StartMenuType.StartFile
        Cancelled = MenuTree.OpenRecent(mStartFileName)

      Case StartMenuType.OpenSample
        Cancelled = MenuTree.MenuOpenSample()

      Case Else
        Cancelled = MenuTree.MenuOpen()

    End Select

    ' This is the teardown after a failed or abandoned load. The tree is closed and released, the
    ' status text is cleared, the new forms are removed, and layout is resumed to match the
    ' SuspendLayout above.
    If Not Cancelled Then
      MenuTree.Close()
      MenuTree = Nothing
      DisplayStatusText = ""
      RemoveForms()
      ResumeLayout(False)
      Exit Sub
    End If

    MDProperties.MdiParent = Me
    MDWebSite.MdiParent = Me

    'add treeview to the form

    MDTreeDesign.Panel.Controls.Add(MenuTree)
    MenuTree.Dock = DockStyle.Fill
    ' All forms stay hidden while they are arranged. They are then shown and arranged again, and
    ' the design form is activated last.
    MenuTree.Visible = False
    MDTreeDesign.Visible = False
    MDWebSite.Visible = False
    MDProperties.Visible = False

    Arrange(0.5, 0.6)
    MDTreeDesign.Show()
    MDProperties.Show()
    MDWebSite.Show()
    Arrange(0.5, 0.6)
    MDTreeDesign.Activate()

    ResumeLayout(False)

    ' Handlers are attached only after the tree is on the form. Each StartMenu call creates a new
    ' MenuTree, so these are added once per tree.
    AddHandler MenuTree.AfterSelect, AddressOf MenuTree_AfterSelect 'when a tree item is selected
    AddHandler MenuTree.MouseUp, AddressOf MenuTree_MouseUp
    AddHandler MenuTree.DragDrop, AddressOf MenuTree_DragDrop
    AddHandler MenuTree.DragEnter, AddressOf MenuTree_DragEnter
    AddHandler MenuTree.DragOver, AddressOf MenuTree_DragOver
    MenuTree.HideSelection = False
    MenuTree.AllowDrop = True

    MenuTree.Dock = DockStyle.Fill
    MenuTree.Width = 240

    ' The loaded file goes to the recent list, and the menu entries are rebuilt so it appears at
    ' once.
    m_recentfiles.AddRecentFile(MenuTree.FileName)

    ResetRecentList()

    ' The web site form is pointed at the web directory stored in the loaded design's properties.
    MDWebSite.Directory = MenuTree.MenuProperties.WebDirectory

    'set up the properties form
    If MenuTree.RootNode Is Nothing Then
      MenuTree.MenuClose(e)
      'check cancel
      If e.Cancel Then
        Exit Sub
      End If
      MenuTree = Nothing
      Exit Sub
    End If

    'set up all the forms
    MenuTree.Visible = True
    ' Commands switch to Open, and the view starts with only Expand enabled. The tree takes the
    ' current drop-into-folders check.
    SetCommands(CmdStatus.Open)
    MenuViewNodesContract.Enabled = False
    MenuViewNodesExpand.Enabled = True
    SetMenuViewCheckMark()
    MDProperties.InitialStatus(MenuTree)
    MenuTree.DropIntoFolders = MenuToolsDropIntoFolders.Checked


  End Sub
  'open the recent file
  Private Function OpenRecent(ByVal no As Integer) As Boolean

    'called when a recent file item is clicked
    Dim filename As String
    ' cancel starts as False, so the error path below returns False and StartMenu treats it as a
    ' failed open.
    Dim cancel As Boolean = False
    Dim recentfiles As ArrayList = m_recentfiles.GetFileList()
    ' no is 1-based while the list is 0-based, so no = 1 reads item 0. Any value outside 1 to
    ' Count shows a program error instead.
    If no < 1 Or no > recentfiles.Count Then
      ProgErr("Program error", "Recent file does not exist", MsgBoxStyle.OkOnly)
    Else
      filename = Convert.ToString(recentfiles(no - 1))
      cancel = MenuTree.OpenRecent(filename)
    End If
    Return cancel

  End Function
#End Region
#Region " Save and Restore Code"
  'for new save functions
  Private Sub SaveStatus(ByVal filename As String)

    Dim FileNum As Integer

    ' While the new-menu wizard runs, no snapshot is written.
    If inNewWizard Then Exit Sub 'dont save in new menu

    ' FreeFile supplies an unused file number for the Visual Basic file functions. OpenMode.Output
    ' creates or truncates the file, so any earlier snapshot with this name is replaced.
    FileNum = FreeFile()
    Try
      FileOpen(FileNum, filename, OpenMode.Output)
    Catch e As Exception
      ' If the file cannot be opened, the undo object is told through FileError with the
      ' exception, and no snapshot is written.
      mUnDoReDo.FileError(quadaRa.UnDoReDo.FileErr.Saving, e)
      FileClose(FileNum)
      Exit Sub
    End Try

    ' The file is opened even when there is no tree, in which case it is left empty.
    If Not MenuTree Is Nothing Then
      MenuTree.MenuWrite(FileNum, filename)
    End If

    FileClose(FileNum)

  End Sub
  ''' <summary>
  ''' Reads a snapshot written by SaveStatus back into the current tree, then refreshes the
  ''' properties display.
  ''' </summary>
  Private Sub RestoreStatus(ByVal FileName As String)

    '..................FileOpen, FileClose, etc is to use low level disk read/writes

    Dim FileNum As Integer

    FileNum = FreeFile()
    Try
      FileOpen(FileNum, FileName, OpenMode.Input)
    Catch e As Exception
      mUnDoReDo.FileError(quadaRa.UnDoReDo.FileErr.Restoring, e)
      FileClose(FileNum)
      Exit Sub
    End Try

    If MenuTree IsNot Nothing Then

      ' Existing nodes are cleared before MenuRead fills the tree from the snapshot.
      MenuTree.Nodes.Clear()
      If Not MenuTree.MenuRead(FileNum, FileName, True) Then
      End If

    End If

    FileClose(FileNum)
    MDProperties.DisplayStatus()

  End Sub
  Private Sub MenuFileClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileClose.Click

    ' Closes the design through StartMenu, where MenuClose can still cancel it.
    StartMenu(StartMenuType.Close)

  End Sub
  Private Sub MenuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileSave.Click

    ' These file handlers need an open design, because MenuTree is used without a Nothing check.
    ' After saving, InitialiseTransaction is called with a label for the save; a cancelled save
    ' leaves the design changed and its transactions as they were.
    MenuTree.MenuSave()
    If Not HasItChanged() Then InitialiseTransaction("Save")
    MDProperties.DisplayStatus()

  End Sub
  Private Sub MenuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileSaveAs.Click

    MenuTree.MenuSaveAs()
    If Not HasItChanged() Then InitialiseTransaction("Save As")
    MDProperties.DisplayStatus()

  End Sub
  Private Sub MenuFileGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileGenerate.Click

    ' Generates without saving and without calling InitialiseTransaction, unlike Save & Generate.
    MenuTree.MenuGenerate()

  End Sub
  Private Sub MenuFileSaveGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileSaveGenerate.Click

    ' Saves, then generates, then calls InitialiseTransaction once for the pair.
    MenuTree.MenuSave()
    MenuTree.MenuGenerate()
    If Not HasItChanged() Then InitialiseTransaction("Save & Generate")
    MDProperties.DisplayStatus()

  End Sub
  Private Sub MenuFilePreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFilePreview.Click

    ' Preview needs the generated menu file name from the design properties. If that name is
    ' empty, a message is shown and MenuPreview is never called.
    If MenuTree.MenuProperties.GenMenuFileName = "" Then
      MsgBox("Name of Generated Menu File is not set - unable to preview menu")
      Exit Sub
    End If
    MenuTree.MenuPreview()

  End Sub
#End Region
#Region " Cut, Copy and Paste"
  'copy cut paste

  Private Sub MenuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditCut.Click

    ' Cut, Copy and Paste each pass the focused field to ClipBoard.
    ClipBoard.Cut(FocusedField())

  End Sub
  Private Sub MenuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditCopy.Click

    ClipBoard.Copy(FocusedField())

  End Sub
  Private Sub MenuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditPaste.Click

    ClipBoard.Paste(FocusedField())

  End Sub
  ''' <summary>
  ''' The active control of the active window, followed down to the ep* panel or the plain control
  ''' that has the focus.
  ''' </summary>
  Private Function FocusedField() As Control
    Dim Field As Control = Me.ActiveControl
    While Not TypeOf Field Is quadaRa.epPanel AndAlso TypeOf Field Is ContainerControl AndAlso CType(Field, ContainerControl).ActiveControl IsNot Nothing
      Field = CType(Field, ContainerControl).ActiveControl
    End While
    Return Field
  End Function
#End Region

End Class
