''' <summary>
''' Tests that reach the program's own services derive from this: the program's name is set as
''' Startup.Main sets it, so ProgServices shows no message box.
''' </summary>
Public MustInherit Class ProgramSetup
    Shared Sub New()
        quadaRa.ProgServices.Start()
        quadaRa.ProgServices.ProgramName = "Menu Designer"
        quadaRa.ProgServices.ProgramVersion = "3.2"
    End Sub

    ''' <summary>A new empty folder under the system's temporary folder.</summary>
    Protected Shared Function NewFolder() As String
        Dim Dir As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "md" & Guid.NewGuid.ToString("N"))
        System.IO.Directory.CreateDirectory(Dir)
        Return Dir
    End Function
End Class
