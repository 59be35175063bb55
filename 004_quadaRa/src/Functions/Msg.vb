Imports quadaRa.Forms

Namespace Functions
''' <summary>
''' Shows messages and errors in dialogs titled with ProgServices.ProgramName, and records each one
''' through LogFile before showing it.
''' </summary>
Public Class Msg

    ''' <summary>
    ''' Logs "code Msg", then shows "code - Msg" and returns the button the user pressed; the dash
    ''' is left out when code is empty.
    ''' </summary>
    Public Shared Function ProgMsg(ByVal code As String, _
                                   ByVal Msg As String, _
                                   Optional ByVal Xoptions _
                                    As MsgBoxStyle = MsgBoxStyle.OKOnly) As _
                                    MsgBoxResult
        LogFile.Write(code & " " & Msg)
        ' Resetting the cursor before the modal dialog keeps any busy cursor set by the caller
        ' from remaining while the dialog waits.
        Cursor.Current = Cursors.Default
        If code <> "" Then code &= " - "
        Return MsgBox(code & Msg, Xoptions, ProgServices.ProgramName)
    End Function

    ''' <summary>
    ''' Same as the overload above, without a code.
    ''' </summary>
    Public Shared Function ProgMsg(ByVal Msg As String, _
                                   Optional ByVal Xoptions _
                                    As MsgBoxStyle = MsgBoxStyle.OKOnly) As _
                                    MsgBoxResult
        LogFile.Write(Msg)
        Cursor.Current = Cursors.Default
        Return MsgBox(Msg, Xoptions, ProgServices.ProgramName)
    End Function

    ''' <summary>
    ''' Unlike ProgMsg, always puts " - " after the code, even when the code is empty.
    ''' </summary>
    Public Shared Function ProgErr(ByVal code As String, _
                                   ByVal Msg As String, _
                                   Optional ByVal Xoptions _
                                    As MsgBoxStyle = MsgBoxStyle.OKOnly) As _
                                    MsgBoxResult
        Cursor.Current = Cursors.Default
        ' LogFile.Debug is set before Write, so this entry and all later ones are written with it
        ' on; nothing here sets it back.
        LogFile.Debug = True
        LogFile.Write(code & " " & Msg)
        Return MsgBox(code & " - " & Msg, Xoptions, ProgServices.ProgramName)
    End Function

    ''' <summary>
    ''' Logs the message and the exception text as two entries, then shows them on two lines with an
    ''' exclamation icon, returning the result as an Integer.
    ''' </summary>
    Public Shared Function FileErr(ByVal code As String, _
                                   ByVal Msg As String, _
                                   ByVal e As System.Exception) As Integer
        Cursor.Current = Cursors.Default
        LogFile.Debug = True
        LogFile.Write(code & " " & Msg & " +...")
        LogFile.Write(e.Message)
        Return MsgBox(code & " - " & Msg & vbCrLf & e.Message, _
                                            MsgBoxStyle.Exclamation, _
                                            ProgServices.ProgramName)
    End Function

    Public Shared Function FileErr(ByVal Msg As String, _
                                   ByVal e As System.Exception) As Integer
        Cursor.Current = Cursors.Default
        LogFile.Debug = True
        LogFile.Write(Msg & " +...")
        LogFile.Write(e.Message)
        Return MsgBox(Msg & vbCrLf & e.Message, _
                      MsgBoxStyle.Exclamation, _
                      ProgServices.ProgramName)
    End Function

    ''' <summary>
    ''' Logs the exception's message, source, stack and target method, then shows a critical dialog
    ''' asking the user to report it; nothing here ends the program.
    ''' </summary>
    Public Shared Sub FatalErrMsg(ByVal e As Exception)
        Cursor.Current = Cursors.Default
        LogFile.Debug = True
        LogFile.Write("UNEXPECTED ERROR has ocurred")
        LogFile.Write("  Message: " & e.Message)
        LogFile.Write("  Source: " & e.Source)
        LogFile.Write("  Stack: " & e.StackTrace)
        LogFile.Write("  Target: " & e.TargetSite.Name)
        Dim msgtxt As String = String.Concat( _
           "An unexpected Error has occurred", vbCrLf & vbCrLf, _
           "Message: " & e.Message, vbCrLf & vbCrLf, vbCrLf, _
           "Please report this error (attaching the 'application.log' file, see Help->Support)", vbCrLf & vbCrLf, _
           "We suggest you save your data under a new name and close the program")
        MsgBox(msgtxt, _
                    MsgBoxStyle.Critical, _
                    ProgServices.ProgramName)
    End Sub

End Class
End Namespace
