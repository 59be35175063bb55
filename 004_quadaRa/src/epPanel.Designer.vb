Partial Class epPanel
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TBLabel As System.Windows.Forms.TextBox
    Friend WithEvents mPanelRight As System.Windows.Forms.Panel
    Friend WithEvents PanelX As System.Windows.Forms.Panel
    Friend WithEvents MenuCustomise As System.Windows.Forms.MenuItem
    Friend WithEvents MenuUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuShowToolTip As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PanelX = New System.Windows.Forms.Panel
        Me.mPanelRight = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.TBLabel = New System.Windows.Forms.TextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuUndo = New System.Windows.Forms.MenuItem
        Me.MenuShowToolTip = New System.Windows.Forms.MenuItem
        Me.MenuCustomise = New System.Windows.Forms.MenuItem
        Me.PanelX.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelX
        '
        Me.PanelX.BackColor = System.Drawing.Color.White
        Me.PanelX.Controls.Add(Me.mPanelRight)
        Me.PanelX.Controls.Add(Me.Splitter1)
        Me.PanelX.Controls.Add(Me.TBLabel)
        Me.PanelX.Location = New System.Drawing.Point(0, 0)
        Me.PanelX.Name = "PanelX"
        Me.PanelX.Size = New System.Drawing.Size(200, 24)
        Me.PanelX.TabIndex = 0
        '
        'mPanelRight
        '
        Me.mPanelRight.BackColor = System.Drawing.Color.White
        Me.mPanelRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mPanelRight.Location = New System.Drawing.Point(84, 0)
        Me.mPanelRight.Name = "mPanelRight"
        Me.mPanelRight.Size = New System.Drawing.Size(116, 24)
        Me.mPanelRight.TabIndex = 2
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.Brown
        Me.Splitter1.Location = New System.Drawing.Point(80, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 24)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'TBLabel
        '
        Me.TBLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.TBLabel.Location = New System.Drawing.Point(0, 0)
        Me.TBLabel.Name = "TBLabel"
        Me.TBLabel.Size = New System.Drawing.Size(80, 20)
        Me.TBLabel.TabIndex = 0
        Me.TBLabel.TabStop = False
        Me.TBLabel.Text = "TextBox1"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuUndo, Me.MenuShowToolTip, Me.MenuCustomise})
        '
        'MenuUndo
        '
        Me.MenuUndo.Index = 0
        Me.MenuUndo.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MenuUndo.Text = "Undo"
        '
        'MenuShowToolTip
        '
        Me.MenuShowToolTip.Index = 1
        Me.MenuShowToolTip.Text = "Show ToolTip"
        '
        'MenuCustomise
        '
        Me.MenuCustomise.Index = 2
        Me.MenuCustomise.Text = "Customise..."
        '
        'epPanel
        '
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.PanelX)
        Me.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Name = "epPanel"
        Me.Size = New System.Drawing.Size(312, 150)
        Me.PanelX.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
