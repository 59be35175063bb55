Imports System.Windows.Forms
''' <summary>
''' Extends dtFile with a panel of headings and status rows showing the file's name, type, size,
''' attributes and dates.
''' </summary>
Public Class File_with_EditPanel
    Inherits dtFile
    Public Sub New(ByVal FileAddr As String, ByVal Desc As String)
        MyBase.New(FileAddr)
    End Sub

    Public Sub New(ByVal FileAddr As String, ByVal Desc As String, ByVal Ext1 As String, ByVal Ext2 As String)
        MyBase.New(FileAddr, Ext1, Ext2)
    End Sub
    Private epTitle, epTitle2, epTitle3, epTitle4 As epHeading
    ''' <summary>
    ''' Value holders that the status rows display; SetStatus fills them from the file before
    ''' the rows are built.
    ''' </summary>
    Private mName As New dtStatusText(""), mFullName As New dtStatusText(""), mReadonly As New dtStatusText(""), mArchive As New dtStatusText(""), mSystem As New dtStatusText("")
    Private mVolume As New dtStatusText(""), mHidden As New dtStatusText(""), mExtension As New dtStatusText(""), mExtensionDesc As New dtStatusText(""), mFileSize As New dtStatusText("")
    Private mCreationTime As New dtStatusText(""), mLastAccessTime As New dtStatusText(""), mLastWriteTime As New dtStatusText("")
    Private WithEvents epCreationTime, epHidden, epExtensionDesc As epStatus
    Private WithEvents epExtension, epFileSize, epVolume As epStatus
    Private WithEvents epLastWriteTime, epFullName, epName As epStatus
    Private WithEvents epSystem, epReadOnly, epArchive, epLastAccessTime As epStatus
    ''' <summary>
    ''' Copies the file's current properties into the holders. It runs on each
    ''' CreatePropertiesMenu call, so the panel shows the file as it is at that moment.
    ''' </summary>
    Private Sub SetStatus()
        mName.Value = Name
        mFullName.Value = FullName
        ' StateValue turns each attribute flag into the text shown in its row.
        mReadonly.Value = StateValue(ReadOnlySet)
        mSystem.Value = StateValue(isSystem)
        mVolume.Value = StateValue(isVolume)
        mArchive.Value = StateValue(Archive)
        mHidden.Value = StateValue(Hidden)
        mExtension.Value = Extension
        mExtensionDesc.Value = FileType
        mFileSize.Value = SizeOrContents
        ' The date and time text is followed by the full weekday name that "dddd" gives, such
        ' as Monday.
        mCreationTime.Value = CStr(CreationTime) & " " & Format(CreationTime, "dddd")
        mLastAccessTime.Value = CStr(LastAccessTime) & " " & Format(LastAccessTime, "dddd")
        mLastWriteTime.Value = CStr(LastWriteTime) & " " & Format(LastWriteTime, "dddd")
    End Sub

    ''' <summary>
    ''' Builds fresh headings and rows on each call and adds them without removing old ones, so
    ''' callers rebuilding the panel should run ClearPropertiesMenu first.
    ''' </summary>
    Public Sub CreatePropertiesMenu(ByVal Panel As Panel)
        SetStatus()

        ' Main Title
        If isDirectory = TriState.True Then
            ' Only a True TriState counts as a directory; any other value, including an
            ' undetermined one, is shown as a file.
            epTitle = New epHeading("Directory - '" & mName.Value & "'", 1, "")
        Else
            epTitle = New epHeading("File - '" & mName.Value & "'", 1, "")
        End If

        ' Information Titles and Section 1
        epTitle2 = New epHeading("Properties", 2, "")
        epTitle3 = New epHeading("Attributes", 2, "")
        epTitle4 = New epHeading("Dates", 2, "")
        ' section 1
        epName = New epStatus("Name", mName, "The name of the file or folder")
        epFullName = New epStatus("Full Name", mFullName, "")
        epExtension = New epStatus("Extension", mExtension, "")
        epExtensionDesc = New epStatus("File Type", mExtensionDesc, "")
        ' The same holder, filled from SizeOrContents, is labelled Contains for a directory
        ' and File Size otherwise.
        If isDirectory = TriState.True Then
            epFileSize = New epStatus("Contains", mFileSize, "")
        Else
            epFileSize = New epStatus("File Size", mFileSize, "")
        End If
        ' section 2
        epReadOnly = New epStatus("Is Read Only", mReadonly, "")
        epArchive = New epStatus("Archive set", mArchive, "")
        epHidden = New epStatus("Hidden", mHidden, "")
        epSystem = New epStatus("Is a System file", mSystem, "")
        epVolume = New epStatus("Is Volume Label", mVolume, "")
        ' section 3
        epCreationTime = New epStatus("Creation time", mCreationTime, "")
        epLastAccessTime = New epStatus("Last Access time", mLastAccessTime, "")
        epLastWriteTime = New epStatus("Last Write time", mLastWriteTime, "")
        ' The panel must already sit on a form, because layout is suspended on that form so
        ' that all the additions cause a single layout pass.
        Panel.FindForm().SuspendLayout()

        ' Controls are added in reverse reading order: the last section comes first, and each
        ' heading is added after its rows. Changing this order changes where the rows appear.
        Panel.Controls.AddRange(New System.Windows.Forms.Control() {epLastWriteTime, _
                                                                    epLastAccessTime, _
                                                                    epCreationTime, _
                                                                    epTitle4})
        Panel.Controls.AddRange(New System.Windows.Forms.Control() {epVolume, _
                                                                    epSystem, _
                                                                    epHidden, _
                                                                    epArchive, _
                                                                    epReadOnly, _
                                                                    epFileSize, _
                                                                    epTitle3})
        Panel.Controls.AddRange(New System.Windows.Forms.Control() {epExtensionDesc, _
                                                                    epExtension, _
                                                                    epFullName, _
                                                                    epName, _
                                                                    epTitle2, epTitle})
        Panel.FindForm().ResumeLayout(True)
    End Sub

    Public Sub ClearPropertiesMenu(ByVal panel As Panel)
        If panel.Controls.Count = 0 Then Exit Sub
        ' Clear removes the rows but does not dispose them, so they are disposed here once
        ' removed.
        Dim removed(panel.Controls.Count - 1) As Control
        panel.Controls.CopyTo(removed, 0)
        panel.Controls.Clear()
        For Each c As Control In removed
            c.Dispose()
        Next
    End Sub
End Class
