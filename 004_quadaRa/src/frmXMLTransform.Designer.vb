Partial Class frmXMLTransform
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkSelection As System.Windows.Forms.RadioButton
    Friend WithEvents chkAllRecords As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdRun = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkSelection = New System.Windows.Forms.RadioButton
        Me.chkAllRecords = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdClose.Location = New System.Drawing.Point(506, 275)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdRun.Location = New System.Drawing.Point(402, 275)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(80, 24)
        Me.cmdRun.TabIndex = 5
        Me.cmdRun.Text = "Run"
        '
        'Panel1
        '
        Me.Panel1.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Location = New System.Drawing.Point(0, 176)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(600, 88)
        Me.Panel1.TabIndex = 6
        '
        'chkSelection
        '
        Me.chkSelection.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkSelection.Location = New System.Drawing.Point(24, 267)
        Me.chkSelection.Name = "chkSelection"
        Me.chkSelection.Size = New System.Drawing.Size(120, 16)
        Me.chkSelection.TabIndex = 10
        Me.chkSelection.Text = "Selected Records"
        '
        'chkAllRecords
        '
        Me.chkAllRecords.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkAllRecords.Checked = True
        Me.chkAllRecords.Location = New System.Drawing.Point(24, 291)
        Me.chkAllRecords.Name = "chkAllRecords"
        Me.chkAllRecords.Size = New System.Drawing.Size(120, 16)
        Me.chkAllRecords.TabIndex = 11
        Me.chkAllRecords.TabStop = True
        Me.chkAllRecords.Text = "All Records"
        '
        'frmXMLTransform
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(602, 312)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAllRecords, Me.chkSelection, Me.Panel1, Me.cmdRun, Me.cmdClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmXMLTransform"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Run XML Stylesheets"
        Me.ResumeLayout(False)

    End Sub
End Class
