Imports Microsoft.VisualBasic
Imports quadaRa.Functions

''' <summary>
''' Uninstalls a program in three steps, each in its own Try so that a failure never stops the later
''' steps: it may delete the XML config files in the data folder, then clears the settings saved
''' under ProgName, then starts MsiExec to remove ProgCode.
''' </summary>
Public Class Remove
   '-------------------------------------------------------------------------------------------------
   Public Shared Sub Go( _
         ByVal ProgName As String, _
         ByVal ProgCode As String)
      Try
         ' Only a No answer deletes the config files, so a Yes keeps them for the newer version.
         If MessageBox.Show("Are you going to install a newer version of this program?", "Uninstall", MessageBoxButtons.YesNo) = DialogResult.No Then
            Dim Files() As String = System.IO.Directory.GetFiles(File.AppDataPath())
            Dim i As Integer
            Dim f As String
            For i = Files.GetLowerBound(0) To Files.GetUpperBound(0)
               f = Files(i)
               ' Both matches are case-sensitive anywhere in the full path, so
               ' "application_config1.xml" is deleted but "Application_Config.XML" is not.
               If InStr(f, "application_config", CompareMethod.Binary) > 0 And InStr(f, ".xml", CompareMethod.Binary) > 0 Then
                  System.IO.File.Delete(f)
               End If
            Next
         End If
      Catch ex As Exception
         MessageBox.Show("Uninstall - Unexpected error" & ControlChars.NewLine & ex.Message)
         MessageBox.Show("Uninstall - Unexpected error" & ControlChars.NewLine & ex.StackTrace)
      End Try

      Try
         ' Errors here are ignored, such as when no settings exist for ProgName.
         DeleteSetting(ProgName)
      Catch ex As Exception
      End Try

      Try
         ' ProgCode follows /x with no space between them, and Sub Go returns without waiting for
         ' MsiExec to finish.
         Shell("""MsiExec.exe"" /x" & ProgCode, AppWinStyle.NormalFocus)
      Catch ex As Exception
         MessageBox.Show("Uninstall - Unable to run MsiExec" & ControlChars.NewLine & ex.Message)
      End Try
   End Sub
  
End Class
