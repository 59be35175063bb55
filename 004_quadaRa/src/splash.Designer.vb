Partial Class Splash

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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbLicense As System.Windows.Forms.Label
    Friend WithEvents lbProgram As System.Windows.Forms.Label
    Friend WithEvents lbVersion As System.Windows.Forms.Label
    Friend WithEvents lbCopyright As System.Windows.Forms.Label
    Friend WithEvents ProgramPic As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lFramework As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.ProgramPic = New System.Windows.Forms.PictureBox()
        Me.lbCopyright = New System.Windows.Forms.Label()
        Me.lbVersion = New System.Windows.Forms.Label()
        Me.lbProgram = New System.Windows.Forms.Label()
        Me.lbLicense = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lFramework = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox1.Controls.Add(Me.cmdClose)
        Me.GroupBox1.Controls.Add(Me.ProgramPic)
        Me.GroupBox1.Controls.Add(Me.lbCopyright)
        Me.GroupBox1.Controls.Add(Me.lbVersion)
        Me.GroupBox1.Controls.Add(Me.lbProgram)
        Me.GroupBox1.Controls.Add(Me.lbLicense)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 280)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(400, 240)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(56, 24)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        '
        'ProgramPic
        '
        Me.ProgramPic.Location = New System.Drawing.Point(24, 96)
        Me.ProgramPic.Name = "ProgramPic"
        Me.ProgramPic.Size = New System.Drawing.Size(48, 48)
        Me.ProgramPic.TabIndex = 4
        Me.ProgramPic.TabStop = False
        '
        'lbCopyright
        '
        Me.lbCopyright.Location = New System.Drawing.Point(16, 224)
        Me.lbCopyright.Name = "lbCopyright"
        Me.lbCopyright.Size = New System.Drawing.Size(360, 40)
        Me.lbCopyright.TabIndex = 3
        Me.lbCopyright.Text = "Copyright"
        '
        'lbVersion
        '
        Me.lbVersion.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lbVersion.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVersion.Location = New System.Drawing.Point(112, 128)
        Me.lbVersion.Name = "lbVersion"
        Me.lbVersion.Size = New System.Drawing.Size(320, 32)
        Me.lbVersion.TabIndex = 2
        Me.lbVersion.Text = "Version"
        '
        'lbProgram
        '
        Me.lbProgram.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lbProgram.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbProgram.Location = New System.Drawing.Point(112, 80)
        Me.lbProgram.Name = "lbProgram"
        Me.lbProgram.Size = New System.Drawing.Size(320, 32)
        Me.lbProgram.TabIndex = 1
        Me.lbProgram.Text = "Program"
        '
        'lbLicense
        '
        Me.lbLicense.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbLicense.Location = New System.Drawing.Point(280, 16)
        Me.lbLicense.Name = "lbLicense"
        Me.lbLicense.Size = New System.Drawing.Size(184, 16)
        Me.lbLicense.TabIndex = 0
        Me.lbLicense.Text = "License"
        Me.lbLicense.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox2.Controls.Add(Me.lFramework)
        Me.GroupBox2.Location = New System.Drawing.Point(96, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(344, 144)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        '
        'lFramework
        '
        Me.lFramework.Location = New System.Drawing.Point(16, 120)
        Me.lFramework.Name = "lFramework"
        Me.lFramework.Size = New System.Drawing.Size(304, 16)
        Me.lFramework.TabIndex = 0
        Me.lFramework.Text = "Label1"
        '
        'Splash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(472, 283)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Splash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Splash"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
