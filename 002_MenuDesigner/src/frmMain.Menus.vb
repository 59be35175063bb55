Option Strict On
Option Explicit On 
Imports quadaRa
Imports System.IO
Imports quadaRa.myClipboard
Imports System.Text
Imports System.Text.RegularExpressions 'ADDED BY ADMINISTRATOR ON 4/29/2004 2:35:05 PM
Imports System.Exception
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Builds the whole main menu bar by hand from IconMenuItem objects instead of through the
    ''' designer. The leading number is only an argument to the IconMenuItem constructor. Where an
    ''' item appears comes from the AddRange lists further down, so a new entry must be both created
    ''' here and added to its parent's list. For example, MenuViewUndo is built with 4 but appears
    ''' first under View.
    ''' </summary>
    Private Sub MenuInitializeComponent()
        ' This replaces whatever components held after InitializeComponent ran in New. Dispose
        ' only disposes the container this field holds at the end.
        Me.components = New System.ComponentModel.Container
        ' The bar is built up completely before it is attached to the form at the end of this
        ' method.
        Me.MainMenu = New System.Windows.Forms.MainMenu

        'MenuFile
        Me.MenuFile = New quadaRa.IconMenuItem(0, "&File")
        ' Items with a Shortcut argument get a keyboard accelerator, and the "&" in the text marks
        ' the Alt access key. Here that gives Ctrl+N and Alt then N.
        Me.MenuFileNew = New quadaRa.IconMenuItem(0, "&New...", "znew.ico", CType(System.Windows.Forms.Shortcut.CtrlN, System.Windows.Forms.Shortcut))
        Me.MenuFileOpen = New quadaRa.IconMenuItem(1, "&Open...", "zopen.ico", CType(System.Windows.Forms.Shortcut.CtrlO, System.Windows.Forms.Shortcut))
        Me.MenuFileOpenSample = New quadaRa.IconMenuItem(2, "Open Sample")
        Me.MenuFileClose = New quadaRa.IconMenuItem(3, "&Close")
        ' An item whose text is "-" is shown as a separator line by the WinForms menu.
        Me.MenuItem25 = New quadaRa.IconMenuItem(4, "-")
        Me.MenuFileSave = New quadaRa.IconMenuItem(5, "Save", "zsave.ico", CType(System.Windows.Forms.Shortcut.CtrlS, System.Windows.Forms.Shortcut))
        Me.MenuFileSaveAs = New quadaRa.IconMenuItem(6, "Save &As...")
        Me.MenuItem15 = New quadaRa.IconMenuItem(7, "-")

        'KEEP MenuFileMenu
        Me.MenuFileMenu = New quadaRa.IconMenuItem(8, "Menu", "page-def-home.ico")
        ' Numbering restarts at 0 inside every submenu. Style and Properties are children of
        ' MenuFileMenu, not of File.
        Me.MenuFileMenuStyle = New quadaRa.IconMenuItem(0, "Style")
        Me.MenuFileMenuProperties = New quadaRa.IconMenuItem(1, "Properties")

        Me.MenuFileGenerate = New quadaRa.IconMenuItem(9, "Generate Menu Files")
        ' "&&" shows a literal ampersand rather than marking an access key.
        Me.MenuFileSaveGenerate = New quadaRa.IconMenuItem(10, "Save && Generate Menu Files", "zsaveboth.ico")
        Me.MenuFileImport = New quadaRa.IconMenuItem(11, "Import")
        Me.MenuFilePreview = New quadaRa.IconMenuItem(12, "Preview", "zpreview.ico")
        Me.MenuItem44 = New quadaRa.IconMenuItem(13, "-")
        Me.MenuFilePrintSetup = New quadaRa.IconMenuItem(14, "Print Setup")
        Me.MenuFilePrintPreview = New quadaRa.IconMenuItem(15, "Print Preview")
        Me.MenuFilePrint = New quadaRa.IconMenuItem(16, "Print")
        Me.MenuItem46 = New quadaRa.IconMenuItem(17, "-")
        Me.MenuFileExit = New quadaRa.IconMenuItem(18, "E&xit")

        ' The four Recent entries match the capacity of 4 given to RecentFiles in New. Only
        ' Recent1 carries a shortcut, Ctrl+F1.
        Me.MenuRecentSep = New quadaRa.IconMenuItem(19, "-")
        Me.Recent1 = New quadaRa.IconMenuItem(20, "Recent1", CType(System.Windows.Forms.Shortcut.CtrlF1, System.Windows.Forms.Shortcut))
        Me.Recent2 = New quadaRa.IconMenuItem(21, "Recent2")
        Me.Recent3 = New quadaRa.IconMenuItem(22, "Recent3")
        Me.Recent4 = New quadaRa.IconMenuItem(23, "Recent4")

        'MenuEdit
        Me.MenuEdit = New quadaRa.IconMenuItem(1, "Edit")
        Me.MenuEditUndo = New quadaRa.IconMenuItem(0, "Undo", "zundo.ico")
        Me.MenuEditRedo = New quadaRa.IconMenuItem(1, "Redo", "zredo.ico")
        Me.MenuItem30 = New quadaRa.IconMenuItem(2, "-")
        ' Ctrl+X, Ctrl+C and Ctrl+V are claimed by the menu here, so the form receives these keys
        ' through the menu items.
        Me.MenuEditCut = New quadaRa.IconMenuItem(3, "Cut", CType(System.Windows.Forms.Shortcut.CtrlX, System.Windows.Forms.Shortcut))
        Me.MenuEditCopy = New quadaRa.IconMenuItem(4, "Copy", CType(System.Windows.Forms.Shortcut.CtrlC, System.Windows.Forms.Shortcut))
        Me.MenuEditPaste = New quadaRa.IconMenuItem(5, "Paste", CType(System.Windows.Forms.Shortcut.CtrlV, System.Windows.Forms.Shortcut))
        Me.MenuItem43 = New quadaRa.IconMenuItem(6, "-")
        Me.MenuEditAdd = New quadaRa.IconMenuItem(7, "Add")
        Me.MenuEditAddPage = New quadaRa.IconMenuItem(0, "Page")
        Me.MenuEditAddFolder = New quadaRa.IconMenuItem(1, "Folder")
        ' Delete is bound to Ctrl+Del rather than plain Del.
        Me.MenuEditDelete = New quadaRa.IconMenuItem(8, "Delete", "zdelete.ico", CType(System.Windows.Forms.Shortcut.CtrlDel, System.Windows.Forms.Shortcut))
        Me.MenuItem35 = New quadaRa.IconMenuItem(9, "-")
        Me.MenuEditProperties = New quadaRa.IconMenuItem(10, "Properties", "PEN04.ICO")
        Me.MenuEditConvertFP = New quadaRa.IconMenuItem(11, "Convert F<>P")
        Me.MenuEditMove = New quadaRa.IconMenuItem(12, "Move")
        Me.MenuEditMoveUp = New quadaRa.IconMenuItem(0, "Up", "zup.ico")
        Me.MenuEditMoveDown = New quadaRa.IconMenuItem(1, "Down", "zdown.ico")
        Me.MenuEditMoveLeft = New quadaRa.IconMenuItem(2, "Left", "zleft.ico")
        Me.MenuEditMoveRight = New quadaRa.IconMenuItem(3, "Right", "zright.ico")
        Me.MenuEditExcludefromMenu = New quadaRa.IconMenuItem(13, "Exclude from Menu")
        Me.MenuEditResetNewFlags = New quadaRa.IconMenuItem(14, "Reset New Flags")
        Me.MenuItem36 = New quadaRa.IconMenuItem(15, "-")
        Me.MenuEditSort = New quadaRa.IconMenuItem(16, "Sort Folder")
        Me.MenuEditSortAsc = New quadaRa.IconMenuItem(0, "Ascending", "zsortaz.ico")
        Me.MenuEditSortDes = New quadaRa.IconMenuItem(1, "Descending")


        'MenuInsert
        Me.MenuInsert = New quadaRa.IconMenuItem(2, "Insert")
        Me.MenuInsertPage = New quadaRa.IconMenuItem(0, "Page", "znewpage.ico", CType(System.Windows.Forms.Shortcut.CtrlP, System.Windows.Forms.Shortcut))
        Me.MenuInsertFolder = New quadaRa.IconMenuItem(1, "Folder", "zCLSDFOLD.ico", CType(System.Windows.Forms.Shortcut.CtrlF, System.Windows.Forms.Shortcut))

        'MenuView
        Me.MenuView = New quadaRa.IconMenuItem(3, "View")
        Me.MenuViewReset = New quadaRa.IconMenuItem(0, "Reset")
        Me.MenuViewText = New quadaRa.IconMenuItem(1, "Text")
        Me.MenuViewTextTitle = New quadaRa.IconMenuItem(0, "Title")
        Me.MenuViewTextURl = New quadaRa.IconMenuItem(1, "URL")
        Me.MenuViewTextMouseOver = New quadaRa.IconMenuItem(2, "MouseOver")
        Me.MenuViewTextTarget = New quadaRa.IconMenuItem(3, "Target")
        ' MenuItem3 is the Symbols submenu under View > Text, and holds the Open and Closed items
        ' created next.
        Me.MenuItem3 = New quadaRa.IconMenuItem(4, "Symbols")
        Me.MenuViewTextSymbolOpen = New quadaRa.IconMenuItem(0, "Open")
        Me.MenuViewTextSymbolClosed = New quadaRa.IconMenuItem(1, "Closed")

        Me.MenuViewSymbol = New quadaRa.IconMenuItem(2, "Symbol")
        Me.MenuViewSymbolNormal = New quadaRa.IconMenuItem(0, "Normal")
        Me.MenuViewSymbolURLStatus = New quadaRa.IconMenuItem(1, "URL Status")
        Me.MenuViewSymbolNewFlag = New quadaRa.IconMenuItem(2, "New Flag")

        Me.MenuViewNodes = New quadaRa.IconMenuItem(3, "Nodes", "ztree.ico")
        Me.MenuViewNodesExpand = New quadaRa.IconMenuItem(0, "Expand")
        Me.MenuViewNodesContract = New quadaRa.IconMenuItem(1, "Contract")
        ' Created last with 4 but placed first in the View list, so it appears above Reset.
        Me.MenuViewUndo = New quadaRa.IconMenuItem(4, "Undo Status")

        'MenuWebSite
        Me.MenuWebSite = New quadaRa.IconMenuItem(4, "Web Site")

        'MenuTools
        Me.MenuTools = New quadaRa.IconMenuItem(5, "Tools")
        Me.MenuToolsConfirmDelete = New quadaRa.IconMenuItem(0, "Confirm Delete")
        Me.MenuToolsDropIntoFolders = New quadaRa.IconMenuItem(1, "Drop into folders")
        Me.MenuToolsPreference = New quadaRa.IconMenuItem(2, "User Preferences")

        'MenuWindow
        Me.MenuWindow = New quadaRa.IconMenuItem(6, "Window")
        Me.MenuWindowArrange = New quadaRa.IconMenuItem(0, "Dock")
        Me.MenuWindowCascade = New quadaRa.IconMenuItem(1, "Cascade")
        Me.MenuWindowTileHorizontal = New quadaRa.IconMenuItem(2, "Arrange Horizontal")
        Me.MenuWindowTileVertical = New quadaRa.IconMenuItem(3, "Arrange Vertical")
        Me.MenuWindowSep = New quadaRa.IconMenuItem(4, "-")
        Me.MenuWindowMenu = New quadaRa.IconMenuItem(5, "Menu Design")
        Me.MenuWindowWeb = New quadaRa.IconMenuItem(6, "Web Site")
        Me.MenuWindowProps = New quadaRa.IconMenuItem(7, "Properties")

        'Menu Help()
        Me.MenuHelp = New quadaRa.IconMenuItem(7, "Help")
        Me.MenuHelpContents = New quadaRa.IconMenuItem(0, "Contents...", "zhelp.ico", CType(System.Windows.Forms.Shortcut.F1, System.Windows.Forms.Shortcut))
        ' The Help numbers run 0, 2, 3, 4, 5 with no 1. The AddRange list below still shows the
        ' five items one after another.
        Me.MenuHelpTipOfDay = New quadaRa.IconMenuItem(2, "Tip of the Day...", "lighton.ico")
        Me.MenuHelpRegistration = New quadaRa.IconMenuItem(3, "Registration...")
        Me.MenuHelpSupport = New quadaRa.IconMenuItem(4, "Support...")
        Me.MenuHelpAbout = New quadaRa.IconMenuItem(5, "About")

        ' Paired with ResumeLayout(False) at the end, so adding menu items triggers no layout
        ' passes.
        Me.SuspendLayout()
        ' Fixes the order of the top-level bar: File, Edit, Insert, View, Web Site, Tools, Window,
        ' Help.
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuEdit, Me.MenuInsert, Me.MenuView, Me.MenuWebSite, Me.MenuTools, Me.MenuWindow, Me.MenuHelp})
        'file
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFileNew, Me.MenuFileOpen, Me.MenuFileOpenSample, Me.MenuFileClose, _
                                                                            Me.MenuItem25, Me.MenuFileSave, Me.MenuFileSaveAs, Me.MenuItem15, Me.MenuFileMenu, _
                                                                            Me.MenuFileGenerate, Me.MenuFileSaveGenerate, Me.MenuFileImport, Me.MenuFilePreview, Me.MenuItem44, Me.MenuFilePrintSetup, Me.MenuFilePrintPreview, Me.MenuFilePrint, Me.MenuItem46, Me.MenuFileExit, Me.MenuRecentSep, Me.Recent1, Me.Recent2, Me.Recent3, _
                                                                            Me.Recent4})
        'file > menu
        Me.MenuFileMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFileMenuStyle, Me.MenuFileMenuProperties})

        'edit
        Me.MenuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuEditUndo, Me.MenuEditRedo, Me.MenuItem30, Me.MenuEditCut, Me.MenuEditCopy, _
                                     Me.MenuEditPaste, Me.MenuItem43, Me.MenuEditAdd, Me.MenuEditDelete, _
                                     Me.MenuItem35, Me.MenuEditProperties, Me.MenuEditConvertFP, Me.MenuEditMove, _
                                     Me.MenuEditExcludefromMenu, Me.MenuEditResetNewFlags, Me.MenuItem36, Me.MenuEditSort})

        'edit add
        Me.MenuEditAdd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuEditAddPage, Me.MenuEditAddFolder})
        'edit move
        Me.MenuEditMove.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuEditMoveUp, Me.MenuEditMoveDown, Me.MenuEditMoveLeft, Me.MenuEditMoveRight})
        'edit sort
        Me.MenuEditSort.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuEditSortAsc, Me.MenuEditSortDes})

        'insert
        Me.MenuInsert.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuInsertPage, Me.MenuInsertFolder})

        'view
        Me.MenuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewUndo, Me.MenuViewReset, Me.MenuViewText, Me.MenuViewSymbol, Me.MenuViewNodes})
        'view>text
        Me.MenuViewText.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewTextTitle, Me.MenuViewTextURl, Me.MenuViewTextMouseOver, Me.MenuViewTextTarget, Me.MenuItem3})
        'view>text>symbol
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewTextSymbolOpen, Me.MenuViewTextSymbolClosed})

        'view>symbol
        Me.MenuViewSymbol.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewSymbolNormal, Me.MenuViewSymbolURLStatus, Me.MenuViewSymbolNewFlag})

        'view>nodes
        Me.MenuViewNodes.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewNodesExpand, Me.MenuViewNodesContract})


        'tools
        Me.MenuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuToolsConfirmDelete, Me.MenuToolsDropIntoFolders, Me.MenuToolsPreference})

        'window
        Me.MenuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuWindowArrange, Me.MenuWindowCascade, _
                 Me.MenuWindowTileHorizontal, Me.MenuWindowTileVertical, Me.MenuWindowSep, _
                 Me.MenuWindowMenu, Me.MenuWindowWeb, Me.MenuWindowProps})


        ' Help is the last submenu to be filled. Everything after this sets merge and drawing
        ' behaviour on the top-level items.
        Me.MenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHelpContents, Me.MenuHelpTipOfDay, _
                                                                             Me.MenuHelpRegistration, Me.MenuHelpSupport, _
                                                                             Me.MenuHelpAbout})


        ' MergeOrder and MergeType only matter when another menu is merged into this one, as with
        ' MDI child forms. Items are ordered by ascending MergeOrder, and the gaps of 10 leave
        ' room for merged items. Replace lets an incoming item with the same MergeOrder take this
        ' item's place. For example, a child item with order 41 and Replace would stand in for Web
        ' Site. MergeItems instead combines the submenu entries of Edit and View.
        Me.MenuFile.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MenuFile.MergeOrder = 10
        Me.MenuEdit.MergeOrder = 20
        Me.MenuEdit.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.MenuInsert.MergeOrder = 30
        Me.MenuView.MergeOrder = 40
        Me.MenuView.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        ' 41 keeps Web Site between View at 40 and Tools at 50 without using up the gap of 10.
        Me.MenuWebSite.MergeOrder = 41
        Me.MenuWebSite.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MenuTools.MergeOrder = 50
        Me.MenuWindow.MergeOrder = 60
        Me.MenuHelp.MergeOrder = 70

        ' The top-level bar entries are forced to system drawing, whatever IconMenuItem sets by
        ' default. Their submenu items are left as constructed.
        Me.MenuFile.OwnerDraw = False
        Me.MenuEdit.OwnerDraw = False
        Me.MenuInsert.OwnerDraw = False
        Me.MenuView.OwnerDraw = False
        Me.MenuWebSite.OwnerDraw = False
        Me.MenuTools.OwnerDraw = False
        Me.MenuWindow.OwnerDraw = False
        Me.MenuHelp.OwnerDraw = False


        'Try to hide some menu options that are not ready for implementation on this release
        Me.MenuFileImport.Visible = False
        ' The print items are hidden rather than removed, so their fields and any handlers still
        ' exist.
        Me.MenuFilePrintSetup.Visible = False
        Me.MenuFilePrintPreview.Visible = False
        Me.MenuFilePrint.Visible = False
        ' With the three print items hidden, leaving this separator visible would put two
        ' separators in a row between Preview and Exit. Hiding it leaves only MenuItem44.
        Me.MenuItem46.Visible = False
        ' Web Site is disabled, not hidden, so it stays in the bar greyed out. It has no children,
        ' so it would show nothing anyway.
        Me.MenuWebSite.Enabled = False

        ' Assigning Menu attaches the finished bar. It must follow all the AddRange calls above to
        ' show the complete hierarchy.
        Me.Menu = Me.MainMenu
        ' False skips an immediate layout pass. The form lays itself out later anyway.
        Me.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' The toolbar buttons are created as field initializers, so they already exist before the
    ''' constructor body runs InitToolbar. WithEvents lets handlers bind to them by name.
    ''' </summary>
    Friend WithEvents ToolFileNew As New System.Windows.Forms.ToolBarButton


    Friend WithEvents ToolBarFileOpen As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFileSave As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFileSaveGenerate As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFilePreview As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditUndo As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditRedo As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditDelete As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditNode As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditInsertPage As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditInsertFolder As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditDropIntoFolders As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditSortAsc As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarViewExpand As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditMoveUp As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditMoveDown As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditMoveLeft As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEditMoveRight As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarHelpContents As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarWebDisplay As New System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarMenu As New System.Windows.Forms.ToolBarButton

    ''' <summary>
    ''' The order matters. InitializeComponent builds the designer controls first. Then the status
    ''' service, the recent-file list, the menu bar and the help path are set up. Only then are the
    ''' toolbar and status bar configured and the toolbar click handler attached.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' StatusDisplay takes the shared instance returned by ProgServices.Current() rather than
        ' creating its own.
        StatusDisplay = quadaRa.ProgServices.Current()
        ' This must exist before MenuInitializeComponent creates the four Recent items it is meant
        ' to fill.
        m_recentfiles = New quadaRa.RecentFiles(4)
        MenuInitializeComponent()
        ' HelpFile is joined to "index.htm" with no separator, so it must already end in a path
        ' separator. For example, "help\" gives "help\index.htm".
        m_HelpFileName = HelpFile & "index.htm"
        ' This runs after InitializeComponent, so the ToolBar control exists when its buttons are
        ' set up.
        InitToolbar()
        InitStatusBar()
        ' The click handler is attached only after InitToolbar has finished, so it is hooked to
        ' the fully configured toolbar.
        AddHandler ToolBar.ButtonClick, AddressOf ToolBar_ButtonClick
    End Sub

    ''' <summary>
    ''' Runs the full default constructor first, then stores the file name. Nothing here opens the
    ''' file; the name is only kept in mStartFileName.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        Me.New()
        mStartFileName = Filename
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose (disposing = True), never
        ' from the finalizer path.
        If disposing Then
            ' components can be Nothing if construction failed before it was assigned.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whether or not components existed.
        MyBase.Dispose(disposing)
    End Sub
#End Region

End Class
