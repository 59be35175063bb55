Option Strict On
Option Explicit On
''' <summary>
''' Loads image files into a Windows Forms ImageList, either all at once or on demand. GetImages
''' queues file names in a backlog, and LoadAll or IndexOf move them into the image list.
''' mFileNames records loaded names in the order their images were added, so a name's position
''' matches its image index. Files that fail to load leave the backlog without an entry.
''' </summary>
Public Class UserImageList
    Private mImageList As New System.Windows.Forms.ImageList
    Private mFileNames As New Collection
    ''' <summary>
    ''' Files found but not yet loaded, keyed by full path.
    ''' </summary>
    Private mBacklogNames As New Collection
    Public ReadOnly Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return mImageList
        End Get
    End Property
    Public Sub Clear()
        mImageList.Images.Clear()
        While mFileNames.Count > 0
            mFileNames.Remove(1)
        End While
        While mBacklogNames.Count > 0
            mBacklogNames.Remove(1)
        End While
    End Sub
    ''' <summary>
    ''' Appends the name and then its image, so positions stay in step; any failure to read the
    ''' file, or a name already loaded, returns False and adds nothing.
    ''' </summary>
    Private Function Add(ByVal FileName As String) As Boolean
        Try
            Dim Img As System.Drawing.Image = System.Drawing.Image.FromFile(FileName.Replace("\", "/"))
            mFileNames.Add(FileName, FileName)
            mImageList.Images.Add(Img)
            Add = True
        Catch
            Add = False
        End Try
    End Function
    ''' <summary>
    ''' Only queues names. A missing directory or an already queued name raises an exception,
    ''' which stops the loop and is ignored.
    ''' </summary>
    Public Sub GetImages(ByVal Directory As String, ByVal searchPattern As String)
        Try
            Dim FileName As String
            Dim a() As String = System.IO.Directory.GetFiles(Directory, searchPattern)
            Dim i As Integer
            LogFile.Write("UserImageList [" & CStr(a.GetUpperBound(0) + 1) & "]: " & Directory & searchPattern)
            For i = 0 To a.GetUpperBound(0)
                ' Named as callers spell them: the folder as given, a backslash and the file name.
                FileName = Directory & "\" & System.IO.Path.GetFileName(a(i))
                mBacklogNames.Add(FileName, FileName)
            Next i
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Loads every queued file behind a progress bar and wait cursor; each name leaves the
    ''' backlog whether or not it loaded.
    ''' </summary>
    Public Sub LoadAll()
        If mBacklogNames.Count = 0 Then Exit Sub
        Dim sFileName As String
        Dim wPrgBar As New ProgressBar("Reading symbols", 0, mBacklogNames.Count)
        wPrgBar.Show()
        Dim currentCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        While mBacklogNames.Count > 0
            sFileName = CStr(mBacklogNames.Item(1))
            wPrgBar.Reset(sFileName)
            Call Add(sFileName)
            mBacklogNames.Remove(1)
        End While
        wPrgBar.Dispose()
        Cursor.Current = currentCursor
    End Sub
    ''' <summary>
    ''' A queued name is loaded first, then the loaded names are searched, and the 1-based
    ''' collection position becomes the 0-based image index. -1 means the name was not found or
    ''' could not be loaded.
    ''' </summary>
    Public Function IndexOf(ByVal FileName As String) As Integer
        Dim iCnt As Integer
        iCnt = IndexOfBackLog(FileName)
        ' IndexOfBackLog returns -1 when the name is absent, so only positive positions count.
        If iCnt > 0 Then
            Call Add(FileName)
            mBacklogNames.Remove(iCnt)
        End If
        For iCnt = 1 To mFileNames.Count
            If CStr(mFileNames.Item(iCnt)) = FileName Then
                Return iCnt - 1
            End If
        Next iCnt
        LogFile.Write("UserImageList IndexOfFailure:" & FileName)
        Return -1
    End Function
    Private Function IndexOfBackLog(ByVal FileName As String) As Integer
        Dim iCnt As Integer
        For iCnt = 1 To mBacklogNames.Count
            If CStr(mBacklogNames.Item(iCnt)) = FileName Then
                Return iCnt
            End If
        Next iCnt
        Return -1
    End Function
    ''' <summary>
    ''' Counts queued files as well as loaded ones.
    ''' </summary>
    Public ReadOnly Property NoImages() As Integer
        Get
            Return mFileNames.Count + mBacklogNames.Count
        End Get
    End Property
    ''' <summary>
    ''' Ind is a 1-based position among the loaded names, one more than the image index IndexOf
    ''' returns.
    ''' </summary>
    Public Function FileNameOf(ByVal Ind As Integer) As String
        If (Ind > 0) And (Ind <= mFileNames.Count) Then
            Return CStr(mFileNames.Item(Ind))
        End If
        Return ""
    End Function
    Public Function [NameOf](ByVal Ind As Integer) As String
        Dim sFileName As String
        Dim i As Integer
        If (Ind > 0) And (Ind <= mFileNames.Count) Then
            sFileName = CStr(mFileNames.Item(Ind))
            ' Example: C:\img\a.png has its last backslash at 7, so the name starts at 8 and
            ' is a.png; with no backslash, InStrRev gives 0 and the whole string is returned.
            i = InStrRev(sFileName, "\", , CompareMethod.Text) + 1
            Return Mid$(sFileName, i)
        End If
        Return ""
    End Function
    Public Function DirectoryOf(ByVal Ind As Integer) As String
        Dim sFileName As String
        Dim i As Integer
        If (Ind > 0) And (Ind <= mFileNames.Count) Then
            sFileName = CStr(mFileNames.Item(Ind))
            ' The directory keeps its trailing backslash, as in C:\img\; a name without a
            ' backslash gives an empty string.
            i = InStrRev(sFileName, "\", , CompareMethod.Text)
            Return Mid$(sFileName, 1, i)
        End If
        Return ""
    End Function
End Class
