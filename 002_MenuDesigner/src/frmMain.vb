Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports quadaRa
Imports System.ComponentModel.Design
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that methods in this class can handle the tree's events with Handles
    ''' clauses; assigning a new MenuTree detaches those handlers from the old instance and attaches
    ''' them to the new one.
    ''' </summary>
    Private WithEvents MenuTree As ixberoThisApp.MenuTree
    ''' <summary>
    ''' The empty page the web window shows for a node without a URL.
    ''' </summary>
    Private BlankHTML As String = quadaRa.Functions.File.AppResources & "\blank.html"
    Private mPreferences As Preferences '**needed globally
    ''' <summary>
    ''' Defaults to False when the form is created; any code that sets it to True has to clear it
    ''' again, or later checks will still see True.
    ''' </summary>
    Private inNewWizard As Boolean
    '
    'Recent Files
    Private m_recentfiles As RecentFiles
    ''' <summary>
    ''' A single instance per form, so any undo and redo history kept in this field covers one open
    ''' menu at a time.
    ''' </summary>
    Private mUnDoReDo As UnDoReDo
    ''' <summary>
    ''' Defaults to False, so any check on it refuses to close the forms until code sets it to True.
    ''' </summary>
    Private OKtoCloseForms As Boolean
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread unless its SynchronizingObject
    ''' is set, so an Elapsed handler that touches this form or its controls has to marshal the call
    ''' to the UI thread.
    ''' </summary>
    Private aTimer As New System.Timers.Timer 'autoSave
    Private mConfirmDelete As OnOffIndicator
    ''' <summary>
    ''' Nothing until assigned, so code reading it must allow for no start file having been given.
    ''' </summary>
    Private mStartFileName As String
    Private Splash As quadaRa.Splash
    '
    Private EditFormNode As ixberoThisApp.MenuNode '**the node to edit
    '

    Dim DoingRatio As Boolean
    ''' <summary>
    ''' A Windows Forms HelpProvider links controls to help content through its HelpNamespace and
    ''' per-control settings, and it shows nothing for a control until those are set.
    ''' </summary>
    Private m_Help As HelpProvider
    ''' <summary>
    ''' Only a string; it has no effect unless code passes it to the help provider or to another
    ''' help call.
    ''' </summary>
    Private m_HelpFileName As String
    ''' <summary>
    ''' Holds a reference to a node, not a copy, so later changes to that node show through this
    ''' field.
    ''' </summary>
    Private m_LastNode As ixberoThisApp.MenuNode
    Private m_Registration As quadaRa.Registration
    '
    Private ClipBoard As New quadaRa.myClipboard.Text '** the cut & paste text
    ''' <summary>
    ''' Like m_LastNode, this refers to a node object and stays Nothing until assigned, so it must
    ''' be checked before use.
    ''' </summary>
    Private HighlightNode As ixberoThisApp.MenuNode

#Region " Designer "

    ''' <summary>
    ''' The designer's container for non-visual components, kept so that they can be disposed
    ''' together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes these controls reachable from any code in the same assembly, and WithEvents
    ''' lets this class handle their events with Handles clauses; reassigning one of these fields
    ''' moves its handlers to the new object.
    ''' </summary>
    Friend WithEvents MenuFilePrintPreview As quadaRa.IconMenuItem
    Friend WithEvents MenuFileImport As quadaRa.IconMenuItem
    Friend WithEvents MenuSource As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLinks As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A classic ContextMenu appears only after it is assigned to a control's ContextMenu property
    ''' or shown with its Show method.
    ''' </summary>
    Friend WithEvents ContextMenuStyleProps As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuMenuStyle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPreviewOnly As System.Windows.Forms.MenuItem
    Friend WithEvents MenuMenuProperties As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' These StatusBarPanel objects are drawn only when they belong to a StatusBar whose ShowPanels
    ''' is True; otherwise the bar shows only its own Text.
    ''' </summary>
    Friend WithEvents PanelText As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PanelNew As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PanelIns As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PanelCaps As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuIcon As quadaRa.IconMenuItem
    Friend WithEvents MenuIcon1 As quadaRa.IconMenuItem
    Friend WithEvents MenuIcon2 As quadaRa.IconMenuItem
    Friend WithEvents MenuIcon3 As quadaRa.IconMenuItem
    Friend WithEvents MenuPreview As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As quadaRa.IconMenuItem
    Friend WithEvents MenuTreeOnly As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As quadaRa.IconMenuItem
    Friend WithEvents MenuItem36 As quadaRa.IconMenuItem
    Friend WithEvents MenuItem43 As quadaRa.IconMenuItem
    Friend WithEvents ContextMenuWeb As System.Windows.Forms.ContextMenu
    Friend WithEvents PopupFindURLinWebSite As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem44 As quadaRa.IconMenuItem
    Friend WithEvents PopUpCrossRef As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As quadaRa.IconMenuItem
    Friend WithEvents MenuItem25 As quadaRa.IconMenuItem
    Friend WithEvents MenuItem30 As quadaRa.IconMenuItem
    ''' <summary>
    ''' A classic MainMenu takes effect only once it is assigned to the form's Menu property, and
    ''' its top-level items hold the child items declared here.
    ''' </summary>
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuFileOpenSample As quadaRa.IconMenuItem
    Friend WithEvents MenuFileGenerate As quadaRa.IconMenuItem
    Friend WithEvents MenuFileSaveGenerate As quadaRa.IconMenuItem
    Friend WithEvents PopMenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFilePreview As quadaRa.IconMenuItem
    Friend WithEvents MenuFilePrintSetup As quadaRa.IconMenuItem
    Friend WithEvents MenuFileMenu As quadaRa.IconMenuItem
    Friend WithEvents MenuFileMenuStyle As quadaRa.IconMenuItem
    Friend WithEvents PopMenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRecentSep As quadaRa.IconMenuItem
    Friend WithEvents MenuFileMenuProperties As quadaRa.IconMenuItem
    ''' <summary>
    ''' Recent1 through Recent4 are four separate fields, so showing more entries this way would
    ''' need more fields and more wiring.
    ''' </summary>
    Friend WithEvents Recent1 As quadaRa.IconMenuItem
    Friend WithEvents Recent2 As quadaRa.IconMenuItem
    Friend WithEvents Recent3 As quadaRa.IconMenuItem
    Friend WithEvents MenuStatistics As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpViewWebPage As System.Windows.Forms.MenuItem
    Friend WithEvents Recent4 As quadaRa.IconMenuItem
    Friend WithEvents MenuEditExcludefromMenu As quadaRa.IconMenuItem
    Friend WithEvents MenuEditResetNewFlags As quadaRa.IconMenuItem
    Friend WithEvents MenuEditMoveUp As quadaRa.IconMenuItem
    Friend WithEvents MenuEditMoveDown As quadaRa.IconMenuItem
    Friend WithEvents MenuEditMoveLeft As quadaRa.IconMenuItem
    Friend WithEvents MenuEditMoveRight As quadaRa.IconMenuItem
    Friend WithEvents MenuEditProperties As quadaRa.IconMenuItem
    ''' <summary>
    ''' The PopUp items are plain MenuItem objects, so when a popup item shares work with a main
    ''' menu item, each item's Click event must be handled or joined separately.
    ''' </summary>
    Friend WithEvents PopUpNewFlag As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpSortDescending As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpSortAscending As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpSort As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpExcludefromMenu As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpMoveRight As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpMoveLeft As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpMoveDown As System.Windows.Forms.MenuItem
    Friend WithEvents PopUpMoveUp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEditPaste As quadaRa.IconMenuItem
    Friend WithEvents PopUpMove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEditCopy As quadaRa.IconMenuItem
    Friend WithEvents PopUpConvertFP As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEditCut As quadaRa.IconMenuItem
    Friend WithEvents PopUpProperties As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuTV As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' A ToolBar draws a button image only when its ImageList property points to this list and the
    ''' button's ImageIndex is a valid index in the list.
    ''' </summary>
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The legacy ToolBar raises one ButtonClick event for every button and passes the clicked
    ''' ToolBarButton in the event arguments, so a single handler has to compare e.Button with the
    ''' button fields to tell the buttons apart.
    ''' </summary>
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' Owns the StatusBarPanel fields above only if they have been added to its Panels collection.
    ''' </summary>
    Friend WithEvents md_StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents MenuFile As quadaRa.IconMenuItem
    Friend WithEvents MenuFileOpen As quadaRa.IconMenuItem
    Friend WithEvents MenuFileNew As quadaRa.IconMenuItem
    Friend WithEvents MenuFileClose As quadaRa.IconMenuItem
    Friend WithEvents MenuFileExit As quadaRa.IconMenuItem
    Friend WithEvents MenuFileSave As quadaRa.IconMenuItem
    Friend WithEvents MenuFileSaveAs As quadaRa.IconMenuItem
    Friend WithEvents MenuFilePrint As quadaRa.IconMenuItem
    Friend WithEvents MenuEditAdd As quadaRa.IconMenuItem
    Friend WithEvents MenuEditRedo As quadaRa.IconMenuItem
    ''' <summary>
    ''' MenuEditUndo and MenuEditRedo are menu items, separate from ToolBarEditUndo and
    ''' ToolBarEditRedo, so any enabling or disabling has to be applied to each of them.
    ''' </summary>
    Friend WithEvents MenuEditUndo As quadaRa.IconMenuItem
    Friend WithEvents MenuEdit As quadaRa.IconMenuItem

#End Region

End Class
