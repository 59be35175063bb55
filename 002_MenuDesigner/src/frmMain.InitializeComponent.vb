Option Strict Off
Option Explicit On 
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Web
Imports quadaRa
Imports quadaRa.CEVHTML


Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.md_StatusBar = New System.Windows.Forms.StatusBar
        Me.PanelNew = New System.Windows.Forms.StatusBarPanel
        Me.PanelText = New System.Windows.Forms.StatusBarPanel
        Me.PanelIns = New System.Windows.Forms.StatusBarPanel
        Me.PanelCaps = New System.Windows.Forms.StatusBarPanel
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuTV = New System.Windows.Forms.ContextMenu
        Me.PopUpProperties = New System.Windows.Forms.MenuItem
        Me.PopUpConvertFP = New System.Windows.Forms.MenuItem
        Me.PopUpMove = New System.Windows.Forms.MenuItem
        Me.PopUpMoveUp = New System.Windows.Forms.MenuItem
        Me.PopUpMoveDown = New System.Windows.Forms.MenuItem
        Me.PopUpMoveLeft = New System.Windows.Forms.MenuItem
        Me.PopUpMoveRight = New System.Windows.Forms.MenuItem
        Me.PopUpExcludefromMenu = New System.Windows.Forms.MenuItem
        Me.PopUpSort = New System.Windows.Forms.MenuItem
        Me.PopUpSortAscending = New System.Windows.Forms.MenuItem
        Me.PopUpSortDescending = New System.Windows.Forms.MenuItem
        Me.PopUpNewFlag = New System.Windows.Forms.MenuItem
        Me.PopUpViewWebPage = New System.Windows.Forms.MenuItem
        Me.PopupFindURLinWebSite = New System.Windows.Forms.MenuItem
        Me.PopMenuItem14 = New System.Windows.Forms.MenuItem
        Me.PopUpDelete = New System.Windows.Forms.MenuItem
        Me.PopMenuItem17 = New System.Windows.Forms.MenuItem
        Me.PopUpCrossRef = New System.Windows.Forms.MenuItem
        Me.ContextMenuWeb = New System.Windows.Forms.ContextMenu
        Me.MenuTreeOnly = New System.Windows.Forms.MenuItem
        Me.MenuPreview = New System.Windows.Forms.MenuItem
        Me.MenuPreviewOnly = New System.Windows.Forms.MenuItem
        Me.MenuStatistics = New System.Windows.Forms.MenuItem
        Me.MenuSource = New System.Windows.Forms.MenuItem
        Me.MenuLinks = New System.Windows.Forms.MenuItem
        Me.ContextMenuStyleProps = New System.Windows.Forms.ContextMenu
        Me.MenuMenuStyle = New System.Windows.Forms.MenuItem
        Me.MenuMenuProperties = New System.Windows.Forms.MenuItem
        CType(Me.PanelNew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelIns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelCaps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(408, 42)
        Me.ToolBar.TabIndex = 0
        '
        'md_StatusBar
        '
        Me.md_StatusBar.Location = New System.Drawing.Point(0, 285)
        Me.md_StatusBar.Name = "md_StatusBar"
        Me.md_StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.PanelNew, Me.PanelText, Me.PanelIns, Me.PanelCaps})
        Me.md_StatusBar.ShowPanels = True
        Me.md_StatusBar.Size = New System.Drawing.Size(408, 16)
        Me.md_StatusBar.TabIndex = 1
        Me.md_StatusBar.Text = "StatusBar1"
        '
        'PanelNew
        '
        '
        'PanelText
        '
        Me.PanelText.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.PanelText.Width = 10
        '
        'PanelIns
        '
        '
        'PanelCaps
        '
        '
        'ImageList
        '
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Silver
        '
        'ContextMenuTV
        '
        Me.ContextMenuTV.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.PopUpProperties, Me.PopUpConvertFP, Me.PopUpMove, Me.PopUpExcludefromMenu, Me.PopUpSort, Me.PopUpNewFlag, Me.PopUpViewWebPage, Me.PopupFindURLinWebSite, Me.PopMenuItem14, Me.PopUpDelete, Me.PopMenuItem17, Me.PopUpCrossRef})
        '
        'PopUpProperties
        '
        Me.PopUpProperties.DefaultItem = True
        Me.PopUpProperties.Index = 0
        Me.PopUpProperties.Text = "Properties"
        '
        'PopUpConvertFP
        '
        Me.PopUpConvertFP.Index = 1
        Me.PopUpConvertFP.Text = "Convert F<>P"
        '
        'PopUpMove
        '
        Me.PopUpMove.Index = 2
        Me.PopUpMove.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.PopUpMoveUp, Me.PopUpMoveDown, Me.PopUpMoveLeft, Me.PopUpMoveRight})
        Me.PopUpMove.Text = "Move"
        '
        'PopUpMoveUp
        '
        Me.PopUpMoveUp.Index = 0
        Me.PopUpMoveUp.Text = "Up"
        '
        'PopUpMoveDown
        '
        Me.PopUpMoveDown.Index = 1
        Me.PopUpMoveDown.Text = "Down"
        '
        'PopUpMoveLeft
        '
        Me.PopUpMoveLeft.Index = 2
        Me.PopUpMoveLeft.Text = "Left"
        '
        'PopUpMoveRight
        '
        Me.PopUpMoveRight.Index = 3
        Me.PopUpMoveRight.Text = "Right"
        '
        'PopUpExcludefromMenu
        '
        Me.PopUpExcludefromMenu.Index = 3
        Me.PopUpExcludefromMenu.Text = "Exclude from Menu"
        '
        'PopUpSort
        '
        Me.PopUpSort.Index = 4
        Me.PopUpSort.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.PopUpSortAscending, Me.PopUpSortDescending})
        Me.PopUpSort.Text = "Sort Folder"
        '
        'PopUpSortAscending
        '
        Me.PopUpSortAscending.Index = 0
        Me.PopUpSortAscending.Text = "Ascending"
        '
        'PopUpSortDescending
        '
        Me.PopUpSortDescending.Index = 1
        Me.PopUpSortDescending.Text = "Descending"
        '
        'PopUpNewFlag
        '
        Me.PopUpNewFlag.Index = 5
        Me.PopUpNewFlag.Text = "New Flag"
        '
        'PopUpViewWebPage
        '
        Me.PopUpViewWebPage.Index = 6
        Me.PopUpViewWebPage.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftV
        Me.PopUpViewWebPage.Text = "View Web Pages"
        '
        'PopupFindURLinWebSite
        '
        Me.PopupFindURLinWebSite.Index = 7
        Me.PopupFindURLinWebSite.Text = "Find URL in Web Site"
        '
        'PopMenuItem14
        '
        Me.PopMenuItem14.Index = 8
        Me.PopMenuItem14.Text = "-"
        '
        'PopUpDelete
        '
        Me.PopUpDelete.Index = 9
        Me.PopUpDelete.Text = "Delete"
        '
        'PopMenuItem17
        '
        Me.PopMenuItem17.Index = 10
        Me.PopMenuItem17.Text = "-"
        Me.PopMenuItem17.Visible = False
        '
        'PopUpCrossRef
        '
        Me.PopUpCrossRef.Index = 11
        Me.PopUpCrossRef.Text = "Cross Ref"
        Me.PopUpCrossRef.Visible = False
        '
        'ContextMenuWeb
        '
        Me.ContextMenuWeb.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuTreeOnly, Me.MenuPreview, Me.MenuPreviewOnly, Me.MenuStatistics, Me.MenuSource, Me.MenuLinks})
        '
        'MenuTreeOnly
        '
        Me.MenuTreeOnly.DefaultItem = True
        Me.MenuTreeOnly.Index = 0
        Me.MenuTreeOnly.Text = "Tree Only"
        '
        'MenuPreview
        '
        Me.MenuPreview.Index = 1
        Me.MenuPreview.Text = "Preview"
        '
        'MenuPreviewOnly
        '
        Me.MenuPreviewOnly.Index = 2
        Me.MenuPreviewOnly.Text = "Preview Only"
        '
        'MenuStatistics
        '
        Me.MenuStatistics.Index = 3
        Me.MenuStatistics.Text = "Statistics"
        '
        'MenuSource
        '
        Me.MenuSource.Index = 4
        Me.MenuSource.Text = "Source"
        '
        'MenuLinks
        '
        Me.MenuLinks.Index = 5
        Me.MenuLinks.Text = "Links"
        '
        'ContextMenuStyleProps
        '
        Me.ContextMenuStyleProps.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuMenuStyle, Me.MenuMenuProperties})
        '
        'MenuMenuStyle
        '
        Me.MenuMenuStyle.Index = 0
        Me.MenuMenuStyle.Text = "Style"
        '
        'MenuMenuProperties
        '
        Me.MenuMenuProperties.Index = 1
        Me.MenuMenuProperties.Text = "Properties"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 301)
        Me.Controls.Add(Me.md_StatusBar)
        Me.Controls.Add(Me.ToolBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Menu Designer 3.2"
        CType(Me.PanelNew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelIns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelCaps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
