Option Strict Off
Option Explicit On 
Imports quadaRa.Functions
Namespace SpellCheck
Public Class SpellCheck
    Public Sub LoadSpellCheck(ByVal FileName As String)
        Dim ps() As Process
        Dim psi As New Process
        Dim p As New ProcessStartInfo
        Dim Lnk As String

        Lnk = quadaRa.Functions.File.SharedResourcesProd & "\NetSpell.lnk"
        ' Ensure shortcut exists
        If System.IO.File.Exists(Lnk) Then
            Try
                p.FileName = Lnk
                p.Arguments = """" & FileName & """"
                ' Opening a shortcut goes through the shell, so the spell checker's process is
                ' looked up by name below rather than taken from Process.Start. If no process by
                ' that name is found, the method returns without waiting.
                p.Verb = "Open"

                ' Start the process
                Process.Start(p)
                ps = Process.GetProcessesByName("NetSpell.Demo.Windows")
                If ps.Length > 0 Then
                    psi = ps(0)
                    ' Polls every 200 ms and pumps Windows messages, so the calling form keeps
                    ' repainting while it waits.
                    While Not psi.HasExited
                        System.Threading.Thread.Sleep(200)
                        System.Windows.Forms.Application.DoEvents()
                    End While
                End If
            Catch e As Exception
                Msg.FileErr("Spell Check", "Unable to start the spell checker", e)
            End Try
        End If

    End Sub
End Class
End Namespace
