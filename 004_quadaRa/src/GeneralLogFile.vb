Imports System.Windows.Forms
''' <summary>
''' Each instance owns one log file opened through Visual Basic file numbers. mFileno above zero
''' means open and -1 means closed, and every write checks it, so the object keeps running
''' quietly when the file could not be opened.
''' </summary>
Public Class GeneralLogFile
Dim mFileno As Integer = -1
Dim mFileName As String = ""
Dim mLogName As String
''' <summary>
''' Opens the file immediately, so every new instance starts a fresh log.
''' </summary>
Public Sub New(ByVal LogName As String)
    mLogName = LogName
    Initialise()
End Sub
Public Sub Close()
StopLogFile()
End Sub
Private Sub Initialise()
' FreeFile hands out an unused file number, which FileOpen needs.
mFileno = FreeFile()
    mFileName = LogName()
    Try
        ' Output mode creates the file, or empties it if it already exists.
        FileOpen(mFileno, mFileName, OpenMode.Output)
    Catch e As Exception
        mFileno = -1
        Functions.Msg.FileErr("LogFile", "Unable to open " & mLogName & ".LOG file (" & mFileName & ")", e)
        Exit Sub
    End Try

    ' If writing the system details fails, the file stays open for later Write calls.
    Try
        _Initialise()
    Catch e As Exception
        Functions.Msg.FileErr("Logfile", "Unable to output System status to LogFile", e)
    End Try


End Sub
''' <summary>
''' Builds the path as AppDataPath, then mLogName followed by a yyyyMMddHHmmss timestamp and
''' .log. Along the way it deletes older logs of this name: a matching .log file is kept only
''' when its path contains the first eight timestamp characters, the year-month-day part. Failed
''' deletions, such as a file in use, are ignored.
''' </summary>
Private Function LogName() As String
    Dim Dir As String
    Dim Files() As String
    Dim Filename As String
    Dim I As Integer
    Dim mm As String

    mm = Format(Now, "yyyyMMddHHmmss")
    Dir = Functions.File.AppDataPath
    Files = System.IO.Directory.GetFiles(Dir)

    For I = Files.GetLowerBound(0) To Files.GetUpperBound(0)
        Filename = Files(I)
        If InStr(Filename, mLogName) > 0 And InStr(Filename, ".log") > 0 Then
            Try
                If InStr(Filename, Mid(mm, 1, 8)) = 0 Then
                    System.IO.File.Delete(Filename)
                End If
            Catch
            End Try

        End If
    Next


    LogName = Dir & "\" & mLogName & mm & ".log"
End Function

''' <summary>
''' Writes a header of application, screen, system and regional details. If anything fails
''' partway, the exception details are written into the log in place of the remaining lines.
''' </summary>
Private Sub _Initialise()
    If mFileno > 0 Then

        Try
            Write("Application Log file")
            Write("Log file " & mFileName)
            Write("Start date/time  - " & Format(Now, "D") & " " & TimeString)

            Write("Application")
            Write("  Program Name     - " & Application.ProductName)
            Write("  Program Version  - " & Application.ProductVersion)
            Write("  ExecutablePath - " & Application.ExecutablePath)
            Write("  StartupPath - " & Application.StartupPath)
            Write("  UserAppDataPath - " & Application.UserAppDataPath)
            Write("  LocalUserAppDataPath - " & Application.LocalUserAppDataPath)
            Write("  CurrentInputLanguage - " & Application.CurrentInputLanguage.Culture.Name)
            Write("  CommonAppDataPath - " & Application.CommonAppDataPath)

            Write("Screen")
            Write("  PrimaryScreen.DeviceName - " & Screen.PrimaryScreen.DeviceName)
            Write("  PrimaryScreen.Bounds.Height - " & Screen.PrimaryScreen.Bounds.ToString)


            Write("SystemInformation")
            Write("  ComputerName - " & SystemInformation.ComputerName)
            Write("  DebugOS - " & Str(SystemInformation.DebugOS))
            Write("  MouseButtons - " & Str(SystemInformation.MouseButtons))
            Write("  MousePresent - " & Str(SystemInformation.MousePresent))
            Write("  Network - " & Str(SystemInformation.Network))
            Write("  UserName - " & SystemInformation.UserName)

            Write("  OS - " & Environment.OSVersion.ToString)
            Write("  Framework Version - " & Environment.Version.ToString)

            Write("Globalisation")
            Write("  EnglishName " & _
                System.Globalization.RegionInfo.CurrentRegion.EnglishName)
            Write("  Name " & _
                System.Globalization.RegionInfo.CurrentRegion.Name)
            Write("  ThreeLetterISORegionName " & _
                System.Globalization.RegionInfo.CurrentRegion.ThreeLetterISORegionName)
            Write("  CurrencySymbol " & _
                System.Globalization.RegionInfo.CurrentRegion.CurrencySymbol)
            Write("  ISOCurrencySymbol " & _
                System.Globalization.RegionInfo.CurrentRegion.ISOCurrencySymbol)
            Write("  IsMetric " & Str(System.Globalization.RegionInfo.CurrentRegion.IsMetric))
            Write("  Measurement Systems:Metric " & Metric.IsCurrentUserUsingMetric().ToString)

        Catch e As Exception
            Write("UNEXPECTED ERROR has ocurred while initialising LOGFILE")
            Write("  Message: " & e.Message)
            Write("  Source: " & e.Source)
            Write("  Stack: " & e.StackTrace)
            Write("  Target: " & e.TargetSite.Name)
            Write("  ToString: " & e.ToString)
        End Try
    End If
