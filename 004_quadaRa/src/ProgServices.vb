Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports quadaRa.Functions

''' <summary>
''' Stack of program contexts: each Start makes a new instance the current one, and Dispose pops
''' back to the previous one. The name, version and display events belong to the current instance.
''' Status text, the changed flag and the transaction counter are shared by all of them.
''' </summary>
Public Class ProgServices

	Public Event Display(ByVal text As String)
	Public Event DisplaySubText(ByVal text As String)

	Private Shared m_text As String
	Private Shared mCurrent As ProgServices
	Private Shared ProgServStack As System.Collections.Stack
	Private mProgramName As String = ""
	Private mProgramVersion As String = ""

	''' <summary>
	''' Used as the settings key by LogFile and OnOffIndicator, so it must be set before those are
	''' created. With no context it starts one, and an empty name returns "INVALID".
	''' </summary>
	Public Shared Property ProgramName() As String
		Get
			If mCurrent Is Nothing Then
				Start()
				MsgBox("Program Services has not been started")
			End If
			If mCurrent.mProgramName = "" Then
				MsgBox("Program name is not set")
				Return ("INVALID")
			End If
			Return (mCurrent.mProgramName)
		End Get
		Set(ByVal Value As String)
			If mCurrent Is Nothing Then
				Start()
			End If
			mCurrent.mProgramName = Value
		End Set
	End Property

	Public Shared Property ProgramVersion() As String
		Get
			' Unlike ProgramName, this getter does not call Start.
			Return (mCurrent.mProgramVersion)
		End Get
		Set(ByVal Value As String)
			If mCurrent Is Nothing Then
				Start()
			End If
			mCurrent.mProgramVersion = Value
		End Set
	End Property

	''' <summary>
	''' A new instance becomes current at once and is pushed, so Current always follows the latest
	''' Start.
	''' </summary>
	Private Sub New()
		' Private : Only access by Start
		mCurrent = Me
		If ProgServStack Is Nothing Then
			ProgServStack = New System.Collections.Stack
		End If
		ProgServStack.Push(Me)
	End Sub

	''' <summary>
	''' Pops the top of the stack, whichever instance calls it, and makes the next one current. When
	''' the last one is popped, the stack is cleared but mCurrent still holds the popped instance.
	''' </summary>
	Public Sub Dispose()
		If ProgServStack.Count > 0 Then
			ProgServStack.Pop()
			If ProgServStack.Count > 0 Then
				mCurrent = CType(ProgServStack.Peek, ProgServices)
			Else
				ProgServStack = Nothing
			End If
		End If
	End Sub

	Public Shared Sub Start()
		' The constructor registers the instance, so the local is not needed afterwards.
		Dim ps As New ProgServices
	End Sub

	Public Shared Function Current() As ProgServices
		Return (mCurrent)
	End Function

	Private Sub IntDisplay()
		' Events are raised only on the current instance, so handlers must be attached to
		' Current() after the matching Start.
		RaiseEvent Display(m_text)
	End Sub

	Private Sub IntSubDisplay()
		RaiseEvent DisplaySubText(m_text)
	End Sub

	''' <summary>
	''' Both status properties share m_text, so reading either one returns whatever was set last
	''' through either.
	''' </summary>
	Public Shared Property DisplayStatusText() As String
		Get
			Return m_text
		End Get
		Set(ByVal Value As String)
			m_text = Value
			If Not mCurrent Is Nothing Then mCurrent.IntDisplay()
		End Set
	End Property

	Public Shared Property DisplaySubStatusText() As String
		Get
			Return m_text
		End Get
		Set(ByVal Value As String)
			m_text = Value
			If Not mCurrent Is Nothing Then mCurrent.IntSubDisplay()
		End Set
	End Property

    Private Shared m_Changed As Boolean = False
    Public Shared Function HasItChanged() As Boolean
        HasItChanged = m_Changed
    End Function

    Public Shared Sub HasChanged()
        m_Changed = True
        ' Stamps the change with the long date plus the time of day.
        m_DateStamp = Format(Now(), "D") & " " & TimeString
    End Sub

    Public Shared Sub HasNotChanged()
        m_Changed = False
    End Sub

    Private Shared m_DateStamp As String
    Public Shared Property DateStamp() As String
        Get
            DateStamp = m_DateStamp
        End Get
        Set(ByVal Value As String)
            m_DateStamp = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty DateStamp means now, formatted as in HasChanged.
    ''' </summary>
    Public Shared Sub ResetDateChanged(ByVal DateStamp As String, ByVal Changed As Boolean)
        m_Changed = Changed
        If DateStamp = "" Then
            m_DateStamp = Format(Now(), "D") & " " & TimeString
        Else
            m_DateStamp = DateStamp
        End If
    End Sub


    Private Shared m_ChangeNumber As Integer = 0
    Private Shared m_Last_action As String

    Public Shared Sub StartTransaction()
		' Only shows the status and writes a debug line; the counters are not touched.
		DisplayStatusText = "Start Transaction"
		LogFile.WriteDebug("Start Transaction")
    End Sub

    ''' <summary>
    ''' Which is appended in parentheses, e.g. "Delete" with "row 3" becomes "Delete (row 3)". The
    ''' changed flag and counter always advance, but saving, logging and status text happen only
    ''' when an undo/redo object exists. Example log line: "Action(3) Delete (row 3)".
    ''' </summary>
    Public Shared Sub EndTransaction(ByVal Action As String, Optional ByVal Which As String = "")
        If Which <> "" Then
            Which = " (" & Which & ")"
        End If
        Action = Action & Which
        HasChanged()
        m_Last_action = Action
        m_ChangeNumber = m_ChangeNumber + 1
        If Not UnDoReDo.CurrentUnDoReDo Is Nothing Then
            UnDoReDo.CurrentUnDoReDo.Save(Action)
            ' Str puts a leading space before positive numbers, and Trim removes it.
            LogFile.Write("Action(" & Trim(Str(m_ChangeNumber)) & ") " & m_Last_action)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If LogFile.Debug Then
                DisplayStatusText = "Action(" & Trim(Str(m_ChangeNumber)) & ") " & m_Last_action
            Else
                DisplayStatusText = m_Last_action
            End If
        End If
    End Sub

    Public Shared Sub InitialiseTransaction(ByVal Action As String)
        ' Clears the changed flag and restarts numbering at 0, so the first EndTransaction after
        ' it is Action(1).
        HasNotChanged()
        m_Last_action = Action
        m_ChangeNumber = 0
        If UnDoReDo.CurrentUnDoReDo Is Nothing Then
            Msg.ProgErr("UnDoReDo", "Not initialiased", MsgBoxStyle.OkOnly)
        Else
            UnDoReDo.CurrentUnDoReDo.Init(Action)
            LogFile.Write("Action(" & Trim(Str(m_ChangeNumber)) & ") " & m_Last_action)
            If LogFile.Debug Then
                DisplayStatusText = "Action(" & Trim(Str(m_ChangeNumber)) & ") " & m_Last_action
            Else
                DisplayStatusText = m_Last_action
            End If
        End If
    End Sub

    Public Shared ReadOnly Property TransactionNumber() As Integer
        Get
            TransactionNumber = m_ChangeNumber
        End Get
    End Property

    Public Shared ReadOnly Property TransactionText() As String
        Get
            TransactionText = m_Last_action
        End Get
    End Property

    ''' <summary>
    ''' Restores the counter and text without touching the undo state or the changed flag.
    ''' </summary>
    Public Shared Sub ResetActionActionNo(ByVal Action As String, ByVal ActionNo As Integer)
        m_ChangeNumber = ActionNo
        m_Last_action = Action
    End Sub

    Public Shared Sub MouseHourGlass()
        ' Cursor.Current lasts only until the form next handles messages, or until MouseNormal or
        ' EndTransaction resets it.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Public Shared Sub MouseNormal()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


End Class
