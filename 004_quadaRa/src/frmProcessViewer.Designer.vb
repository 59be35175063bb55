Partial Public Class frmProcessViewer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanelProcess As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanelNoThreads As System.Windows.Forms.StatusBarPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageThreads As System.Windows.Forms.TabPage
    Friend WithEvents TabPageModules As System.Windows.Forms.TabPage
    Friend WithEvents ListView3 As System.Windows.Forms.ListView
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents MenuViewRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuProcesses As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarNoModules As System.Windows.Forms.StatusBarPanel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuFileExit = New System.Windows.Forms.MenuItem
        Me.MenuProcesses = New System.Windows.Forms.MenuItem
        Me.MenuViewRefresh = New System.Windows.Forms.MenuItem
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ListView3 = New System.Windows.Forms.ListView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanelProcess = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanelNoThreads = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarNoModules = New System.Windows.Forms.StatusBarPanel
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPageThreads = New System.Windows.Forms.TabPage
        Me.TabPageModules = New System.Windows.Forms.TabPage
        CType(Me.StatusBarPanelProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanelNoThreads, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarNoModules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPageThreads.SuspendLayout()
        Me.TabPageModules.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuProcesses})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFileExit})
        Me.MenuFile.Text = "File"
        '
        'MenuFileExit
        '
        Me.MenuFileExit.Index = 0
        Me.MenuFileExit.Text = "Exit"
        '
        'MenuProcesses
        '
        Me.MenuProcesses.Index = 1
        Me.MenuProcesses.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewRefresh})
        Me.MenuProcesses.Text = "Processes"
        '
        'MenuViewRefresh
        '
        Me.MenuViewRefresh.Index = 0
        Me.MenuViewRefresh.Text = "Refresh"
        '
        'ListView1
        '
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(680, 163)
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ListView3
        '
        Me.ListView3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView3.FullRowSelect = True
        Me.ListView3.Location = New System.Drawing.Point(0, 0)
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(672, 150)
        Me.ListView3.TabIndex = 1
        Me.ListView3.View = System.Windows.Forms.View.Details
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 163)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(680, 8)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 347)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanelProcess, Me.StatusBarPanelNoThreads, Me.StatusBarNoModules})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(680, 22)
        Me.StatusBar1.TabIndex = 3
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBarPanelProcess
        '
        Me.StatusBarPanelProcess.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarPanelProcess.Text = "Process"
        Me.StatusBarPanelProcess.Width = 55
        '
        'StatusBarPanelNoThreads
        '
        Me.StatusBarPanelNoThreads.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarPanelNoThreads.Text = "NoThreads"
        Me.StatusBarPanelNoThreads.Width = 70
        '
        'StatusBarNoModules
        '
        Me.StatusBarNoModules.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarNoModules.Text = "No Modules"
        Me.StatusBarNoModules.Width = 75
        '
        'ListView2
        '
        Me.ListView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView2.Location = New System.Drawing.Point(0, 0)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(672, 150)
        Me.ListView2.TabIndex = 4
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageThreads)
        Me.TabControl1.Controls.Add(Me.TabPageModules)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabControl1.Location = New System.Drawing.Point(0, 171)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 176)
        Me.TabControl1.TabIndex = 6
        '
        'TabPageThreads
        '
        Me.TabPageThreads.Controls.Add(Me.ListView2)
        Me.TabPageThreads.Location = New System.Drawing.Point(4, 22)
        Me.TabPageThreads.Name = "TabPageThreads"
        Me.TabPageThreads.Size = New System.Drawing.Size(672, 150)
        Me.TabPageThreads.TabIndex = 0
        Me.TabPageThreads.Text = "Threads"
        '
        'TabPageModules
        '
        Me.TabPageModules.Controls.Add(Me.ListView3)
        Me.TabPageModules.Location = New System.Drawing.Point(4, 22)
        Me.TabPageModules.Name = "TabPageModules"
        Me.TabPageModules.Size = New System.Drawing.Size(672, 150)
        Me.TabPageModules.TabIndex = 1
        Me.TabPageModules.Text = "Modules"
        '
        'frmProcessViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 369)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmProcessViewer"
        Me.Text = "Process Viewer"
        CType(Me.StatusBarPanelProcess, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanelNoThreads, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarNoModules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageThreads.ResumeLayout(False)
        Me.TabPageModules.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
