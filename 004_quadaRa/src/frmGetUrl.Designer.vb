Partial Class frmGetURL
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

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btmAccept As System.Windows.Forms.Button
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButtonInternal As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtoneMail As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btmAccept = New System.Windows.Forms.Button
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarButtonInternal = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtoneMail = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ToolBarButtonInternal.Text = "Web page"
        Me.ToolBarButtonInternal.ToolTipText = "Select a web page"
        Me.ToolBarButtoneMail.Text = "eMail"
        Me.ToolBarButtoneMail.ToolTipText = "Enter an eMail address"
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButtonInternal, Me.ToolBarButtoneMail})
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Size = New System.Drawing.Size(40, 20)
        Me.Label1.Text = "URL"
        Me.TextBox1.Location = New System.Drawing.Point(48, 38)
        Me.TextBox1.Size = New System.Drawing.Size(352, 20)
        Me.PictureBox1.Location = New System.Drawing.Point(408, 38)
        Me.PictureBox1.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.Location = New System.Drawing.Point(8, 68)
        Me.TextBox2.Size = New System.Drawing.Size(120, 96)
        Me.TextBox3.Location = New System.Drawing.Point(128, 68)
        Me.TextBox3.Size = New System.Drawing.Size(300, 96)
        For Each T As System.Windows.Forms.TextBox In New System.Windows.Forms.TextBox() {Me.TextBox2, Me.TextBox3}
            T.Multiline = True
            T.ReadOnly = True
            T.BorderStyle = System.Windows.Forms.BorderStyle.None
            T.TabStop = False
        Next
        Me.btmAccept.Location = New System.Drawing.Point(272, 172)
        Me.btmAccept.Text = "Accept"
        Me.btnCancel.Location = New System.Drawing.Point(352, 172)
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btmAccept
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(436, 204)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToolBar1, Me.Label1, Me.TextBox1, Me.PictureBox1, Me.TextBox2, Me.TextBox3, Me.btmAccept, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select URL"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
