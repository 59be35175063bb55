Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports System.Threading
Imports quadaRa.Functions

''' <summary>
''' Shared log whose callers only queue text: Write and WriteDebug add lines to Records under a
''' lock, and a background thread started by Initialise drains them into a GeneralLogFile about
''' every 100 ms. Initialise must run before anything is written, and Close ends the thread.
''' </summary>
Public Class LogFile

	''' <summary>
	''' Phase of the writer thread: Start until the GeneralLogFile has been created, then Writing.
	''' StartThread waits for Writing, or for the thread to end, before it returns.
	''' </summary>
	Private Enum InternalAction
		Start
		Writing
	End Enum

	''' <summary>
	''' Request flag set on the caller's thread by ViewLogFile and Close and read by the writer loop
	''' on its next pass. A view request is reset to Idle once it has been served.
	''' </summary>
	Private Enum UserAction
		Idle
		ViewLogFile
		Close
	End Enum

	Private Shared mInternalAction As InternalAction
	Private Shared mUserAction As UserAction
	''' <summary>
	''' Pending lines in the order written, also used as the lock object. Nothing means not
	''' initialised, which is how a second Initialise call is detected.
	''' </summary>
	Private Shared Records As Collection

	Private Shared mClose As Boolean
	Private Shared mLog As GeneralLogFile
	Private Shared mLogName As String
	Private Shared mViewText As String
	Private Shared mDebug As Boolean ' Start with DEBUG set off
	''' <summary>
	''' Set only when the stored startup setting is "force". It makes the writer stop and restart
	''' the log file after every pass that had lines to write.
	''' </summary>
	Private Shared mForce As Boolean
	Private Shared t As Thread

	Public Shared Sub Initialise()
		Initialise("application")
	End Sub

	''' <summary>
	''' Resets all flags, reads the debug settings and then starts the writer thread. Lines queued
	''' while the settings are read, such as "DEBUG is ON", stay in Records until the thread drains
	''' them.
	''' </summary>
	Public Shared Sub Initialise(ByVal LogName As String)
		If Records Is Nothing Then
			Records = New Collection
			mDebug = False
			mForce = False
			mClose = False
			mInternalAction = InternalAction.Start
			mLogName = LogName
			_InitialiseConfigItems()
			StartThread()
		Else
			Msg.ProgMsg("Logfile already initialised", MsgBoxStyle.OkOnly)
		End If
	End Sub

	''' <summary>
	''' The stored Debug/Date is written only when it is empty, so the six-day window counts from
	''' the first recorded date. Example: stored day 1 plus 6 gives day 7; on day 8 that is earlier
	''' than today, so Startup is saved as "Off".
	''' </summary>
	Private Shared Sub _InitialiseConfigItems()
		Dim s As String
		Dim f As New dtDate("")
		Try
			s = Config.GetSetting(ProgServices.ProgramName, "Debug", "Date")
			If s = "" Then
				s = Now.ToString()
				Config.SaveSetting(ProgServices.ProgramName, "Debug", "Date", s)
			End If
			f.FromString = s
			f.Value = f.Value.AddDays(6)
			If f.Value.CompareTo(Date.Today) < 0 Then
				Config.SaveSetting(ProgServices.ProgramName, "Debug", "Startup", "Off")
			End If
			' mDebug was just set False, so the setter acts only when the result is True: it
			' stores "On" and queues "DEBUG is ON". For "force" this line leaves Debug off, and
			' the next step turns it on, which also stores "On" in place of "force".
			Debug = LCase(Config.GetSetting(ProgServices.ProgramName, "Debug", "Startup")) = "on"
			If LCase(Config.GetSetting(ProgServices.ProgramName, "Debug", "Startup")) = "force" Then
				Debug = True
				mForce = True
			End If
		Catch ex As Exception
			Msg.FileErr("Logfile", "Unable to complete initialisation of LogFile", ex)
		End Try
	End Sub

	''' <summary>
	''' Polls every 100 ms until WriteLogFile has created the log and switched mInternalAction to
	''' Writing, or has ended on an error.
	''' </summary>
	Private Shared Sub StartThread()
		t = New Thread(AddressOf WriteLogFile)
		t.Name = mLogName
		t.Start()
		' Wait until started, or until the thread has ended on an error
		While mInternalAction <> InternalAction.Writing AndAlso t.IsAlive
			Thread.Sleep(100)
		End While
	End Sub

	''' <summary>
	''' Assigning the current value does nothing. A real change saves Startup as On or Off and
	''' always writes a line saying so, even when debug is switched off.
	''' </summary>
	Public Shared Property Debug() As Boolean
		Get
			Return mDebug
		End Get
		Set(ByVal Value As Boolean)
			If mDebug = Value Then
				Return
			End If
			mDebug = Value
			If mDebug Then
				Config.SaveSetting(ProgServices.ProgramName, "Debug", "Startup", "On")
			Else
				Config.SaveSetting(ProgServices.ProgramName, "Debug", "Startup", "Off")
			End If
			If mDebug Then
				Write("DEBUG is ON")
			Else
				Write("DEBUG is OFF")
			End If
		End Set
	End Property

	''' <summary>
	''' Holds the same lock that the writer holds while it drains, so adding and removing never
	''' overlap.
	''' </summary>
	Private Shared Sub WriteLine(ByVal text As String)
		SyncLock Records
			If Records Is Nothing Then
				Msg.ProgMsg("Logfile not initialised", MsgBoxStyle.OkOnly)
				Return
			End If
			Records.Add(text)
		End SyncLock
	End Sub

	Public Shared Sub Write(ByVal text As String)
		WriteLine(text)
	End Sub

	''' <summary>
	''' Drops the text unless debug is on, so debug lines cost nothing when it is off.
	''' </summary>
	Public Shared Sub WriteDebug(ByVal text As String)
		If Not mDebug Then
			Return
		End If
		WriteLine(text)
	End Sub

	''' <summary>
	''' Returns a message string rather than failing until the writer thread has created mLog.
	''' </summary>
	Public Shared Function Filename() As String
		If mLog Is Nothing Then
			Return "Error Filename called before initialisation"
		Else
			Return (mLog.Filename)
		End If
	End Function

	''' <summary>
	''' Records the request and waits until the writer thread, which owns the file, has read the
	''' text on its next pass, within about 100 ms. The view then opens on the caller's thread, as
	''' a form shown from the writer thread hangs under Mono.
	''' </summary>
	Public Shared Sub ViewLogFile()
		mUserAction = UserAction.ViewLogFile
		While mUserAction = UserAction.ViewLogFile AndAlso t.IsAlive
			Thread.Sleep(100)
		End While
		' A writer that ended on an error before creating the log has nothing to show.
		If mLog IsNot Nothing Then mLog.ViewLogFile(mViewText)
	End Sub

	''' <summary>
	''' Polls the thread state ten times at 100 ms, about one second, before it warns. Records are
	''' drained on each pass before the request is checked.
	''' </summary>
	Public Shared Sub Close()
		' Tell the thread to close 
		mUserAction = UserAction.Close
		' Wait until really closed ?
		If Not t Is Nothing Then
			For i As Integer = 0 To 9
				Thread.Sleep(100)
				If t.ThreadState = ThreadState.Stopped Then
					Exit Sub
				End If
			Next
			MessageBox.Show("Logfile thread is not closing correctly", "Thread Control")
		End If
	End Sub

	''' <summary>
	''' Body of the writer thread. The first step creates the GeneralLogFile and sets Writing, which
	''' releases StartThread. Then it loops: drain Records, serve any user request, sleep 100 ms.
	''' </summary>
	Private Shared Sub WriteLogFile()
		Try
			Select Case mInternalAction
				Case InternalAction.Start
					mLog = New GeneralLogFile(mLogName)
					mInternalAction = InternalAction.Writing
				Case Else
					Msg.ProgErr("LogFile", "Error starting logfile", MsgBoxStyle.OkOnly)
					Exit Sub
			End Select

			While True
				Dim text As String
				Select Case mInternalAction
					Case InternalAction.Writing
						' Read before taking the lock, so it records whether this pass found
						' lines. Only such passes restart the file in force mode.
						Dim mcount As Boolean = Records.Count > 0
						SyncLock Records
							' Collection indexes start at 1, so taking and removing item 1 each
							' time writes the lines in the order they were added.
							While Records.Count > 0
								text = CStr(Records.Item(1))
								mLog.Write(text)
								Records.Remove(1)
							End While
						End SyncLock
						If mForce And mcount Then
							mLog.StopLogFile()
							mLog.StartLogFile()
						End If
				End Select
				Select Case mUserAction
					Case UserAction.Close
						mLog.Close()
						Exit While
					Case UserAction.ViewLogFile
						mViewText = mLog.GetLogFileText()
						mUserAction = UserAction.Idle
				End Select
				Thread.Sleep(100)
			End While
		Catch ex As Exception
			MessageBox.Show("LogFile Error " & ex.Message, "Execution Error")
		End Try
	End Sub

	''' <summary>
	''' Writes the version and name of every loaded module, then every process thread, into the log.
	''' The first failing entry stops the rest and is logged as one error line.
	''' </summary>
	Public Shared Sub Modules()
		Dim currentModule As System.Diagnostics.ProcessModule
		Dim currentThread As System.Diagnostics.ProcessThread
		Dim currentTheads As System.Diagnostics.ProcessThreadCollection
		Dim versInfo As System.Diagnostics.FileVersionInfo

		Try
			Write("Processes")
			For Each currentModule In System.Diagnostics.Process.GetCurrentProcess.Modules
				versInfo = currentModule.FileVersionInfo
				Write("   Ver: " + If(versInfo.FileVersion, "").PadRight(15) + " Module: " + currentModule.ModuleName)
			Next

			Write("Threads")
			currentTheads = System.Diagnostics.Process.GetCurrentProcess.Threads
			If currentTheads.Count = 0 Then
				Write(" No Threads")
			End If
			' Mono lists a thread it can't read as Nothing.
			For Each currentThread In currentTheads
				If Not currentThread Is Nothing Then Write("   Thread: " + currentThread.Id.ToString + " Started:" + currentThread.StartTime.ToString + " State: " + CStr(currentThread.ThreadState.ToString))
			Next

			Write("End of Process/Thread Information")
		Catch ex As Exception
			Write(" Module/Thread error " & ex.Message)
		End Try

	End Sub

End Class