End Sub
''' <summary>
''' Prefixes each line with the current time. Calls made while the file is closed are dropped.
''' </summary>
Public Sub Write(ByVal text As String)
    If mFileno > 0 Then
        PrintLine(mFileno, TimeString & ": " & text)
    End If
End Sub
''' <summary>
''' Returns at once when the file is already closed, so repeated calls do nothing.
''' </summary>
Friend Sub StopLogFile()
    If mFileno = -1 Then
        Exit Sub
    End If
    FileClose(mFileno)
    mFileno = -1
End Sub
''' <summary>
''' Reopens the same file in Append mode so earlier lines are kept. It depends on mFileName
''' having been set by Initialise.
''' </summary>
Friend Sub StartLogFile()
    If mFileName = "" Then
        Exit Sub
    End If
    mFileno = FreeFile()
    Try
        FileOpen(mFileno, mFileName, OpenMode.Append)
    Catch e As Exception
        Functions.Msg.FileErr("", "Unable to reopen " & mLogName & ".LOG file", e)
        mFileno = -1
    End Try
End Sub
''' <summary>
''' Shows the given log text in a read-only, non-wrapping, scrollable text box inside a modal
''' form kept on top.
''' </summary>
Friend Sub ViewLogFile(ByVal Text As String)
    Dim dlog As frmEditForm
    Dim t As TextBox
    dlog = New frmEditForm(mLogName & " log file", "appLog", False)
    t = New TextBox()
    t.Multiline = True
    dlog.Panel.Controls.Add(t)
    t.Dock = DockStyle.Fill
    t.Font = New Font("Arial", 10)
    t.Text = ""
    t.ScrollBars = ScrollBars.Both
    t.WordWrap = False
    t.ReadOnly = True
    t.Text = Text
    t.SelectionLength = 0
    t.SelectionStart = 1
    dlog.TopMost = True
    dlog.ShowDialog()
    dlog.Dispose()
    dlog = Nothing
End Sub
''' <summary>
''' Closes the file before reading and reopens it afterwards if it was open. Closing writes out any buffered
''' lines so they appear in the text, and reopening lets Write keep working.
''' </summary>
Public Function GetLogFileText() As String
    Dim d As dtFile
    Dim wasOpen As Boolean = mFileno > 0

    StopLogFile()
    If mFileName <> "" Then
        d = New dtFile(mFileName)
        GetLogFileText = d.Text
    Else
        GetLogFileText = mLogName & " log file has not been started"
    End If
    If wasOpen Then StartLogFile()
End Function

Public Function Filename() As String
    Filename = mFileName
End Function


End Class
