Friend Module PlaySound
    Private Declare Function sndPlaySound Lib "winmm.dll" Alias "sndPlaySoundA" (ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer
    Private Const SND_SYNC As Short = &H0S
    Private Const SND_NODEFAULT As Short = &H2S
    Private Const SND_ASYNC As Short = &H1S

    ''' <summary>
    ''' Plays zding.wav from the startup folder with SND_ASYNC, so the caller does not wait for the
    ''' sound. The return value is not checked and On Error Resume Next skips errors, so a missing
    ''' file or failed call is silent.
    ''' </summary>
    Public Sub IXBEROBeep()
        On Error Resume Next
        Dim ReturnVal As Integer
        ReturnVal = sndPlaySound(System.Windows.Forms.Application.StartupPath & "\zding.wav", SND_ASYNC)
    End Sub

End Module
