<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class epSubDir
    Inherits quadaRa.epPanel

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

    Friend WithEvents mTextBoxRight As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExplore As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDirectory As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.MenuOpen = New System.Windows.Forms.MenuItem
        Me.MenuExplore = New System.Windows.Forms.MenuItem
        Me.MenuDirectory = New System.Windows.Forms.MenuItem
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDirectory})
        Me.MenuOpen.Index = 0
        Me.MenuOpen.Text = "Open"
        Me.MenuExplore.Index = 1
        Me.MenuExplore.Text = "Explore"
        Me.MenuDirectory.Index = 0
        Me.MenuDirectory.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpen, Me.MenuExplore})
        Me.MenuDirectory.Text = "Directory"
        Me.Name = "epSubDir"
        Me.Size = New System.Drawing.Size(805, 20)

    End Sub

End Class
