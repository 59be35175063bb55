' Stand-in for the Windows shell's Edit verb (the program registered to edit a file's type; Mono's
' Process.Start ignores verbs and no such program is here): a plain text editor window.
Namespace ShellVerbs
    Public Class EditVerb
        Inherits System.Windows.Forms.Form

        Private FileName As String
        Private Box As New System.Windows.Forms.TextBox

        ''' <summary>Opens the file named in Info in a window of its own, as the shell starts an editor.</summary>
        Public Shared Sub Start(ByVal Info As System.Diagnostics.ProcessStartInfo)
            Dim Editor As New EditVerb
            Editor.FileName = Info.FileName
            Editor.Text = Info.FileName
            Editor.Size = New System.Drawing.Size(640, 480)
            Editor.Box.Multiline = True
            Editor.Box.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Editor.Box.Dock = System.Windows.Forms.DockStyle.Fill
            Editor.Box.Text = System.IO.File.ReadAllText(Info.FileName)
            Editor.Controls.Add(Editor.Box)
            Editor.Show()
        End Sub

        ''' <summary>Closing the window saves the text if it was changed.</summary>
        Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
            If Box.Modified Then System.IO.File.WriteAllText(FileName, Box.Text)
            MyBase.OnFormClosing(e)
        End Sub
    End Class
End Namespace
