Partial Class epStatus

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Component Designer generated code
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.Name = "epStatus"
    End Sub

End Class

Partial Class epString

    Friend WithEvents MenuItemSentence As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemLower As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemUpper As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemTitle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemToggle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemIncrease As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemDecrease As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemChangeCase As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemBoxHeight As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Form Generated Code"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.MenuItemChangeCase = New System.Windows.Forms.MenuItem
        Me.MenuItemSentence = New System.Windows.Forms.MenuItem
        Me.MenuItemLower = New System.Windows.Forms.MenuItem
        Me.MenuItemUpper = New System.Windows.Forms.MenuItem
        Me.MenuItemTitle = New System.Windows.Forms.MenuItem
        Me.MenuItemToggle = New System.Windows.Forms.MenuItem
        Me.MenuItemBoxHeight = New System.Windows.Forms.MenuItem
        Me.MenuItemIncrease = New System.Windows.Forms.MenuItem
        Me.MenuItemDecrease = New System.Windows.Forms.MenuItem
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemChangeCase, Me.MenuItemBoxHeight})
        '
        'MenuItemChangeCase
        '
        Me.MenuItemChangeCase.Index = 0
        Me.MenuItemChangeCase.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemSentence, Me.MenuItemLower, Me.MenuItemUpper, Me.MenuItemTitle, Me.MenuItemToggle})
        Me.MenuItemChangeCase.Text = "Change Case"
        '
        'MenuItemSentence
        '
        Me.MenuItemSentence.Index = 0
        Me.MenuItemSentence.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MenuItemSentence.Text = "Sentence"
        '
        'MenuItemLower
        '
        Me.MenuItemLower.Index = 1
        Me.MenuItemLower.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.MenuItemLower.Text = "lowercase"
        '
        'MenuItemUpper
        '
        Me.MenuItemUpper.Index = 2
        Me.MenuItemUpper.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.MenuItemUpper.Text = "UPPERCASE"
        '
        'MenuItemTitle
        '
        Me.MenuItemTitle.Index = 3
        Me.MenuItemTitle.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.MenuItemTitle.Text = "Title Case"
        '
        'MenuItemToggle
        '
        Me.MenuItemToggle.Index = 4
        Me.MenuItemToggle.Text = "tOGGLE cASE"
        '
        'MenuItemBoxHeight
        '
        Me.MenuItemBoxHeight.Index = 1
        Me.MenuItemBoxHeight.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemIncrease, Me.MenuItemDecrease})
        Me.MenuItemBoxHeight.Text = "Box Height"
        '
        'MenuItemIncrease
        '
        Me.MenuItemIncrease.Index = 0
        Me.MenuItemIncrease.Text = "Increase"
        '
        'MenuItemDecrease
        '
        Me.MenuItemDecrease.Index = 1
        Me.MenuItemDecrease.Text = "Decrease"
        '
        'epString
        '
        Me.Name = "epString"
        Me.Size = New System.Drawing.Size(716, 20)

    End Sub
#End Region

End Class
