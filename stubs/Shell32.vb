' Stand-in for the Windows shell's Shell32.ShellClass (a COM object not to be had here): Open and
' Explore hand the folder to the desktop's file manager through xdg-open.
Namespace Shell32
    Public Class ShellClass
        Public Sub Open(ByVal Dir As Object)
            Process.Start("xdg-open", """" & CStr(Dir).Replace("\", "/") & """")
        End Sub

        Public Sub Explore(ByVal Dir As Object)
            Open(Dir)
        End Sub
    End Class
End Namespace
