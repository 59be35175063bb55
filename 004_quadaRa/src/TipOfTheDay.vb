' <summary>
'   Summary description for TipOfTheDay 
'</summary>
Public Class TipOfTheDay

    ''' <summary>
    ''' Folder of per-tip .rtf files. Split writes into it and GetNextTip reads from it, so both
    ''' depend on the same path.
    ''' </summary>
    Private m_TipsDirectory As String
    ''' <summary>
    ''' Program name, used as the settings key for the Startup and NextTip values.
    ''' </summary>
    Private m_ThisApp As String

    Public Sub New(ByVal TipsDirectory As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_ThisApp = ProgServices.ProgramName
        m_TipsDirectory = TipsDirectory

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public ReadOnly Property ShowAtStartUp() As Boolean
        Get
            ' A missing or unknown Startup value counts as on, because only the exact text "Off"
            ' turns tips off.
            Return Config.GetSetting(m_ThisApp, "TipOfTheDay", "Startup") <> "Off"
        End Get
    End Property

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        GetNextTip()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' The checkbox state is written to the settings only in this handler.
        If chkShowOnStart.Checked Then
            Config.SaveSetting(m_ThisApp, "TipOfTheDay", "Startup", "On")
        Else
            Config.SaveSetting(m_ThisApp, "TipOfTheDay", "Startup", "Off")
        End If
        Me.Close()

    End Sub

    Private Sub TipOfTheDay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.chkShowOnStart.Checked = ShowAtStartUp
        ' Split must run before GetNextTip so that the tip files exist before the first tip is
        ' chosen.
        Split()

        cmdNext.Select()



        GetNextTip()

    End Sub
    Private Sub Split()
        Dim arrASFiles() As String
        Dim iStart, iEnd, intE1, intE2 As Integer
        Dim intI0 As Integer = 1
        Dim strTip As String
        strTip = Dir(m_TipsDirectory & "\*.rtf")

        ' Collections are split only when the tips folder has no .rtf file, so existing tips are
        ' never rewritten.
        If strTip = "" Then
            Dim rtbTmp As New RichTextBox
            Dim rtbNewTip As New RichTextBox
            Dim intI As Integer
            Dim m_const_strTrennz As String = "***"
            Dim m_const_intTrennzLen As Integer = 3


            arrASFiles = System.IO.Directory.GetFiles(Functions.File.AppResources(), "tooltips*.rtf")

            For intI = arrASFiles.GetLowerBound(0) To arrASFiles.GetUpperBound(0)
                Try
                    rtbTmp.LoadFile(arrASFiles(intI))
                Catch exc As Exception
                    Functions.Msg.FileErr("Installation", "Unable to load tooltips", exc)
                    Exit For
                End Try

                ' InStr and InStrRev are 1-based and return 0 when the text is missing. Text
                ' before the first separator and after the last one is dropped.
                intE1 = InStrRev(rtbTmp.Text, m_const_strTrennz)
                iStart = InStr(rtbTmp.Text, m_const_strTrennz)
                iEnd = iStart
                While iEnd <> 0 AndAlso iEnd <> intE1
                    ' Example with text "***\nA\n***\nB\n***": iStart=1 and intE1=13. On the first
                    ' pass intE2=7, and both deletions leave "A\n". On the second pass intE2=13,
                    ' which leaves "B\n", and the loop then exits.
                    intE2 = InStr(iEnd + 1, rtbTmp.Text, m_const_strTrennz)
                    rtbNewTip.Rtf = rtbTmp.Rtf
                    'löscht hinteren Teil
                    rtbNewTip.SelectionStart = intE2 - 1
                    rtbNewTip.SelectionLength = intE1 - intE2 + m_const_intTrennzLen + 1
                    rtbNewTip.SelectedText = ""
                    'löscht vorderen Teil
                    rtbNewTip.SelectionStart = iStart - 1
                    rtbNewTip.SelectionLength = iEnd - iStart + m_const_intTrennzLen + 1
                    rtbNewTip.SelectedText = ""
                    ' intI0 keeps counting across collections, so the tip names never collide.
                    rtbNewTip.SaveFile(m_TipsDirectory & "\tip" & Trim(Str(intI0)) & ".rtf")

                    intI0 = intI0 + 1
                    iEnd = intE2
                    If iEnd = intE1 Then Exit While
                End While
            Next
            rtbTmp.Dispose()
            rtbNewTip.Dispose()
        End If

    End Sub

    Private Sub GetNextTip()
        Dim strTip As String
        Dim strNewTip As String

        ' NextTip holds the tip shown last time. This call steps past it, wrapping to the first
        ' file, and then saves the tip it shows.
        strNewTip = Config.GetSetting(m_ThisApp, "TipOfTheDay", "NextTip")

        'see if file is in directory
        strTip = Dir(m_TipsDirectory & "\" & strNewTip)

        'if no file in directory then start at beginning 
        If strTip = vbNullString Then strNewTip = ""

        'for some reason there are no tips in directory so start restart
        strTip = Dir(m_TipsDirectory & "\*.rtf")
        If strTip = "" Then strNewTip = ""

        'if there is a file then find the next one
        If strNewTip <> "" Then
            'find last tip used
            Do While (strTip <> strNewTip)
                ' Dir() with no argument continues the last "*.rtf" enumeration, so no other Dir
                ' call may happen inside this walk.
                strTip = Dir()
            Loop

            'find next tip
            If strTip = strNewTip Then
                strTip = Dir()
                'if last tip then start from the top
                If strTip = "" Then
                    strTip = Dir(m_TipsDirectory & "\*.rtf")
                End If
            End If

        End If

        'save the next tip for next time
        Config.SaveSetting(m_ThisApp, "TipOfTheDay", "NextTip", strTip)

        'load next tip
        If strTip <> "" Then
            Try
                RichTipBox.LoadFile(m_TipsDirectory & "\" & strTip)
            Catch exc As Exception
                ' NextTip is already saved at this point, so the next Next click moves past the
                ' unreadable file.
                RichTipBox.Text = "Sorry but there is an installation error" & vbCrLf & _
                "Unable to read the Tip of the Day" & vbCrLf & exc.Message
            End Try
        Else
            'some other system error
            RichTipBox.Text = "Sorry but there is an installation error" & vbCrLf & "Unable to read the Tip of the Day"
        End If

    End Sub

End Class
