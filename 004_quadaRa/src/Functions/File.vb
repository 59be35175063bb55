Option Strict Off
Option Explicit On 

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Text
Namespace Functions
''' <summary>
''' Shared helpers keep their cached folder paths in the private fields below. An empty string means
''' not yet computed, so each getter fills its field on the first call and returns it afterwards.
''' </summary>
Public Class File
	''' <summary>
	''' Expand expects this marker as the first value of every record. ConcatFolder writes the same
	''' text as a literal, so the two must change together.
	''' </summary>
	Const cHeader As String = "***Header"
    Private Shared mDataFolder As String = ""
    Private Shared mDir As String = ""
    Private Shared m_ResourcesDir As String = ""
    Private Shared m_SharedResourcesDir As String = ""

    ''' <summary>
    ''' Builds a dialog filter with two entries: the given type with one or two extensions, then All
    ''' Files. For example, Filter("Text", "txt", "csv") yields "Text (*.txt;*.csv)|*.txt;*.csv|All
    ''' Files (*.*)|*.*", and an empty second extension drops the ";*.csv" part. FN replaces the
    ''' leading * of each pattern.
    ''' </summary>
    Public Shared Function Filter(ByVal FileExtDesc As String, _
            ByVal FileExtension1 As String, _
            ByVal FileExtension2 As String, _
            Optional ByRef FN As String = "*") As String
        Dim f1 As String
        Dim f2 As String

        f1 = FN & "." & FileExtension1
        If FileExtension2 <> "" Then
            f2 = ";" & FN & "." & FileExtension2
        Else
            f2 = ""
        End If

        Filter = FileExtDesc & " (" & f1 & f2 & ")|" & f1 & f2 & "|All Files (*.*)|*.*"
        Return Filter
    End Function

    ''' <summary>
    ''' Uses the same scheme as Filter but puts two typed groups ahead of All Files, so FilterIndex
    ''' 1 or 2 selects a group and 3 selects All Files.
    ''' </summary>
    Public Shared Function Filter2(ByVal FileExtDesc1 As String, _
            ByVal FileExtension1 As String, _
            ByVal FileExtension1a As String, _
            ByVal FileExtDesc2 As String, _
            ByVal FileExtension2 As String, _
            ByVal FileExtension2a As String, _
            Optional ByRef FN As String = "*") As String
        Dim Filter As String
        Dim f1 As String
        Dim f2 As String
        Dim f3 As String
        Dim f4 As String

        f1 = FN & "." & FileExtension1
        If FileExtension1a <> "" Then
            f2 = ";" & FN & "." & FileExtension1a
        Else
            f2 = ""
        End If

        f3 = FN & "." & FileExtension2
        If FileExtension2a <> "" Then
            f4 = ";" & FN & "." & FileExtension2a
        Else
            f4 = ""
        End If

        Filter = FileExtDesc1 & " (" & f1 & f2 & ")|" & f1 & f2 & "|" _
                & FileExtDesc2 & " (" & f3 & f4 & ")|" & f3 & f4 & "|All Files (*.*)|*.*"
        Return Filter
    End Function
    ''' <summary>
    ''' Shows an open dialog that starts in the folder given by File. Returns the chosen path, or
    ''' File unchanged when the user cancels.
    ''' </summary>
    Public Shared Function Find(ByVal File As String, ByVal FileExtDesc As String, ByVal FileExtension1 As String, ByVal FileExtension2 As String) As String
        Dim FileDialog As New OpenFileDialog
        FileDialog.InitialDirectory = File
        FileDialog.Filter = Filter(FileExtDesc, FileExtension1, FileExtension2)
        ' FilterIndex is one-based, so 1 preselects the typed group rather than All Files.
        FileDialog.FilterIndex = 1
        ' RestoreDirectory puts the process's current directory back after the dialog closes, so
        ' relative paths used elsewhere still resolve as before.
        FileDialog.RestoreDirectory = True
        If FileDialog.ShowDialog() = DialogResult.OK Then
            Return FileDialog.FileName
        End If
        Return File
    End Function

    ''' <summary>
    ''' Returns the folder that holds the executable, cached in mDir after the first call.
    ''' </summary>
    Public Shared Function AppPath() As String
        If mDir = "" Then
            mDir = System.IO.Directory.GetParent(Application.ExecutablePath).ToString
        End If
        Return mDir
    End Function
    ''' <summary>
    ''' Unlike the other getters, this one recomputes on every call. When the executable folder
    ''' contains "Visual" past its first character, that folder is used. Otherwise the per-user data
    ''' folder is used with its last segment cut off, which drops the version folder that
    ''' UserAppDataPath ends in.
    ''' </summary>
    Public Shared Function AppDataPath() As String
        If AppPath.IndexOf("Visual") > 0 Then
            mDataFolder = AppPath()
        Else
            mDataFolder = Application.UserAppDataPath
            ' LastIndexOf returns -1 when there is no backslash, and the I > 0 test then leaves
            ' the path whole.
            Dim I As Integer = mDataFolder.LastIndexOf("\")
            If I > 0 Then
                mDataFolder = mDataFolder.Substring(0, I)
            End If
        End If
        Return mDataFolder
    End Function
    ''' <summary>
    ''' Returns the resources subfolder beside the executable, cached in m_ResourcesDir.
    ''' </summary>
    Public Shared Function AppResources() As String
        If m_ResourcesDir = "" Then
            m_ResourcesDir = System.IO.Directory.GetParent(Application.ExecutablePath).ToString & "\resources"
        End If
        Return m_ResourcesDir
    End Function
    ''' <summary>
    ''' Picks a base folder, appends a fixed subfolder name and caches the result. An executable
    ''' folder ending in "\bin" loses two segments, so C:\src\App\bin becomes C:\src. A path that
    ''' contains "\bin" but ends differently, such as C:\src\App\bin\Debug, is kept whole. A path
    ''' without "\bin" falls back to the machine-wide common application data folder.
    ''' </summary>
    Public Shared Function SharedResources() As String
        If m_SharedResourcesDir = "" Then
            Dim I As Integer
            m_SharedResourcesDir = System.IO.Directory.GetParent(Application.ExecutablePath).ToString
            If InStr(m_SharedResourcesDir, "\bin") > 0 Then
                I = InStrRev(m_SharedResourcesDir, "\")
                If I > 0 Then
                    If Mid(m_SharedResourcesDir, I) = "\bin" Then
                        m_SharedResourcesDir = Mid(m_SharedResourcesDir, 1, I - 1)
                        ' The second cut removes the folder that contains bin.
                        I = InStrRev(m_SharedResourcesDir, "\")
                        m_SharedResourcesDir = Mid(m_SharedResourcesDir, 1, I - 1)
                    End If
                End If
            Else
                m_SharedResourcesDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            End If
            m_SharedResourcesDir = m_SharedResourcesDir & "\J Q Sample"
        End If
        Return m_SharedResourcesDir
    End Function
    ''' <summary>
    ''' Returns the common application data folder plus a fixed subfolder, without caching.
    ''' SpellCheck looks for its shortcut here.
    ''' </summary>
    Public Shared Function SharedResourcesProd() As String
        Dim Dir As String

        Dir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dir = Dir & "\quadaRa"
        Return Dir
    End Function

    ''' <summary>
    ''' Packs Folder into Filename, skipping any file whose path passes through one of the listed
    ''' folder names.
    ''' </summary>
    Public Shared Sub ConcatIgnoreFrontPage(ByVal Action As String, ByVal Folder As String, ByVal Filename As String)
        Dim FF() As String = {"_private", "_borders", "_vti_cnf", "_vti_pvt", "_themes"}
        Concat(Action, Folder, Filename, FF)
    End Sub
    ''' <summary>
    ''' Packs every file under Folder into Filename as header-plus-bytes records, which Expand reads
    ''' back. FileMode.Create replaces an existing output file. Any error is reported once through
    ''' Msg.FileErr and ends the packing.
    ''' </summary>
    Public Shared Sub Concat(ByVal Action As String, ByVal Folder As String, ByVal Filename As String, ByVal FileIgnore() As String)
        Dim fs As System.IO.FileStream
        Dim pbar As New ProgressBar(Action, 0, 20)
        Try
            fs = New System.IO.FileStream(Filename, System.IO.FileMode.Create)
            Dim w As New System.IO.BinaryWriter(fs)
            pbar.Show()
            ' Folder.Length + 1 covers the folder and its trailing backslash, so stored names are
            ' relative to Folder.
            ConcatFolder(Folder, w, Folder.Length + 1, FileIgnore, pbar)
            pbar.Close()
            pbar = Nothing
            w.Close()
            fs.Close()
        Catch e As Exception
            Msg.FileErr("Error", "Converting files to single file", e)
        End Try

    End Sub
    ''' <summary>
    ''' Writes one record per file in Folder, then recurses into each subfolder with the same
    ''' writer, so all records share one stream in depth-first order. Ignore is the number of
    ''' leading path characters to strip from stored names.
    ''' </summary>
    Private Shared Sub ConcatFolder(ByVal Folder As String, ByVal w As System.IO.BinaryWriter, _
                                ByVal Ignore As Integer, ByVal FileIgnore() As String, _
                                ByVal Progress As ProgressBar)
        Dim Filename As String
        Dim Files() As String
        Dim I As Integer
        Dim II As Integer
        Dim fs As System.IO.FileStream
        Dim bIgnore As Boolean
        Dim L As Long
        Dim pos As Long
        Dim B As Byte
        Dim r As System.IO.BinaryReader

        ' Files and subfolders are visited only when Dir returns a file or folder name for
        ' Folder\*.*, so a folder that holds only subfolders is still packed.
        Filename = Dir(Folder & "\*.*", FileAttribute.Directory)
        If Filename <> "" Then
            Files = System.IO.Directory.GetFiles(Folder)
            For I = Files.GetLowerBound(0) To Files.GetUpperBound(0)
                bIgnore = False
                For II = 0 To FileIgnore.GetUpperBound(0)
                    ' The name must sit between backslashes anywhere in the full path. So _themes
                    ' excludes files inside any folder of that name at any depth, but not a file
                    ' that is itself named _themes.
                    If InStr(Files(I), "\" & FileIgnore(II) & "\") > 0 Then
                        bIgnore = True
                    End If
                Next

                If Not bIgnore Then
                    fs = New System.IO.FileStream(Files(I), System.IO.FileMode.Open)
                    r = New System.IO.BinaryReader(fs)
                    L = r.BaseStream.Length
                    Filename = Files(I)
                    ' Example: Folder C:\h gives Ignore 5, and Mid of C:\h\a.txt from position 6
                    ' stores a.txt.
                    Filename = Mid(Filename, Ignore + 1)
                    ' BinaryWriter.Write(String) puts a length prefix before the text, which lets
                    ' Expand read the header back with ReadString. Str gives non-negative numbers
                    ' a leading space, so the length field reads like " 1234".
                    w.Write("***Header," & Str(L) & "," & Filename & ",***")
                    Progress.Reset(Files(I), I, 0, Files.GetUpperBound(0))
                    ' Exactly L content bytes follow the header, and Expand relies on this count
                    ' to find the next header.
                    For pos = 1 To L
                        B = r.ReadByte()
                        w.Write(B)
                    Next pos
                    r.Close()
                    fs.Close()
                End If
            Next (I)

            Files = System.IO.Directory.GetDirectories(Folder)
            For I = Files.GetLowerBound(0) To Files.GetUpperBound(0)
                ConcatFolder(Files(I), w, Ignore, FileIgnore, Progress)
            Next (I)
        End If
    End Sub
    ''' <summary>
    ''' Reads the records ConcatFolder wrote and recreates each file under Folder, creating
    ''' subfolders as needed. It stops at the first record whose first value is not cHeader or whose
    ''' path would land outside Folder.
    ''' </summary>
    Public Shared Sub Expand(ByVal Action As String, ByVal Filename As String, ByVal Folder As String)
        Dim L As Long
        Dim pos As Long
        Dim B As Byte
        Dim CsvLine As CSV
        Dim dt As dtFile
        Dim File As String
        Dim fs As System.IO.FileStream
        Dim fs2 As System.IO.FileStream
        Dim FileOut As String
        Dim r As System.IO.BinaryReader
        Dim w As System.IO.BinaryWriter
        Dim pr As ProgressBar

        Try
            pr = New ProgressBar(Action, 0, 300)
            dt = New dtFile("")
            CsvLine = New CSV("")
            fs = New System.IO.FileStream(Filename, System.IO.FileMode.Open)
            r = New System.IO.BinaryReader(fs)
            pr.Show()
            ' Each pass reads one length-prefixed header string and then exactly L content bytes,
            ' so the stream position lands on the next header.
            Do While fs.Position < fs.Length
                FileOut = r.ReadString
                CsvLine.NewLine(FileOut)
                ' CsvLine returns the values in header order: marker, byte count, then relative
                ' path.
                If CsvLine.GetString = cHeader Then
                    L = CsvLine.GetLong
                    File = CsvLine.GetString
                    pr.Reset(File, True)
                    File = Folder & "\" & File
                    ' The combined path is checked before any folder or file is created.
                    If Not IsInsideFolder(Folder, File) Then
                        MessageBox.Show("Incorrect header while expanding file", "Error")
                        Exit Do
                    End If
                    dt.Value = File
                    ' dt.FileDirectory supplies the folder part of the target path, and
                    ' CreateDirectory does nothing when that folder already exists.
                    System.IO.Directory.CreateDirectory(dt.FileDirectory)
                    ' FileMode.Create overwrites an existing file of the same name.
                    fs2 = New System.IO.FileStream(File, System.IO.FileMode.Create)
                    w = New System.IO.BinaryWriter(fs2)
                    For pos = 1 To L
                        B = r.ReadByte()
                        w.Write(B)
                    Next pos
                    w.Close()
                    fs2.Close()
                    File = File
                Else
                    MessageBox.Show("Incorrect header while expanding file", "Error")
                    Exit Do
                End If
            Loop
        Catch e As Exception
            ' Any failure, including a missing archive, is shown under the help-file message, and
            ' the method returns without reaching the closing steps below.
            MessageBox.Show("No help file available" & vbNewLine & e.Message)
            Exit Sub
        End Try
        pr.Close()
        r.Close()
        fs.Close()

    End Sub
    ''' <summary>
    ''' GetFullPath resolves ".." segments before the comparison. The base gets a trailing separator
    ''' so that C:\out2\x is not counted as inside C:\out. The comparison ignores case.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal Folder As String, ByVal Target As String) As Boolean
        Dim Base As String = System.IO.Path.GetFullPath(Folder & "\")
        Return System.IO.Path.GetFullPath(Target).StartsWith(Base, System.StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Deletes files directly in ProgramPath whose full path contains both "application" and
    ''' ".log". InStr is case-sensitive here and checks the whole path, folder names included.
    ''' Subfolders are not searched.
    ''' </summary>
    Public Shared Sub RemoveLogFiles(ByVal ProgramPath As String)
        Dim Files() As String
        Dim I As Integer
        Dim File As String
        Try
            Files = System.IO.Directory.GetFiles(ProgramPath)
            For I = Files.GetLowerBound(0) To Files.GetUpperBound(0)
                File = Files(I)
                If InStr(File, "application") > 0 And InStr(File, ".log") > 0 Then
                    System.IO.File.Delete(File)
                End If
            Next (I)
        Catch e As Exception
            MsgBox("Uninstall - Unexpected error while removing Log files" & vbNewLine & e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same pattern to ProgramPath\tips. Because the folder name itself contains "tip",
    ''' every path there containing ".rtf" matches.
    ''' </summary>
    Public Shared Sub RemoveToolTips(ByVal ProgramPath As String)
        Dim Files() As String
        Dim I As Integer
        Dim File As String
        Try
            Files = System.IO.Directory.GetFiles(ProgramPath & "\tips")
            For I = Files.GetLowerBound(0) To Files.GetUpperBound(0)
                File = Files(I)
                If InStr(File, "tip") > 0 And InStr(File, ".rtf") > 0 Then
                    System.IO.File.Delete(File)
                End If
            Next (I)
        Catch e As Exception
            MsgBox("Uninstall - Unexpected error" & vbNewLine & e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Empties ProgramPath\help by deleting its files first and then each subfolder recursively;
    ''' the help folder itself is kept. A missing help folder makes GetFiles raise, which ends up in
    ''' the message box.
    ''' </summary>
    Public Shared Sub RemoveHelp(ByVal ProgramPath As String)
        Dim Files() As String
        Dim Folders() As String
        Dim I As Integer
        Try
            Files = System.IO.Directory.GetFiles(ProgramPath & "\help")
            For I = Files.GetLowerBound(0) To Files.GetUpperBound(0)
                System.IO.File.Delete(Files(I))
            Next (I)
            Folders = System.IO.Directory.GetDirectories(ProgramPath & "\help")
            For I = Folders.GetLowerBound(0) To Folders.GetUpperBound(0)
                System.IO.Directory.Delete(Folders(I), True)
            Next (I)
        Catch e As Exception
            MsgBox("Uninstall - Unexpected error while removing Help files" & vbNewLine & e.Message)
        End Try
    End Sub

End Class

End Namespace
