Imports quadaRa

''' <summary>
''' Entry point for Uninstall
''' </summary>
Friend Module UninstallMD

    ''' <summary>
    ''' Runs on a single-threaded apartment thread and hands all uninstall work to one library call.
    ''' </summary>
    <System.STAThread()> Public Sub Main()
        BaseUninStall.Remove.Go("Menu Designer", "{1A2FD3A6-F2A6-4045-AC8E-F7F96B79EB7F}")
    End Sub

End Module
