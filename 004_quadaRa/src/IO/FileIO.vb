Imports System.IO
Imports System.Windows.Forms
Imports quadaRa.Functions


Namespace IO

    ''' <summary>
    ''' Keeps track of one data file path for a document program and runs its open, import, save and
    ''' save-as dialogs, probing each chosen file by opening and closing it with the Visual Basic
    ''' file functions. The path lives in mFile; setting FileName refreshes mFileOK from the file's
    ''' existence and raises FileNameChanged only when the text differs. FileSave rotates numbered
    ''' backups before the new content is written, with the backup count read from and saved to
    ''' program settings. Lock keeps the file open until UnLock or Close, and CreatePropertiesMenu
    ''' and ValidatePropertiesMenu work as a pair to build and tear down the properties panel.
    ''' </summary>
    Public Class FileIO

        Public Event FileNameChanged(ByVal NewName As String)
        ''' <summary>
        ''' Numeric editor for the backup count; it exists only while the properties panel is built
        ''' for a named file, and its Validated event writes the new count back to settings.
        ''' </summary>
        Dim WithEvents epNoBackups As epNumeric

        Dim mFile As New dtFile("")
        Dim mImportFile As String
        Dim mFileOK As Boolean = False
        Dim mDateStamp As String
        ''' <summary>
        ''' Number of .bakN copies kept on each save; zero turns backup rotation off.
        ''' </summary>
        Dim mNoBackups As New dtInteger(0)

        Dim mInitialDirectory As String = ""
        Dim mTitle As String = ""
        Dim epSaved As epStatus
        ''' <summary>
        ''' File number held open by Lock, or -1 when nothing is locked.
        ''' </summary>
        Dim LockFileNo As Integer = -1

        Sub New()
            ' mFile already starts empty, so this assignment finds no change and raises no
            ' FileNameChanged event.
            FileName = ""
            ' Loads the backup count that epNoBackups_Validated saves under the same program,
            ' section and key.
            mNoBackups.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "apiBackup", "No")
        End Sub

        ReadOnly Property FileExists() As Boolean
            Get
                Return mFileOK
            End Get
        End Property
        Property FileName() As String
            Get
                Return mFile.Value
            End Get
            Set(ByVal Value As String)
                ' Names are kept with backslashes, as the rest of the program reads them. Assigning
                ' the same name again does nothing, so listeners only hear real changes and mFileOK
                ' is not recomputed.
                If Value <> "" Then Value = URL.ConvertForwardSlash(Value)
                If mFile.Value <> Value Then
                    mFile.Value = Value
                    mFileOK = mFile.Exists
                    RaiseEvent FileNameChanged(Value)
                End If
            End Set
        End Property
        Private ReadOnly Property File() As dtFile
            Get
                Return mFile
            End Get
        End Property
        ReadOnly Property FileDirectory() As String
            Get
                ' InStrRev and Mid are 1-based: for "C:\data\a.dat" pos is 8 and the result is
                ' "C:\data"; a name with no backslash gives "".
                Dim pos As Integer = InStrRev(FileName, "\")

                If pos > 0 Then
                    Return Mid(FileName, 1, pos - 1)
                Else
                    Return ""
                End If
            End Get
        End Property
        Property InitialDirectory() As String
            Get
                Return mInitialDirectory
            End Get
            Set(ByVal Value As String)
                mInitialDirectory = Value
            End Set
        End Property
        Property Title() As String  'filedialog title
            Get
                Return mTitle
            End Get
            Set(ByVal Value As String)
                mTitle = Value
            End Set
        End Property
        ReadOnly Property ImportFileName() As String
            Get
                Return mImportFile
            End Get
        End Property

        'Filemenus
        Sub Open(ByVal FileExtDesc As String, ByVal FileExtension1 As String, ByVal FileExtension2 As String, Optional ByRef FN As String = "*")
            Try
                Dim OpenFile As New OpenFileDialog()
                Dim FileNumber As Integer

                OpenFile.Filter = quadaRa.Functions.File.Filter(FileExtDesc, FileExtension1, FileExtension2, FN)

                OpenFile.FilterIndex = 1
                OpenFile.RestoreDirectory = True
                If mInitialDirectory <> "" Then
                    OpenFile.InitialDirectory = mInitialDirectory
                End If
                If mTitle <> "" Then
                    OpenFile.Title = mTitle
                End If

                ' A cancelled dialog leaves the current file name and flags untouched.
                If OpenFile.ShowDialog() = DialogResult.OK Then
                    ' Opening for input and closing at once only proves the file can be read; no
                    ' content is loaded here.
                    FileNumber = FreeFile()
                    Try
                        FileOpen(FileNumber, OpenFile.FileName, OpenMode.Input)
                        FileClose(FileNumber)
                        ' The FileName setter recomputes mFileOK from mFile.Exists whenever the
                        ' chosen path differs from the current one, so the value set here stands
                        ' only when the same path is picked again.
                        mFileOK = True
                        FileName = OpenFile.FileName
                    Catch ex As Exception
                        Msg.FileErr("Open File", "Unable to open file", ex)
                        FileNumber = -1
                        mFileOK = False
                        ' The name is kept even when the read probe fails, so the caller still
                        ' sees which file was picked.
                        FileName = OpenFile.FileName
                    End Try
                End If
            Catch ex As Exception
                Msg.FatalErrMsg(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Picks a file to import without touching FileName; the path is exposed through
        ''' ImportFileName, which becomes "" on cancel, while mFileOK reflects whether the import
        ''' file could be read.
        ''' </summary>
        Sub Import(ByVal Filter As String)
            Dim OpenFile As New OpenFileDialog()
            Dim FileNumber As Integer

            OpenFile.Filter = Filter

            OpenFile.FilterIndex = 1
            OpenFile.RestoreDirectory = True

            If OpenFile.ShowDialog() = DialogResult.OK Then
                mImportFile = OpenFile.FileName
                FileNumber = FreeFile()
                Try
                    FileOpen(FileNumber, mImportFile, OpenMode.Input)
                    FileClose(FileNumber)
                    mFileOK = True
                Catch ex As Exception
                    Msg.FileErr("Open File", "Unable to open file", ex)
                    FileNumber = -1
                    mFileOK = False
                End Try
            Else
                mImportFile = ""
            End If
        End Sub
        Sub OpenRecentFile(ByVal RecentFile As String)
            Dim FileNumber As Integer

            Try
                ' The name is set before the probe, so a file that cannot be read still becomes
                ' the current FileName with mFileOK False.
                FileName = RecentFile
                FileNumber = FreeFile()
                FileOpen(FileNumber, mFile.Value, OpenMode.Input)
                FileClose(FileNumber)
                mFileOK = True
            Catch ex As Exception
                Msg.FileErr("Open", "Unable to read file", ex)
                FileNumber = -1
                mFileOK = False
            End Try
        End Sub
        Sub Lock()
            Try
                ' Reset first so that a failure in FreeFile or FileOpen leaves no stale number for
                ' UnLock to close.
                LockFileNo = -1
                LockFileNo = FreeFile()
                If Trim(FileName) <> "" Then
                    ' Reading every line to the end leaves the file open under LockFileNo; it
                    ' stays open until UnLock or Close releases it.
                    FileOpen(LockFileNo, mFile.Value, OpenMode.Input)
                    While Not EOF(LockFileNo)
                        LineInput(LockFileNo)
                    End While
                End If
            Catch ex As Exception
                Msg.FileErr("Lock", "Unable to lock file", ex)
                LockFileNo = -1
            End Try
        End Sub
        Sub UnLock()
            ' Only a positive number was handed out by FreeFile, so -1 skips the close.
            If LockFileNo > 0 Then
                FileClose(LockFileNo)
            End If
            LockFileNo = -1
        End Sub
        Sub Close()
            UnLock()
            FileName = ""
            mDateStamp = ""
            mFileOK = False
            ' Clearing the changed flag stops the program treating the closed, empty document as
            ' unsaved.
            ProgServices.HasNotChanged()
        End Sub
        Function FileSave(ByRef FileExtDesc As String, ByRef FileExtension1 As String, ByRef FileExtension2 As String, Optional ByRef FN As String = "*") As Boolean
            ' With no name yet, saving falls back to the save-as dialog.
            If Trim(mFile.Value) = "" Then
                Return FileSaveAs(FileExtDesc, FileExtension1, FileExtension2, FN)
            Else
                ' No data is written here: the current file is moved to .bak1 and the changed flag
                ' cleared, leaving FileName free for the new content to be written to.
                Try
                    RenameFiles()
                Catch ex As Exception
                    Msg.FileErr("Save", "Unable to make backup copy", ex)
                    Return False
                End Try
                ProgServices.HasNotChanged()
                Return True
            End If
        End Function
        Private Sub RenameFiles()
            ' With zero backups the existing file stays in place and is not renamed.
            If mNoBackups.Value = 0 Then Exit Sub

            ' Rotation runs oldest first: with three backups, .bak3 is deleted, .bak2 becomes
            ' .bak3, .bak1 becomes .bak2, then the file becomes .bak1, so no rename targets a name
            ' still in use.
            System.IO.File.Delete(FileName & ".bak" & Trim(Str(mNoBackups.Value)))
            For a As Integer = mNoBackups.Value - 1 To 1 Step -1
                ' Backups that do not exist yet, as on the first few saves, raise errors that are
                ' ignored so the rotation carries on.
                Try
                    Rename(mFile.Value & ".bak" & Trim(Str(a)), mFile.Value & ".bak" & Trim(Str(a + 1)))
                Catch
                End Try
            Next
            Try
                Rename(FileName, FileName & ".bak1")
            Catch ex As Exception When Not System.IO.File.Exists(FileName)
            End Try
        End Sub
        Function FileSaveAs(ByRef FileExtDesc As String, ByRef FileExtension1 As String, ByRef FileExtension2 As String, Optional ByRef FN As String = "*") As Boolean
            Dim Filter As String
            Dim tmp As String

            Try
                Filter = quadaRa.Functions.File.Filter(FileExtDesc, FileExtension1, FileExtension2, FN)
                FileSaveAs = False
                ' The dialog opens with the current name, trimmed, as its suggestion.
                tmp = Trim(FileName)
                If GetSaveAsFileName(tmp, Filter, FN) Then
                    ' Only a confirmed dialog changes FileName and clears the changed flag; a
                    ' cancel or an error returns False.
                    FileName = tmp
                    ProgServices.HasNotChanged()
                    FileSaveAs = True
                End If
            Catch ex As Exception
                Msg.FatalErrMsg(ex)
            End Try
        End Function


        ''' <summary>
        ''' Asks for an export path; unlike FileSaveAs it starts with an empty name and never
        ''' changes FileName or the changed flag, returning the chosen path or "" on cancel.
        ''' </summary>
        Function FileSaveAsOtherFormat(ByRef FileExtDesc As String, ByRef FileExtension1 As String, ByRef FileExtension2 As String, Optional ByRef FN As String = "*") As String
            Dim Filter As String
            Dim tmp As String

            Filter = quadaRa.Functions.File.Filter(FileExtDesc, FileExtension1, FileExtension2, FN)
            FileSaveAsOtherFormat = ""
            tmp = ""
            If GetSaveAsFileName(tmp, Filter, FN) Then
                FileSaveAsOtherFormat = tmp
            End If
        End Function
        ''' <summary>
        ''' File is both the suggested name shown in the dialog and, on OK, the chosen path passed
        ''' back to the caller.
        ''' </summary>
        Function GetSaveAsFileName(ByRef File As String, ByVal Filter As String, Optional ByRef FN As String = "") As Boolean
            Dim SaveFile As New SaveFileDialog

            GetSaveAsFileName = False

            SaveFile.FileName = File

            SaveFile.Filter = Filter

            If mTitle <> "" Then
                SaveFile.Title = mTitle
            End If

            If mInitialDirectory <> "" Then
                SaveFile.InitialDirectory = mInitialDirectory
            End If

            If SaveFile.ShowDialog() = DialogResult.OK Then
                File = SaveFile.FileName
                GetSaveAsFileName = True
            End If
        End Function
        Sub UpdateHasChanged()
            ' epSaved exists only after CreatePropertiesMenu has run, so this does nothing before
            ' the panel is built.
            If Not epSaved Is Nothing Then
                epSaved.StatusText = Str(ProgServices.HasItChanged())
            End If
        End Sub
        Sub CreatePropertiesMenu(ByVal Panel As Panel)
            Dim st As dtStatusText
            Dim epDateStamp As epStatus
            Dim epFile As epStatus
            Dim eph As epHeading
            Dim changed As dtStatusText
            Dim fname As dtStatusText


            eph = New epHeading("File Information", 2)
            fname = New dtStatusText(FileName)
            ' An unsaved document shows a quoted notice instead of an empty name.
            If Trim(FileName) = "" Then
                fname.Value = Chr(34) & "Data has not been saved" & Chr(34)
            End If
            epFile = New epStatus("File Name", fname)
            changed = New dtStatusText(Str(ProgServices.HasItChanged()))
            epSaved = New epStatus("Changed since last save", changed)
            st = New dtStatusText(ProgServices.DateStamp)
            epDateStamp = New epStatus("Date Stamp", st)

            ' The backup-count editor, limited to 0 through 5, and the file's own status rows
            ' appear only once the file has a name.
            If Trim(mFile.Name) <> "" Then
                epNoBackups = New epNumeric("No of backup copies", mNoBackups, "This option will save backup copies every time you save your data, the files are called xxxx.bak1, xxxx.bak2 etc", 0, 5)
                mFile.CreateStatusMenu(Panel)
                Panel.Controls.Add(epNoBackups)
            End If
            ' The panel is disabled while the rows are added and enabled again afterwards.
            Panel.Enabled = False

            If mFile.Value = "" Then
                Panel.Controls.AddRange(New System.Windows.Forms.Control() {epDateStamp, epSaved, epFile, eph})
            Else
                Panel.Controls.AddRange(New System.Windows.Forms.Control() {epDateStamp, epSaved, epFile, eph})
            End If
            Panel.Enabled = True
        End Sub
        ''' <summary>
        ''' Tears down what CreatePropertiesMenu built: the backup editor is disposed, mFile removes
        ''' its own rows, then every remaining control is cleared from the panel.
        ''' </summary>
        Sub ValidatePropertiesMenu(ByVal Panel As Panel)
            If Not epNoBackups Is Nothing Then epNoBackups.Dispose()
            If Not mFile Is Nothing Then mFile.ValidatePropertiesMenu(Panel)
            If Not Panel Is Nothing Then Panel.Controls.Clear()

        End Sub
        Private Sub epNoBackups_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epNoBackups.Validated

            ' The count is read and persisted only when the editor reports a change; the
            ' transaction is ended either way.
            If epNoBackups.HasChanged Then
                mNoBackups.Value = epNoBackups(mNoBackups)
                Config.SaveSetting(ProgServices.ProgramName, "apiBackup", "No", mNoBackups.ToString)
            End If
            epNoBackups.EndTransaction(False)
        End Sub
    End Class
End Namespace
