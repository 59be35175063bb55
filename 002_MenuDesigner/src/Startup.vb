Option Explicit On

''' <summary>
''' Starts the application on an STA thread, hooks the UI-thread exception handler, sets the program
''' identity and log, runs the main form, and closes the log after the form closes.
''' </summary>
Friend Module Startup

    <STAThread()>
    Public Sub Main(ByVal CmdArgs() As String)

        Dim MainFrm As System.Windows.Forms.Form

        'Missing line of code that Microsoft forgot
        Dim cte As New quadaRa.CustomExceptionHandler
        ' The handler is hooked before Application.Run, so exceptions raised inside the message
        ' loop reach cte.OnThreadException.
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf cte.OnThreadException

        quadaRa.ProgServices.Start()
        ' Preferences reads and saves every setting under ProgramName, so changing this text stops
        ' earlier saved settings from being found.
        quadaRa.ProgServices.ProgramName = "Menu Designer"
        quadaRa.ProgServices.ProgramVersion = "3.2"

        quadaRa.LogFile.Initialise()

        ' Only the first command-line argument is passed to frmMain, and any others are ignored.
        If CmdArgs.GetLength(0) > 0 Then
            MainFrm = New frmMain(CmdArgs(0))
        Else
            MainFrm = New frmMain()
        End If
        System.Windows.Forms.Application.Run(MainFrm)
        ' Application.Run returns only after MainFrm has closed, so the log is finished after all
        ' UI work.
        quadaRa.LogFile.Modules()
        quadaRa.LogFile.Close()
        System.Windows.Forms.Application.Exit()
    End Sub
End Module
