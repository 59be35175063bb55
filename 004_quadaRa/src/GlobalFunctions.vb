Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Typed wrapper around one path string that can be a file, a directory or a volume label. Most
''' properties ask the file system each time they are read, so results always follow the path as it
''' is now.
''' </summary>
Public Class dtFile
    Inherits dtType
    Implements iXMLItem
    Private m_FileAddress As String
    ''' <summary>
    ''' Filter extensions; "*" matches any file unless the three-argument constructor supplies
    ''' others.
    ''' </summary>
    Private m_Ext1 As String = "*"
    Private m_Ext2 As String = "*"
    ''' <summary>
    ''' Each instance loads its own copy of the extension table; FileType reads its lines, expected
    ''' in the form "[.ext]description".
    ''' </summary>
    Private mFileTypes As New dtResourceFile("FileExtensionTypes.txt", False, True)

    ''' <summary>
    ''' Internal datatype - containing additional properties, methods and Ext1/Ext2 functionality, similar to FileInfo class
    ''' </summary>
    ''' <param name="FileAddr">The full physical address to the file, directory or volume label</param>
    ''' <remarks>See the Filter properties for additional usage</remarks>
    Public Sub New(ByVal FileAddr As String)
        m_FileAddress = FileAddr
    End Sub
    ''' <summary>
    ''' Creates a file or directory object, with file type extension filters for the open/save dialog boxes.
    ''' </summary>
    ''' <param name="FileAddr">The physical address of the file, directory or Volume descriptor</param>
    ''' <param name="Extension1">File extension type for the primary class of files used for this piece of data.  You should use "*" as the easiest configuration for any file</param>
    ''' <param name="Extension2">An optional second level of extension filter.  ie [jpg,gif]</param>
    Public Sub New(ByVal FileAddr As String, ByVal Extension1 As String, ByVal Extension2 As String)
        m_FileAddress = FileAddr
        m_Ext1 = Extension1
        m_Ext2 = Extension2
    End Sub
    ''' <summary>
    ''' Physical address of current file/Set to change file address
    ''' </summary>
    Public Property Value() As String
        Get
            Return m_FileAddress
        End Get
        Set(ByVal Value As String)
            m_FileAddress = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the full path and file name
    ''' </summary>
    Public Property FullName() As String
        Get
            Return m_FileAddress
        End Get
        Set(ByVal Value As String)
            m_FileAddress = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets the size in bytes of the current file
    ''' </summary>
    Public ReadOnly Property FileSize() As Long
        Get
            ' FileInfo.Length throws for a missing file or a directory path, and the constructor
            ' throws for an empty path; all these cases report 0 rather than an error.
            Try
                Dim f As New System.IO.FileInfo(m_FileAddress)
                Return f.Length
            Catch
                Return 0
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Gives directory contents as counts, e.g. "3 Files and 2 Directories", or a file's size, e.g.
    ''' "1024 Bytes"; a missing path falls to the file branch and shows "0 Bytes".
    ''' </summary>
    Public ReadOnly Property SizeOrContents() As String
        Get
            If isDirectory = TriState.True Then
                Return DirContents()
            Else
                Return Trim(CStr(FileSize)) & " Bytes"
            End If
        End Get
    End Property
    Public ReadOnly Property Directory() As String
        Get
            Try
                ' The parent folder comes from FileInfo, which parses the path text; FileDirectory
                ' below instead cuts at the last backslash and returns "" for directories.
                Dim d As New System.IO.FileInfo(m_FileAddress)
                Return d.DirectoryName
            Catch
                Return ""
            End Try
        End Get
    End Property
    Public Function Delete() As Boolean
        ' Only an existing entry is attempted; on success the address is cleared, so later reads
        ' see an empty path (Exists then returns False).
        If Exists Then
            Try
                ' System.IO.File.Delete only removes files; a directory path lands in the Catch, is
                ' logged and returns False.
                System.IO.File.Delete(FullName)
                m_FileAddress = ""
                Return True
            Catch ex As Exception
                LogFile.Write("Unable to delete file: " & FullName)
                LogFile.Write("Error msg: " & ex.Message)
                Return False
            End Try
        Else
            Return False
        End If
    End Function
    Private Function DirContents() As String
        Dim s() As String
        Dim result As String
        Dim c As Integer

        s = System.IO.Directory.GetFiles(FullName)
        ' An empty array has upper bound -1, so the count is 0; otherwise upper bound + 1, e.g.
        ' three files give bound 2 and count 3.
        If s.GetUpperBound(0) < 0 Then c = 0 Else c = s.GetUpperBound(0) + 1
        result = CStr(c) & " Files and "
        s = System.IO.Directory.GetDirectories(FullName)
        If s.GetUpperBound(0) < 0 Then c = 0 Else c = s.GetUpperBound(0) + 1
        Return result & CStr(c) & " Directories"

    End Function
    ''' <summary>
    ''' Gets the short name (lastname) for the file
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            'Return part of filename after the last slash
            Dim sl As Integer

            ' The slash position is found in the converted address but then used to cut the
            ' unconverted one, so the conversion must keep each character at the same index. If it
            ' gives "C:/docs/a.txt", sl is 8 and the name is "a.txt"; with no slash the name is
            ' "".
            sl = InStrRev(Functions.URL.ConvertBackSlash(m_FileAddress), "/")
            If sl = 0 Then
                Name = ""
            Else
                Name = Mid(m_FileAddress, sl + 1)
            End If
        End Get
    End Property
    Public ReadOnly Property NameWithoutExt() As String
        Get
            Dim result As String = Name
            Dim ext As String = Extension
            ' Cuts the extension's length off the end of the name: "a.txt" (5) minus ".txt" (4)
            ' leaves "a". With no extension nothing is cut.
            Return Mid(result, 1, Len(result) - Len(ext))
        End Get
    End Property
    Public ReadOnly Property Extension() As String
        Get
            Try
                Dim d As New System.IO.FileInfo(m_FileAddress)
                ' FileInfo.Extension keeps the leading dot, e.g. ".txt"; FileType relies on this
                ' when it builds its lookup key.
                Return d.Extension
            Catch
                Return ""
            End Try
        End Get
    End Property
    Public ReadOnly Property CreationTime() As Date
        Get
            ' The three date properties return InvalidDate only when FileInfo cannot be built from
            ' the path, such as an empty or malformed address.
            Try
                Dim d As New System.IO.FileInfo(m_FileAddress)
                Return d.CreationTime
            Catch
                Return InvalidDate
            End Try
        End Get
    End Property
    Public ReadOnly Property LastAccessTime() As Date
        Get
            Try
                Dim d As New System.IO.FileInfo(m_FileAddress)
                Return d.LastAccessTime
            Catch
                Return InvalidDate
            End Try
        End Get
    End Property
    Public ReadOnly Property LastWriteTime() As Date
        Get
            Try
                Dim d As New System.IO.FileInfo(m_FileAddress)
                Return d.LastWriteTime
            Catch
                Return InvalidDate
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Sentinel date returned by the date properties when the path cannot be read.
    ''' </summary>
    Private Const InvalidDate As Date = #1/1/1000 12:00:00 PM#
    Public Overrides Function DataTypeDesc() As String
        Return "File"
    End Function
    Public Overrides ReadOnly Property ToString() As String
        Get
            ToString = m_FileAddress
        End Get
    End Property
    ''' <summary>
    ''' Parsing is just assignment; any text is taken as the new path with no check.
    ''' </summary>
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            Me.m_FileAddress = Value
        End Set
    End Property
    Public ReadOnly Property Exists() As Boolean
        Get
            ' An empty address is rejected before Dir is called.
            If m_FileAddress = "" Then Return False
            Try
                Dim fil As String
                ' Dir with the Directory attribute matches folders as well as files, so both count
                ' as existing; a wildcard pattern counts as existing if any entry matches it.
                fil = Dir(m_FileAddress, FileAttribute.Directory)
                If fil = "" Then
                    Return False
                Else
                    Return True
                End If
            Catch
                Return False
            End Try
        End Get
    End Property
    Public ReadOnly Property Filter() As String
        Get
            Return Functions.File.Filter("File", m_Ext1, m_Ext2)
        End Get
    End Property

    ''' <summary>
    ''' Tests access by really opening the file in binary mode under a free file number and closing
    ''' it at once; any failure to open, such as a missing or locked file, gives False.
    ''' </summary>
    Public ReadOnly Property CanOpen() As Boolean
        Get
            'Try opening the file...
            Dim num As Integer
            num = FreeFile()
            Try
                FileOpen(num, m_FileAddress, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                FileClose(num)
                Return True
            Catch ex As Exception
                FileClose(num)
                Return False
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Returns "Yes", "No" or "Unknown" for the specified TriState enumerated type
    ''' </summary>
    Public Shared Function StateValue(ByVal State As TriState) As String
        ' Maps the attribute properties' results to display text: UseDefault is their "could not
        ' read attributes" value and shows as "Unknown".
        Select Case State
            Case TriState.True
                Return "Yes"
            Case TriState.False
                Return "No"
            Case TriState.UseDefault
                Return "Unknown"
        End Select
    End Function

    Public Property ReadOnlySet() As TriState
        Get
            'does the file have the ReadOnly flag set
            Try
                ' GetAttr throws for a missing or unreadable path; the Catch turns that into
                ' UseDefault, so callers get three states rather than an error.
                If (GetAttr(m_FileAddress) And FileAttribute.ReadOnly) = FileAttribute.ReadOnly Then
                    Return TriState.True
                Else
                    Return TriState.False
                End If
            Catch
                Return TriState.UseDefault
            End Try
        End Get
        Set(ByVal Value As TriState)
            ' A True value goes through AddAttributes, which keeps the attributes already set.
            If Value = TriState.True Then
                AddAttributes(m_FileAddress, FileAttribute.ReadOnly)
            Else
                MsgBox("not implemented")
            End If
        End Set
    End Property
    Public Property Hidden() As TriState
        Get
            'does the file have the Hidden flag set
            Try
                If (GetAttr(m_FileAddress) And FileAttribute.Hidden) = FileAttribute.Hidden Then
                    Return TriState.True
                Else
                    Return TriState.False
                End If
            Catch
                Return TriState.UseDefault
            End Try
        End Get
        Set(ByVal Value As TriState)
            If Value = TriState.True Then
                AddAttributes(m_FileAddress, FileAttribute.Hidden)
            Else
                MsgBox("not implemented")
            End If
        End Set
    End Property
    Public Property Archive() As TriState
        Get
            'does the file have the Archive flag set
            Try
                If (GetAttr(m_FileAddress) And FileAttribute.Archive) = FileAttribute.Archive Then
                    Return TriState.True
                Else
                    Return TriState.False
                End If
            Catch
                Return TriState.UseDefault
            End Try
        End Get
        Set(ByVal Value As TriState)
            If Value = TriState.True Then
                AddAttributes(m_FileAddress, FileAttribute.Archive)
            Else
                MsgBox("not implemented")
            End If
        End Set
    End Property
    Public ReadOnly Property isSystem() As TriState
        Get
            'does the file have the system flag set
            Try
                If (GetAttr(m_FileAddress) And FileAttribute.System) = FileAttribute.System Then
                    Return TriState.True
                Else
                    Return TriState.False
                End If
            Catch
                Return TriState.UseDefault
            End Try
        End Get
    End Property
    Public ReadOnly Property isDirectory() As TriState
        Get
            'does the file have the directory flag set
            Try
                ' Unlike the other checks, this one uses the masked value as a Boolean: any
                ' non-zero result from the Directory bit counts as True.
                If GetAttr(m_FileAddress) And FileAttribute.Directory Then
                    Return TriState.True
                Else
                    Return TriState.False
                End If
            Catch
                Return TriState.UseDefault
            End Try
        End Get
    End Property
    Public ReadOnly Property FileDirectory() As String
        Get
            ' Directories give "" here; for a file, "C:\docs\a.txt" gives "C:\docs", and a path
            ' with no backslash also gives "".
            If isDirectory = TriState.True Then Return ""

            Dim nextSlash As Integer = InStrRev(m_FileAddress, "\")
            If nextSlash > 0 Then
                Return Mid(m_FileAddress, 1, nextSlash - 1)
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property isVolume() As TriState
        Get
            'does the file have the volume flag set
            Try
                If (GetAttr(m_FileAddress) And FileAttribute.Volume) = FileAttribute.Volume Then
                    Return TriState.True
                Else
                    Return TriState.False
                End If
            Catch
                Return TriState.UseDefault
            End Try
        End Get
    End Property
    ''' <summary>
    ''' returns the contents of the text file, with all invalid characters replaced by "."
    ''' </summary>
    ''' <returns>contents of the text file</returns>
    Public ReadOnly Property Text() As String
        Get
            Dim n As Integer
            Dim i As Integer
            Dim L As String
            n = FreeFile()
            Try
                FileOpen(n, m_FileAddress, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                ' Reads the whole file, LOF bytes long, as one string before it is cleaned.
                L = InputString(n, LOF(n))
                FileClose(n)
                'Check the file is OK - ensure all non-printable characters replace by dot
                i = 0
                ' Replaces control characters 0 to 31 with "."; after each increment, 9 is moved
                ' on to 10 and then 10 to 11, and 13 to 14. So tab (9), line feed (10) and
                ' carriage return (13) are kept and line breaks survive.
                Do While i < 32
                    L = Replace(L, Chr(i), ".")
                    i += 1
                    If i = 9 Then i = 10 'ignore tabs
                    If i = 10 Then i = 11 'ignore line feeds
                    If i = 13 Then i = 14 'ignore carriage returns
                Loop
                Return L
            Catch ex As Exception
                ' On failure the error text is returned in place of the contents, so callers
                ' cannot tell it from real file text by type.
                Text = "Unable to open file" & vbCrLf & "File :" & m_FileAddress & vbCrLf & ex.Message
                FileClose(n)
            End Try
        End Get

    End Property
    ''' <summary>
    ''' Sets new attribute bits while keeping the current ones (read-modify-write).
    ''' </summary>
    Private Sub AddAttributes(ByVal File As String, ByVal NewAttrib As FileAttribute)
        Dim curAttrib As FileAttribute
        'Retrieves the current attributes for a file and sets more ones while preserving existing attributes
        curAttrib = GetAttr(File)
        ' The Directory bit is removed before writing back; the subtraction is safe because it
        ' runs only when that bit is set. E.g. Directory+Hidden (16+2=18) adding ReadOnly (1):
        ' 18-16=2, then 2 Or 1 = 3.
        If curAttrib And FileAttribute.Directory Then curAttrib -= FileAttribute.Directory
        curAttrib = curAttrib Or NewAttrib
        SetAttr(File, curAttrib Or NewAttrib)
    End Sub
    ''' <summary>
    ''' Returns a string describing the type of file that this is, based on the registered file association for the system
    ''' This is read from the FileExtensionTypes file.
    ''' </summary>
    ''' <returns>File Type</returns>
    Public ReadOnly Property FileType() As String
        Get
            Dim ext As String
            If isDirectory = TriState.True Then
                ext = "Directory"
            Else
                Dim strings() As String
                Dim i As Integer
                'Get the file type for this file
                strings = mFileTypes.GetStringsArray
                ' The key is the bracketed lower-case extension, e.g. "[.txt]"; StartsWith
                ' compares by case, so table lines must be lower-case to match.
                ext = LCase("[" & Extension & "]")
                For i = 0 To strings.GetUpperBound(0) - 1
                    If strings(i).StartsWith(ext) Then
                        ' Returns the text after the key, e.g. "[.txt]Text Document" gives "Text
                        ' Document".
                        Return Mid(strings(i), Len(ext) + 1)
                    End If
                Next
            End If
            ' With no match the bracketed key itself is returned, e.g. "[.xyz]"; directories
            ' return "Directory".
            Return ext
        End Get
    End Property
    ''' <summary>
    ''' Fills the panel with a heading and rows for name, attributes, size and dates, each row
    ''' wrapping a dtStatusText value. The panel must be on a form, because FindForm's result is
    ''' used directly to suspend layout.
    ''' </summary>
    Public Sub CreateStatusMenu(ByVal Panel As Panel)
        Dim epName As dtStatusText = New dtStatusText("")
        Dim epFullName As dtStatusText = New dtStatusText("")
        Dim epReadOnly As dtStatusText = New dtStatusText("")
        Dim epArchive As dtStatusText = New dtStatusText("")
        Dim epSystem As dtStatusText = New dtStatusText("")
        Dim epIsVolume As dtStatusText = New dtStatusText("")
        Dim epHidden As dtStatusText = New dtStatusText("")
        Dim epExtension As dtStatusText = New dtStatusText("")
        Dim epFileType As dtStatusText = New dtStatusText("")
        Dim epFileSize As dtStatusText = New dtStatusText("")
        Dim epCreationTime As dtStatusText = New dtStatusText("")
        Dim epAccessTime As dtStatusText = New dtStatusText("")
        Dim epModifyTime As dtStatusText = New dtStatusText("")

        epName.Value = Me.Name
        epFullName.Value = Me.FullName
        epReadOnly.Value = StateValue(Me.ReadOnlySet)
        epSystem.Value = StateValue(Me.isSystem)
        epIsVolume.Value = StateValue(Me.isVolume)
        epArchive.Value = StateValue(Me.Archive)
        epHidden.Value = StateValue(Me.Hidden)
        epExtension.Value = Me.Extension
        epFileType.Value = Me.FileType
        epFileSize.Value = Me.SizeOrContents
        ' Each date is followed by its weekday name from the "dddd" format, e.g. "... Monday".
        epCreationTime.Value = Me.CreationTime & " " & Format(Me.CreationTime, "dddd")
        epAccessTime.Value = Me.LastAccessTime & " " & Format(Me.LastAccessTime, "dddd")
        epModifyTime.Value = Me.LastWriteTime & " " & Format(Me.LastWriteTime, "dddd")

        Dim eph As epHeading
        If Me.isDirectory = TriState.True Then
            eph = New epHeading("Directory - '" & epName.Value & "'", 1, "")
        Else
            eph = New epHeading("File - '" & epName.Value & "'", 1, "")
        End If

        Dim epProperty As epHeading = New epHeading("Properties", 2, "")
        Dim epAttributes As epHeading = New epHeading("Attributes", 2, "")
        Dim epDates As epHeading = New epHeading("Dates", 2, "")

        Dim epname1 As epStatus = New epStatus("Name", epName, "The name of the file or folder")
        Dim epfullname1 As epStatus = New epStatus("Full Name", epFullName, "")
        Dim epextension1 As epStatus = New epStatus("Extension", epExtension, "")
        Dim epfiletype1 As epStatus = New epStatus("File Type", epFileType, "")
        Dim epfilesize1 As epStatus
        ' For a directory the size row is relabelled "Contains", since SizeOrContents then holds
        ' file and folder counts.
        If isDirectory = TriState.True Then
            epfilesize1 = New epStatus("Contains", epFileSize, "")
        Else
            epfilesize1 = New epStatus("File Size", epFileSize, "Size of file in Bytes")
        End If
        Dim epreadonly1 As epStatus = New epStatus("Is Read Only", epReadOnly, "")
        Dim eparchive1 As epStatus = New epStatus("Archive set", epArchive, "")
        Dim ephidden1 As epStatus = New epStatus("Hidden", epHidden, "")
        Dim epsystem1 As epStatus = New epStatus("Is a System file", epSystem, "")
        Dim episvolume1 As epStatus = New epStatus("Is Volume Label", epIsVolume, "")
        Dim epcreationTime1 As epStatus = New epStatus("Creation time", epCreationTime, "")
        Dim epaccessTime1 As epStatus = New epStatus("Last Access time", epAccessTime, "")
        Dim epmodifyTime1 As epStatus = New epStatus("Last Write time", epModifyTime, "")
        ' Layout is suspended so the many additions cause one layout pass when ResumeLayout runs.
        Panel.FindForm.SuspendLayout()
        ' Each array lists its group's rows last-to-first with the group heading at the end, and
        ' the groups go from Dates back to the main heading; a new row should follow the same
        ' reversed pattern.
        Panel.Controls.AddRange(New Control() {epmodifyTime1, epaccessTime1, epcreationTime1, epDates})
        Panel.Controls.AddRange(New Control() {episvolume1, epsystem1, ephidden1, eparchive1, epreadonly1, epfilesize1, epAttributes})
        Panel.Controls.AddRange(New Control() {epfiletype1, epextension1, epfullname1, epname1, epProperty})
        Panel.Controls.Add(eph)
        Panel.FindForm.ResumeLayout(True)
    End Sub

    Public Sub ValidatePropertiesMenu(ByVal Panel As Panel)
        ' Tolerates a missing panel; ClearStatusMenu below does the same clearing but needs a
        ' non-null panel.
        If Panel IsNot Nothing Then Panel.Controls.Clear()
    End Sub
    Public Sub ClearStatusMenu(ByVal panel As Panel)
        If panel.Controls.Count = 0 Then Exit Sub
        panel.Controls.Clear()
    End Sub
    ''' <summary>
    ''' Element name used both to check incoming XML and to name written elements; a mismatched tag
    ''' on read is reported, not accepted.
    ''' </summary>
    Private ElementName As String = "File"
    Public Property XMLElementName() As String Implements iXMLItem.XMLElementName
        Get
            Return ElementName
        End Get
        Set(ByVal Value As String)
            ElementName = Value
        End Set
    End Property

    Public Sub ReadXML(ByVal XMLNode As System.Xml.XmlNode) Implements iXMLItem.ReadXML
        ' Only a node whose name matches is read; its item text goes through ValueFromString. On a
        ' mismatch the tag error is reported and the path is unchanged.
        If XMLNode.Name = ElementName Then
            Dim fName As String = XMLFunctions.GetItem(XMLNode)
            ValueFromString = fName
        Else
            XMLFunctions.XMLTagError(XMLNode.Name, ElementName)
        End If
    End Sub
    Public Sub WriteXML(ByVal doc As System.Xml.XmlDocument, ByVal owner As System.Xml.XmlElement) Implements iXMLItem.WriteXML
        ' An element named ElementName holding the path is appended to owner, as ReadXML reads it.
        XMLFunctions.AddOptionalItem(ElementName, ToString, doc, owner)
    End Sub

End Class
''' <summary>
''' Font value with a text form of family name, point size and optional " bold"/" italic", read back
''' by ValueFromString.
''' </summary>
Public Class dtFont
    Inherits dtType

    ''' <summary>
    ''' Default font when none is set or parsed; GetFont and Value both share this field.
    ''' </summary>
    Private mFont As Font = New Font("Arial", 10)
    Public Property GetFont() As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
        End Set
    End Property
    Public Property Value() As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
        End Set
    End Property
    Public Overrides Function DataTypeDesc() As String
        Return "Font"
    End Function
    Public Overrides ReadOnly Property ToString() As String
        Get
            Dim s As String = mFont.FontFamily.Name
            ' Str puts a leading space before a positive number, which is the separator
            ' ValueFromString splits on: Arial at 10pt bold gives "Arial 10pt bold".
            s &= Str(mFont.SizeInPoints) & "pt"
            If mFont.Bold Then s &= " bold"
            If mFont.Italic Then s &= " italic"
            Return s
        End Get

    End Property
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            ' Bold and italic are found anywhere in the text before it is trimmed or cut.
            Dim bIsBold As Boolean = InStr(Value, "bold") > 0
            Dim bIsItalic As Boolean = InStr(Value, "italic") > 0
            Dim fontName As String
            Dim pos As Integer
            Dim size As Single = 10

            Value = Trim(Value)
            pos = InStrRev(Value, " ", Math.Max(InStrRev(Value, "pt"), 1))
            ' With no space or no "pt" the setter leaves the current font unchanged.
            If pos = 0 Then Exit Property
            ' The family name is everything before the space ahead of the last "pt"; for
            ' "Times New Roman 10pt bold" it is "Times New Roman", the rest "10pt bold" is cut at
            ' "pt", and "10" becomes the size.
            fontName = Mid(Value, 1, pos - 1)
            Value = Mid(Value, pos + 1)
            pos = InStr(Value, "pt")
            If pos = 0 Then Exit Property
            Value = Mid(Value, 1, pos - 1)

            ' Size stays 10 if the text before "pt" is not numeric.
            If IsNumeric(value) Then size = CSng(value)

            Dim f As Font = New Font(fontName, size)
            If bIsBold Then
                If bIsItalic Then
                    f = New Font(fontName, size, FontStyle.Bold Or FontStyle.Italic)
                Else
                    f = New Font(fontName, size, FontStyle.Bold)
                End If
            Else
                If bIsItalic Then
                    f = New Font(fontName, size, FontStyle.Italic)
                Else
                    f = New Font(fontName, size, FontStyle.Regular)
                End If
            End If
            mFont = f
        End Set
    End Property
End Class

''' <summary>
''' Image path stored relative to a root shared by all instances; full paths are built from that
''' root when needed.
''' </summary>
Public Class dtImageFile
    Inherits dtType
    ''Fileaddress holds the relative address from the root directory
    'the shared property Base holds the root address of the system.
    Private m_RelAddress As String
    ''' <summary>
    ''' Shared by every dtImageFile, so changing Base changes FullAddr and Exists for all existing
    ''' instances.
    ''' </summary>
    Private Shared m_base As String
    Public Sub New(ByVal text As String)
        m_RelAddress = text
    End Sub
    Public Property Value() As String
        Get
            Return m_RelAddress
        End Get
        Set(ByVal Value As String)
            m_RelAddress = Value
        End Set
    End Property
    Public Overrides Function DataTypeDesc() As String
        Return "Image"
    End Function
    Public ReadOnly Property Exists() As Boolean
        Get
            Try
                Dim fil As String
                ' Checks the full address built from Base, not the stored relative text, so the
                ' result depends on Base being set first.
                fil = Dir(FullAddr, FileAttribute.Directory)
                If fil = "" Then
                    Return False
                Else
                    Return True
                End If
            Catch
                Return False
            End Try
        End Get
    End Property
    Public Overrides ReadOnly Property ToString() As String
        Get
            ToString = m_RelAddress
        End Get
    End Property
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            m_RelAddress = Value
        End Set
    End Property

    Public ReadOnly Property RelAddr() As String
        Get
            Return m_RelAddress
        End Get
    End Property
    Public Property FullAddr() As String
        Get
            Return Functions.URL.RelToFull(Base, m_RelAddress)
        End Get
        Set(ByVal Value As String)
            ' A full path is stored by making it relative to the current Base.
            m_RelAddress = Functions.URL.ToRelAddr(Value, m_base)
        End Set
    End Property
    'setting a new root, or base, automatically adds an ending backslash on to the
    'new address if one is not there.
    Public Shared Property Base() As String
        Get
            Return m_base
        End Get
        Set(ByVal Value As String)
            ' Nothing becomes "" and a trailing backslash is added if missing: "C:\site" becomes
            ' "C:\site\", and Nothing becomes "\".
            If Value Is Nothing Then Value = ""
            If Not Value.EndsWith("\") Then Value &= "\"
            m_base = Value
        End Set
    End Property
    Public Function RelOffset(ByVal NewBase As String) As String
        ' Re-expresses this image's location relative to a different root without changing the
        ' stored address.
        Return Functions.URL.ToRelAddr(FullAddr, NewBase)
    End Function
End Class
Public Class dtInteger
    Inherits dtType
    Private m_Int As Integer

    Public Sub New(ByVal val As Integer)
        m_Int = val
    End Sub
    Public Property Value() As Integer
        Get
            Return m_Int
        End Get
        Set(ByVal Value As Integer)
            m_Int = Value
        End Set
    End Property
    Public Overrides Function DataTypeDesc() As String
        Return "Integer value"
    End Function
    Public Overrides ReadOnly Property ToString() As String
        Get
            ' Str adds a leading space for positive numbers, removed by Trim: 42 gives "42", -5
            ' gives "-5".
            Return Trim(Str(m_Int))
        End Get
    End Property
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            Try
                ' CInt rounds halves to even ("2.5" gives 2, "3.5" gives 4); non-numeric or
                ' out-of-range text throws and is ignored, leaving the old value.
                m_Int = CInt(Value)
            Catch
            End Try
        End Set
    End Property
End Class
