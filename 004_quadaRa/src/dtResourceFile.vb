Imports System.Windows.Forms
Imports quadaRa.Functions.File
Imports quadaRa.Functions.Msg

''' <summary>
''' A resource file named relative to one of two resource folders. Constructing it, or setting
''' Value, makes sure a copy of the file exists in that folder before any list is read from it.
''' </summary>
Public Class dtResourceFile
    Inherits dtType
    '
    Private m_FileName As String
    '
    Public Sub New(ByVal FileName As String, ByVal Edit As Boolean, Optional ByVal Common As Boolean = False)
        MyBase.New()
        m_FileName = FileName
        mCommon = Common
        mEdit = Edit
        ' This runs after both flags are set because FullName depends on mCommon to choose the
        ' folder that is checked and filled.
        GetDefaultCopy()
    End Sub
    '
    Public Property Value() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
            ' Changing the name repeats the search and copy for the new file.
            GetDefaultCopy()
        End Set
    End Property
    '
    Public Overridable ReadOnly Property DefaultValue() As String
        Get
            Return ""
        End Get
    End Property
    '
    Private Sub GetDefaultCopy()
        If m_FileName = "" Then Exit Sub 'no file selected
        If Exists Then Exit Sub 'File exists - all is well

        ' Try to get copy from the previous company folder (May have already been updated from quadaRa)
        Dim target As String = FullName
        Dim prev As String = target.Replace("\Larkspur Data\", "\Harbour Systems\")
        If CopyPreviousFile(prev, target) Then Exit Sub

        ' look in the quadaRa Folder 
        prev = target.Replace("\Larkspur Data\", "\quadaRa\")
        If CopyPreviousFile(prev, target) Then Exit Sub

        ' And as a back-stop look in the current APP folder
        prev = AppPath() & "\" & m_FileName
        If CopyPreviousFile(prev, target) Then Exit Sub

        ' Something has gone wrong 
        ProgErr("Installation Error", "Unable to create Resource File:" & target, MsgBoxStyle.OKOnly)

    End Sub
    '
    Private Function CopyPreviousFile(ByVal PreviousFile As String, ByVal NewFile As String) As Boolean
        ' Attemps to copy from the previous to the current
        CopyPreviousFile = False
        If System.IO.File.Exists(PreviousFile) Then   'import old file
            Try
                FileCopy(PreviousFile, NewFile)
                ProgMsg("Resource File has been copied" & vbCrLf & "From: " & PreviousFile & vbCrLf & "  To: " & NewFile, MsgBoxStyle.OKOnly)
                CopyPreviousFile = True
            Catch ex As System.Exception
                FileErr("Execution Error", "Unable to copy Resource File:" & PreviousFile, ex)
            End Try
        End If
    End Function
    Public ReadOnly Property FullName() As String
        '
        Get
            If mCommon Then
                ' mCommon, fixed at construction, chooses the shared resource folder over the
                ' application's own.
                Return SharedResources() & "\" & m_FileName
            Else
                Return AppResources() & "\" & m_FileName
            End If
        End Get
        '
    End Property
    ''' <summary>
    ''' Reads the whole file on every access, drops line feeds and splits on carriage returns, so
    ''' each CRLF line becomes one entry. A file ending in a line break gives a final empty entry.
    ''' </summary>
    Public Overridable ReadOnly Property GetStringsArray() As String()
        Get
            Dim fle As New dtFile(FullName)
            Dim txt As String = fle.Text
            txt = Replace(txt, vbLf, "")
            Return Split(txt, vbCr)
        End Get
    End Property
    Public Overrides Function DataTypeDesc() As String
        Return "Resource File"
    End Function
    '
    Public Overrides ReadOnly Property ToString() As String
        Get
            Return m_FileName
        End Get
    End Property
    '
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            m_FileName = Value
        End Set
    End Property
    '
    Public ReadOnly Property Exists() As Boolean
        Get
            Return System.IO.File.Exists(FullName)
        End Get
    End Property
    Private mCommon As Boolean
    Public ReadOnly Property CanEdit() As Boolean
        '
        Get
            Return mEdit
        End Get
        '
    End Property
    Private mEdit As Boolean = False
    '
    Public Overridable Sub SetCombo(ByVal Combo As ComboBox)
        Dim str As String
        '
        Combo.BeginUpdate()
        Combo.Sorted = False 'Clear the combo and don't sort until all items added
        For Each str In GetStringsArray
            If str = "[sort]" Then
                Combo.Sorted = True 'This list is sorted
            End If
            If Mid(str, 1, 1) <> "[" Then Combo.Items.Add(str)
        Next
        Combo.EndUpdate()
    End Sub '
    ''' <summary>
    ''' Closes the drop-down and opens the file in Notepad. Because Shell is told to wait, it blocks
    ''' until the editor closes. The box is then emptied and reloaded so edits show at once, even if
    ''' launching the editor failed.
    ''' </summary>
    Public Overridable Sub Edit(ByVal Combo As ComboBox)
        ProgServices.MouseHourGlass()
        Combo.DroppedDown = False
        Try
            Shell(ControlChars.Quote & "notepad.exe" & ControlChars.Quote & " " & ControlChars.Quote & FullName & ControlChars.Quote, AppWinStyle.NormalFocus, True)
        Catch ex As System.Exception
            FileErr("Edit Resource File", "Error editing resource file", ex)
        End Try
        Combo.Items.Clear()
        SetCombo(Combo)
        ProgServices.MouseNormal()
    End Sub
    '
End Class
