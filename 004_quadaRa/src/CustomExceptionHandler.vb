Public Class CustomExceptionHandler

  ''' <summary>
  ''' Signature matches Application.ThreadException, so it can be attached there. If building or
  ''' showing the detailed dialog throws, a plain stop box is shown and the application exits in the
  ''' Finally whether or not that box itself fails. Otherwise Abort exits, while Retry and Ignore
  ''' return and let the message loop go on.
  ''' </summary>
  Public Sub OnThreadException(ByVal Sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
    ' Cancel as the starting value means a failed dialog can never match the Abort test below.
    Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Try
      result = Me.ShowThreadExceptionDialog(t.Exception)
    Catch
      Try
        System.Windows.Forms.MessageBox.Show("Fatal Error", "Fatal Error", _
         System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore, _
         System.Windows.Forms.MessageBoxIcon.Stop)
      Finally
        Application.Exit()
      End Try
    End Try

    If result = System.Windows.Forms.DialogResult.Abort Then
      Application.Exit()
    End If
  End Sub 'OnThreadException


  Private Function ShowThreadExceptionDialog(ByVal e As Exception) As DialogResult

    Dim errorMsg As String = "An error occurred please contact www.support-desk.example for support" & vbCrLf & vbCrLf & _
     "see HELP->Support (Please provide the application.log file)" & vbCrLf & vbCrLf & _
     "Error information:" & vbCrLf
    errorMsg = errorMsg & e.Message & vbCrLf & vbCrLf & _
   "Stack Trace:" & vbCrLf & _
    e.StackTrace
    ' Logged before the box is shown, so the record exists even if showing the dialog fails.
    LogFile.Write(errorMsg)
    Return System.Windows.Forms.MessageBox.Show(errorMsg, "Application Error", _
    System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore, _
    System.Windows.Forms.MessageBoxIcon.Stop)
  End Function 'ShowThreadExceptionDialog

  ''' <summary>
  ''' Shared counterpart for errors caught in code: the same logged text plus a LogFile.Modules
  ''' call, but only an OK button and no exit.
  ''' </summary>
  Public Shared Sub ShowExceptionDialog(ByVal e As Exception)
    Dim errorMsg As String = "An error occurred please contact www.support-desk.example for support" & vbCrLf & vbCrLf & _
    "see HELP->Support (Please provide the application.log file)" & vbCrLf & vbCrLf & _
     "Error information:" & vbCrLf
    errorMsg = errorMsg & e.Message & vbCrLf & vbCrLf & _
   "Stack Trace:" & vbCrLf & _
    e.StackTrace
    LogFile.Write(errorMsg)
    LogFile.Modules()

    System.Windows.Forms.MessageBox.Show(errorMsg, "Application Error", _
         MessageBoxButtons.OK, _
         MessageBoxIcon.Error)
  End Sub

End Class
