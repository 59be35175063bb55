Option Strict On
Option Explicit On
Imports System.IO
''' <summary>
''' Keeps a bounded history of program states for undo and redo. Each state lives in a temporary
''' file that handlers of the SaveStatus and RestoreStatus events write or read. The class
''' itself only tracks, for each slot, the label, date stamp, changed flag and transaction
''' number. Save advances Current and fills a slot, Undo and Redo move Current and call
''' ResetProg, and SetCmds keeps the menu items and toolbar buttons in step with Current and
''' MaxSave. Instances nest through a shared stack, so the newest one is CurrentUnDoReDo until
''' Dispose pops it, and a slot count of zero turns the whole mechanism off.
''' </summary>
Public Class UnDoReDo
    Public Enum FileErr
        Saving
        Restoring
    End Enum
    Public Event SaveStatus(ByVal Filename As String)
    Public Event RestoreStatus(ByVal Filename As String)
    ''' <summary>
    ''' Newest live instance; the constructor sets it, and Dispose sets it back to the one below
    ''' on the shared stack.
    ''' </summary>
    Friend Shared CurrentUnDoReDo As UnDoReDo
    ''' <summary>
    ''' Shared across instances so a nested window's history can be dropped and the outer one
    ''' resumed in Dispose.
    ''' </summary>
    Private Shared UnDoStack As Stack
    Private WithEvents epNoUnDos As epNumeric
    ''' <summary>
    ''' Parallel arrays indexed by slot: slot N holds the temp file, label, date stamp, changed
    ''' flag and transaction number of the Nth saved state.
    ''' </summary>
    Dim TemporaryFiles() As String
    Dim RedoAction() As String
    Dim ActionNo() As Integer
    Dim DateStamp() As String
    Dim Changed() As Boolean
    ''' <summary>
    ''' Slot of the state the program is showing now; -1 means there is no history.
    ''' </summary>
    Dim Current As Integer
    ''' <summary>
    ''' Highest slot holding a saved state; slots above Current and up to MaxSave can be redone.
    ''' </summary>
    Dim MaxSave As Integer
    ''' <summary>
    ''' Starts True so Save records nothing until the slot count has been checked and the arrays
    ''' sized.
    ''' </summary>
    Dim UnDosAreOFF As Boolean = True
    Dim m_EditUnDo As MenuItem
    Dim m_EditReDo As MenuItem
    Dim m_ButUnDo As ToolBarButton
    Dim m_ButReDo As ToolBarButton
    ''' <summary>
    ''' Number of history slots; 10 unless the constructor argument or the stored setting
    ''' replaces it.
    ''' </summary>
    Dim mNoUnDos As New dtInteger(10)
    Public Sub New(ByVal MaxNo As Integer, ByVal EditUnDo As MenuItem, ByVal EditRedo As MenuItem, ByVal ButUnDo As ToolBarButton, ByVal ButReDo As ToolBarButton)
        ' The first instance creates the shared stack; later ones are pushed on top and become
        ' current.
        If UnDoStack Is Nothing Then
            UnDoStack = New Stack(3)
        End If
        UnDoStack.Push(Me)
        CurrentUnDoReDo = Me
        Dim sNoUnDos As String
        ' A stored count, when present, wins over MaxNo, so a count chosen in the status
        ' window carries over to later runs.
        sNoUnDos = Config.GetSetting(ProgramName, "apiUnDoReDo", "No")
        If sNoUnDos = "" Then
            Me.mNoUnDos.Value = MaxNo
        Else
            Me.mNoUnDos.ValueFromString = sNoUnDos
        End If
        MaxNo = mNoUnDos.Value
        ' With zero slots the arrays stay unallocated and Undo, Redo and Save return at once.
        UnDosAreOFF = (MaxNo = 0)
        If MaxNo > 0 Then
            ReDim TemporaryFiles(mNoUnDos.Value)
            ReDim RedoAction(mNoUnDos.Value)
            ReDim DateStamp(mNoUnDos.Value)
            ReDim Changed(mNoUnDos.Value)
            ReDim ActionNo(mNoUnDos.Value)
        End If
        m_EditReDo = EditRedo
        m_EditUnDo = EditUnDo
        m_ButReDo = ButReDo
        m_ButUnDo = ButUnDo
        ' Initialise marks every slot as having no file yet, then Init records the starting
        ' state in slot 0.
        Initialise()
        Init()
    End Sub
    Private WriteOnly Property NoUnDos() As Integer
        Set(ByVal Value As Integer)
            ' Deletes the old history's files first, because the ReDim below replaces the
            ' arrays and loses their names.
            Terminate()
            mNoUnDos.Value = Value
            Config.SaveSetting(ProgramName, "apiUnDoReDo", "No", mNoUnDos.ToString)
            UnDosAreOFF = (mNoUnDos.Value = 0)
            If mNoUnDos.Value > 0 Then
                ReDim TemporaryFiles(mNoUnDos.Value)
                ReDim RedoAction(mNoUnDos.Value)
                ReDim DateStamp(mNoUnDos.Value)
                ReDim Changed(mNoUnDos.Value)
                ReDim ActionNo(mNoUnDos.Value)
            End If
            Initialise()
            ' After the reset nothing is recorded, so undo and redo stay disabled until the
            ' next Save.
            NoSave()
            Msg.ProgMsg("Undo", "No of undo/redo items has been changed." & vbCrLf & "Undo/redo lists have been reset" & vbCrLf & "Window will be closed")
        End Set
    End Property
    Public Sub Undo()
        Try
            If UnDosAreOFF Then Exit Sub
            If Current > 0 Then
                ' Steps back one slot and restores it; the status text names the label of the
                ' slot just left, which is the action undone. Example: Current 3 becomes 2,
                ' and the message shows the label stored at slot 3.
                Current = Current - 1
                ResetProg()
                DisplayStatusText = "Undo (" & RedoAction(Current + 1) & ") complete"
            Else
                ' Reached only when Undo is called with nothing below Current; the slots are
                ' dumped to a message box and the history is cleared.
                Call Msg.ProgErr("UnDo Error", "Logic error in Undo")
                xDebug()
                NoSave()
            End If
        Catch ex As Exception
            Call Msg.FatalErrMsg(ex)
        End Try
    End Sub
    Public Sub Redo()
        Try
            If UnDosAreOFF Then Exit Sub
            If MaxSave > Current Then
                ' Steps forward to the next saved state; a blank label there means Save never
                ' filled that slot.
                Current = Current + 1
                If RedoAction(Current) = "" Then
                    Call Msg.ProgErr("Redo", "Reset error")
                End If
                ResetProg()
                DisplayStatusText = "Redo (" & RedoAction(Current) & ") complete"
            Else
                Call Msg.ProgErr("UnDo Error", "Logic error in Redo")
                xDebug()
                NoSave()
            End If
        Catch ex As Exception
            Call Msg.FatalErrMsg(ex)
        End Try
    End Sub
    Friend Sub Save(ByVal Action As String)
        Try
            If UnDosAreOFF Then Exit Sub
            ' The new state goes in the next slot; reaching the slot count means the history
            ' is full.
            Current = Current + 1
            ' Example with 10 slots: Current becomes 10, slots 1 to 9 shift down to 0 to 8,
            ' and the oldest state is dropped. Its file name is reused for slot 9, where
            ' Current ends, so the number of files never exceeds the slot count.
            If Current = Me.mNoUnDos.Value Then
                Dim an As Integer
                Dim t As String
                t = TemporaryFiles(0)
                For an = 0 To Me.mNoUnDos.Value - 2
                    TemporaryFiles(an) = TemporaryFiles(an + 1)
                    RedoAction(an) = RedoAction(an + 1)
                    DateStamp(an) = DateStamp(an + 1)
                    Changed(an) = Changed(an + 1)
                    ActionNo(an) = ActionNo(an + 1)
                Next an
                TemporaryFiles(Me.mNoUnDos.Value - 1) = t
                Current = Me.mNoUnDos.Value - 1
            End If
            ' Saving discards any redo states above the new slot.
            MaxSave = Current
            ' Handlers write the program state to the returned path, which is created the
            ' first time a slot is used. SetCmds runs before RedoAction is updated, so the
            ' Undo tooltip takes the new label from its argument.
            RaiseEvent SaveStatus(GetCurrentTempFile)
            SetCmds(Action)
            RedoAction(Current) = Action
            DateStamp(Current) = ProgServices.DateStamp
            Changed(Current) = HasItChanged()
            ActionNo(Current) = TransactionNumber
        Catch ex As Exception
            Call Msg.FatalErrMsg(ex)
            ' Any failure while saving clears the whole history rather than leaving a
            ' half-written slot usable.
            NoSave()
        End Try
    End Sub
    Private Sub NoSave()
        ' Resetting to -1 lets the next Save start again at slot 0.
        Current = -1
        MaxSave = -1
        SetCmds("No Undo")
    End Sub
    ''' <summary>
    ''' Called from outside when a state file cannot be written or read; it switches undo and
    ''' redo off for this instance and clears the history.
    ''' </summary>
    Public Sub FileError(ByVal ErrType As FileErr, ByVal e As Exception)
        Dim NoUnDos As String = vbCrLf & "Undo redo commands will be switched off" & vbCrLf & "Please report problem"
        Select Case ErrType
            Case FileErr.Restoring
                Call Msg.FileErr("UnDo Error", "Unable to complete Redo command" & NoUnDos, e)
            Case FileErr.Saving
                Call Msg.FileErr("UnDo Error", "Unable to save current state of program" & NoUnDos, e)
        End Select
        UnDosAreOFF = True
        NoSave()
    End Sub
    ''' <summary>
    ''' Fills each slot with a marker beginning with Required; GetCurrentTempFile replaces the
    ''' marker with a real temp file, and Terminate skips it when deleting.
    ''' </summary>
    Private Sub Initialise()
        Dim an As Integer
        If Not UnDosAreOFF Then
            For an = 0 To mNoUnDos.Value - 1
                TemporaryFiles(an) = "Required~@}!!£$%^&*()_-+=^&£^${]["
            Next an
        End If
    End Sub
    ''' <summary>
    ''' Clears the history and records the current program state as the only entry, so Undo
    ''' stays disabled until the next Save.
    ''' </summary>
    Friend Sub Init(Optional ByVal Action As String = "Initial status")
        NoSave()
        Save(Action)
    End Sub
    ''' <summary>
    ''' Undo is enabled when a slot exists below Current, and Redo when a saved slot lies above
    ''' it. The toolbar buttons copy the menu items' state, and their tooltips name the action.
    ''' Nothing at all changes when either toolbar button is missing.
    ''' </summary>
    Private Sub SetCmds(ByVal Action As String)
        If m_ButUnDo Is Nothing Then Exit Sub
        If m_ButReDo Is Nothing Then Exit Sub
        m_ButUnDo.ToolTipText = "Undo not available"
        m_ButReDo.ToolTipText = "Redo not available"
        If Current = -1 Then
            m_EditUnDo.Enabled = False
            m_EditReDo.Enabled = False
            m_ButUnDo.Enabled = False
            m_ButReDo.Enabled = False
        Else
            m_EditUnDo.Enabled = Current > 0
            m_EditReDo.Enabled = MaxSave > Current
            m_ButUnDo.Enabled = m_EditUnDo.Enabled
            m_ButReDo.Enabled = m_EditReDo.Enabled
            If m_ButUnDo.Enabled Then
                m_ButUnDo.ToolTipText = "Undo " & Chr(34) & Action & Chr(34)
            End If
            If m_ButReDo.Enabled Then
                m_ButReDo.ToolTipText = "Redo " & Chr(34) & RedoAction(Current + 1) & Chr(34)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the history in a modal edit window; layout is suspended while the panel is filled.
    ''' </summary>
    Public Sub MenuViewUndoStatus()
        Dim frpEditProperty As frmEditForm
        Dim pan As Panel
        frpEditProperty = New frmEditForm(ProgServices.ProgramName, "UNDO")
        pan = frpEditProperty.Panel
        pan.FindForm.SuspendLayout()
        Call CreatePropertiesMenu(pan)
        pan.FindForm.ResumeLayout(True)
        frpEditProperty.ShowDialog()
        frpEditProperty.Dispose()
    End Sub
    ''' <summary>
    ''' Controls are added in reverse order: the end marker first, then redo entries from
    ''' MaxSave down to Current+1, the redo heading, undo entries 0 to Current, the undo
    ''' heading, the on/off status, the slot-count editor limited to 0 to 300, and the status
    ''' heading last.
    ''' </summary>
    Public Sub CreatePropertiesMenu(ByVal Panel As Panel)
        Dim wC As Control
        Dim wS As epStatus
        Dim wH As epHeading
        Dim n As Integer
        Dim s As dtStatusText
        wC = New epEnd()
        Panel.Controls.Add(wC)
        ' Redo entries exist when a saved slot lies above Current.
        If MaxSave > Current Then
            For n = MaxSave To Current + 1 Step -1
                s = New dtStatusText(RedoAction(n))
                wS = New epStatus("[" & Trim(Str(n)) & "] " & DateStamp(n), s)
                Panel.Controls.Add(wS)
            Next n
        Else
            s = New dtStatusText("")
            wS = New epStatus("List is empty", s)
            Panel.Controls.Add(wS)
        End If
        wH = New epHeading(" Redo List", 2)
        Panel.Controls.Add(wH)
        For n = 0 To Current
            s = New dtStatusText(RedoAction(n))
            wS = New epStatus("[" & Trim(Str(n)) & "] " & DateStamp(n), s)
            Panel.Controls.Add(wS)
        Next n
        wH = New epHeading(" Undo List", 2)
        Panel.Controls.Add(wH)
        If UnDosAreOFF Then
            s = New dtStatusText("Disabled")
        Else
            s = New dtStatusText("Enabled")
        End If
        wS = New epStatus("Undo/Redo", s)
        Panel.Controls.Add(wS)
        ' Held in a WithEvents field so its Validated event can apply a new slot count.
        epNoUnDos = New epNumeric("Maximum no of Undos", mNoUnDos, "Maximum no of Undo and Redo commands that can be handled", 0, 300)
        Panel.Controls.Add(epNoUnDos)
        wH = New epHeading("Undo/Redo Status")
        Panel.Controls.Add(wH)
    End Sub
    Private Sub ResetProg()
        ' An out-of-range slot clears the history instead of restoring anything.
        If Current > -1 And Current < mNoUnDos.Value Then
            ' Restores the slot's saved date stamp and changed flag first; handlers then read
            ' the slot's file, and the command states and transaction number follow.
            ProgServices.ResetDateChanged(DateStamp(Current), Changed(Current))
            RaiseEvent RestoreStatus(GetCurrentTempFile)
            SetCmds(RedoAction(Current))
            ProgServices.ResetActionActionNo(RedoAction(Current), ActionNo(Current))
        Else
            Call Msg.ProgErr("UnDo", "Logic error in ResetProg")
            xDebug()
            NoSave()
        End If
    End Sub
    ''' <summary>
    ''' Shows, for every slot, its number, transaction number, date stamp, label, changed flag
    ''' and file name in one message box.
    ''' </summary>
    Private Sub xDebug()
        Dim an As Integer
        Dim Msg As String
        Msg = "Current" & Str(Current)
        For an = 0 To mNoUnDos.Value - 1
            Msg = Msg & vbCrLf & Str(an) & "," & Str(ActionNo(an)) & "," & DateStamp(an) & "," & RedoAction(an) & "," & Str(Changed(an)) & "," & TemporaryFiles(an)
        Next an
        MsgBox(Msg)
    End Sub
    ''' <summary>
    ''' Deletes this instance's files and pops the shared stack, so the instance below becomes
    ''' current again.
    ''' </summary>
    Public Sub Dispose()
        Terminate()
        If UnDoStack.Count > 0 Then
            UnDoStack.Pop()
            If UnDoStack.Count > 0 Then
                CurrentUnDoReDo = CType(UnDoStack.Peek, UnDoReDo)
            Else
                CurrentUnDoReDo = Nothing
            End If
        End If
    End Sub
    Public Sub Terminate()
        ' There is nothing to delete when undo was off from the start, since the arrays were
        ' never allocated.
        If TemporaryFiles Is Nothing Then Exit Sub
        Dim an As Integer
        Dim Fname As String
        For an = 0 To mNoUnDos.Value - 1
            Fname = TemporaryFiles(an)
            Try
                ' Slots still holding the marker have no file. A failed delete is reported,
                ' and the loop goes on with the next slot.
                If Not Fname.StartsWith("Required") Then
                    System.IO.File.Delete(Fname)
                End If
            Catch ex As Exception
                Call Msg.FileErr("Undo", "Unable to delete temporary files", ex)
                xDebug()
            End Try
        Next an
    End Sub
    ''' <summary>
    ''' A changed slot count goes through NoUnDos, which resets all history, so the edit window
    ''' is closed afterwards.
    ''' </summary>
    Private Sub epNoUnDos_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epNoUnDos.Validated
        Dim b As Boolean
        ' HasChanged is read before EndTransaction so the close decision reflects the edit
        ' that was made.
        b = epNoUnDos.HasChanged
        If epNoUnDos.HasChanged Then
            NoUnDos = epNoUnDos(mNoUnDos)
        End If
        epNoUnDos.EndTransaction(True)
        ' EndTransaction(True) leaves the flag set; it is cleared so that closing, which validates
        ' every panel again under Mono, does not apply the count a second time.
        epNoUnDos.HasChanged = False
        If b Then
            epNoUnDos.FindForm.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the file for slot Current, creating a temp file and logging its name the first
    ''' time the slot is used.
    ''' </summary>
    Private Function GetCurrentTempFile() As String
        GetCurrentTempFile = TemporaryFiles(Current)
        If GetCurrentTempFile.StartsWith("Required") Then
            GetCurrentTempFile = System.IO.Path.GetTempFileName()
            TemporaryFiles(Current) = GetCurrentTempFile
            LogFile.Write("    UndoRedo File(" & Current.ToString & ")= " & GetCurrentTempFile)
        End If
    End Function
End Class
