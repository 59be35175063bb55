Partial Public Class SupportForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Code To Report Issue "

    ''' <summary>
    ''' Builds the support text once per load, from product name, version, install path and, when
    ''' present, the licence company and days left, then feeds it both to the on-screen instructions
    ''' and to the mail link.
    ''' </summary>
    Private Sub SupportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sProgramName As String = "Program - " & System.Windows.Forms.Application.ProductName
        Dim sEMAil As String
        Dim sLogFileName As String
        Dim sPath As String
        Dim sVersion As String = "Version - " & System.Windows.Forms.Application.ProductVersion
        Dim sRegistration As String
        sPath = "Path - " & Functions.File.AppPath()
        sRegistration = ""
        ' With no current registration, sRegistration stays empty, so the mail body keeps a blank
        ' line where the licence would be.
        If Not Registration.CurrentRegistration Is Nothing Then
            sRegistration = "Registration " & Registration.CurrentRegistration.Company
            ' Str gives positive numbers a leading space, so 30 days left reads as "( 30)".
            sRegistration &= "(" & Str(Registration.CurrentRegistration.DaysLeft) & ")"
        End If
        sLogFileName = Functions.URL.ConvertBackSlash(LogFile.Filename())
        ' %0d%0a is the percent-encoded CR LF pair, needed because this text becomes the body of a
        ' mailto URI rather than a normal string.
        sEMAil = "To quadaRa" & "%0d%0a%0d%0a" & _
                 Uri.EscapeDataString(sProgramName) & "%0d%0a" & _
                 Uri.EscapeDataString(sVersion) & "%0d%0a" & _
                 Uri.EscapeDataString(sPath) & "%0d%0a" & _
                 Uri.EscapeDataString(sRegistration) & "%0d%0a%0d%0a" & _
                 "Please investigate the following problem" & _
                 "%0d%0a%0d%0a%0d%0a" & _
                 "PLEASE INSERT DETAILS OF THE APPLICATION AND THE ERROR" & _
                 "%0d%0a%0d%0a%0d%0a" & _
                 "If reporting an error please attach the following file once you have closed the application" & _
                 "%0d%0a" & Uri.EscapeDataString(sLogFileName) & _
                 "%0d%0a-------------------------%0d%0a"

        ' Shows the same log file path as the mail body, in quotes, so the user can find the file
        ' to attach by hand.
        TextBox1.Text = "To request suppport and report issues for this application please follow these instructions." & vbNewLine & vbNewLine & _
                         "1. Start an eMail to quadaRa using the link below" & vbNewLine & _
                         "2. Add as much detail about the error or enhancement as you can" & vbNewLine & _
                         "3. When reporting an error please close the application (retaining the eMail)" & vbNewLine & _
                         "      and Attach the following file " & vbNewLine & _
              """" & sLogFileName & """"


        ' Makes the whole label text, from index 0 for its full length, one link whose LinkData is
        ' the mailto URI that the click handler later starts.
        Me.LinkLabel1.Links.Add(0, Len(Me.LinkLabel1.Text),
                                "mailto:Support@supportdesk.example?subject=Application Support, " & _
                                Uri.EscapeDataString(sProgramName) & ", " & Uri.EscapeDataString(sVersion) & _
                                "&body=" & sEMAil)
        AddHandler LinkLabel1.LinkClicked, AddressOf linkLabel1_LinkClicked
        Me.Controls.Add(Me.LinkLabel1)

        ' Sets the tick from the current LogFile.Debug state so that the first toggle starts from
        ' what the menu shows.
        MenuItemDebug.Checked = LogFile.Debug
    End Sub

    Private Sub linkLabel1_LinkClicked(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Set the Link visited; LinkVisited defaults to False.
        LinkLabel1.Links(LinkLabel1.Links.IndexOf(e.Link)).Visited = True
        Dim p As New Process
        Cursor.Current = Cursors.WaitCursor
        ' The mailto URI is handed to the desktop's xdg-open, which opens the user's default mail
        ' client with the subject and body filled in.
        Process.Start("xdg-open", """" & e.Link.LinkData.ToString() & """")
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Routes the button through the menu item so both paths run the same View Log File
        ' handler.
        MenuItemViewLogFile.PerformClick()
    End Sub

    Private Sub MenuItemClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemClose.Click
        Me.Close()
    End Sub

    Private Sub MenuItemAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemAdd.Click
        LogFile.Modules()
    End Sub

    Private Sub MenuItemViewLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewLogFile.Click
        LogFile.ViewLogFile()
    End Sub

    Private Sub MenuItemProcessViewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemProcessViewer.Click
        Dim pv As New frmProcessViewer
        ' Modal, so this form waits until the viewer closes.
        pv.ShowDialog()
        pv.Dispose()
    End Sub

    Private Sub MenuItemDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDebug.Click
        ' Flips the shared logging flag, then mirrors it to the tick; the notice appears only when
        ' debug is switched on, not when it is switched off.
        LogFile.Debug = Not LogFile.Debug
        MenuItemDebug.Checked = LogFile.Debug
        If LogFile.Debug Then
            Functions.Msg.ProgMsg("Turning Debug ON will add additional debugging information to the LogFiles", MsgBoxStyle.OkOnly)
        End If
    End Sub

    ''' <summary>
    ''' The folder opened is whatever AppDataPath returns, not one derived from LogFile.Filename.
    ''' </summary>
    Private Sub MenuItemLogFileDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemLogFileDirectory.Click
        dtDirectory.Open(Functions.File.AppDataPath())
    End Sub
End Class
