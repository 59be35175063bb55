' The program's windows and shared settings are one set: the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests that reach the program's own services derive from this: the program's name is set and
''' the log started as Startup.Main does, so ProgServices shows no message box. The program's
''' folder is the tests' own, where the build copies its resources, not the test host's.
''' </summary>
Public MustInherit Class ProgramSetup
    Shared Sub New()
        Dim Folder As String = System.IO.Path.GetDirectoryName(New Uri(GetType(ProgramSetup).Assembly.CodeBase).LocalPath)
        Dim Files As Type = GetType(quadaRa.Functions.File)
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
        Files.GetField("mDir", Flags).SetValue(Nothing, Folder)
        Files.GetField("m_ResourcesDir", Flags).SetValue(Nothing, Folder & "\resources")
        quadaRa.ProgServices.Start()
        quadaRa.ProgServices.ProgramName = "Menu Designer"
        quadaRa.ProgServices.ProgramVersion = "3.2"
        ' The lines the program logs are kept in the log's queue, as LogFile.Initialise starts it;
        ' its writing thread is not started, so nothing outlives the run.
        GetType(quadaRa.LogFile).GetField("Records", Flags).SetValue(Nothing, New Collection)
    End Sub

    ''' <summary>A new empty folder under the system's temporary folder.</summary>
    Protected Shared Function NewFolder() As String
        Dim Dir As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "md" & Guid.NewGuid.ToString("N"))
        System.IO.Directory.CreateDirectory(Dir)
        Return Dir
    End Function
End Class
