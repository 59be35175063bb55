Imports quadaRa.Functions.URL

Public Class dtURL
    Inherits dtType
    '
    Private mURL As String = ""
    ''' <summary>
    ''' The shared base folder that every non-external link is relative to; changing it changes
    ''' FullURL for all instances.
    ''' </summary>
    Private Shared mBase As String = ""
    '
    Public Sub New(ByVal url As String)
        MyBase.New()
        mURL = ConvertBackSlash(url)
    End Sub
    '
    Public Property Value() As String
        Get
            Return mURL
        End Get
        Set(ByVal Value As String)
            mURL = ConvertBackSlash(Value)
        End Set
    End Property
    '
    Public Property FullURL() As String
        '
        Get
            ' External links are returned untouched; all others are resolved against the shared
            ' base.
            If External Then
                Return mURL
            Else
                Return RelToFull(mBase, mURL)
            End If
        End Get
        Set(ByVal Value As String)
            ' Stores the given full address as an address relative to the shared base.
            mURL = ToRelAddr(Value, mBase)
        End Set
    End Property
    '
    Default Public WriteOnly Property OffSetURL(ByVal Base As String) As String
        Set(ByVal Value As String)
            mURL = Value
            If External() Then Exit Property
            Dim Tmp As String = RelToFull(Base, Value)
            mURL = ToRelAddr(Tmp, mBase)
        End Set
    End Property
    '
    Public Shared Property Base() As String
        Get
            Return mBase
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> "" AndAlso Not Value.EndsWith("\") AndAlso Not Value.EndsWith("/") Then Value &= "\"
            mBase = Value
        End Set
    End Property
    '
    Public ReadOnly Property External() As Boolean
        Get
            If mURL Is Nothing Then Return False            'Not a valid URL
            If mURL = "" Then Return False                  'Not a valid URL
            ' The scheme tests ignore case, so "HTTP:" counts. Anything else, including a drive
            ' path, is treated as local.
            Dim tmp As String = LCase(mURL)
            If tmp.StartsWith("http:") Then Return True
            If tmp.StartsWith("https:") Then Return True
            If tmp.StartsWith("ftp:") Then Return True
            If tmp.StartsWith("mailto:") Then Return True
            Return False
        End Get
    End Property
    '
    Public ReadOnly Property Exists() As Boolean
        Get
            If External Then Return True
            Try
                ' The bookmark is dropped first so that Dir looks for the file itself; a path that
                ' Dir rejects gives False.
                Return (Dir(RemoveBookmark(FullURL)) <> "")
            Catch
                Return False
            End Try
        End Get
    End Property
    Public Shared Function RemoveBookmark(ByVal Url As String) As String
        ' Cuts at the last "#". For "a/b.htm#top", i is 8 (1-based), so Substring(0, 7) keeps
        ' "a/b.htm".
        Dim i As Integer = InStrRev(Url, "#")
        If i > 0 Then
            Url = Url.Substring(0, i - 1)
            Return Url
        Else
            Return Url
        End If
    End Function
    '
    Public ReadOnly Property isMmailTo() As Boolean
        Get
            ' Compares the first seven characters case-insensitively; MmailToValue then returns
            ' everything from the eighth character on.
            If LCase(Mid(mURL, 1, 7)) = "mailto:" Then Return True
            Return False
        End Get
    End Property
    Public Property MmailToValue() As String
        Get
            If isMmailTo Then Return Mid(mURL, 8)
            Return ""
        End Get
        Set(ByVal Value As String)
            mURL = "mailto:" & Value
        End Set
    End Property
    '
    Public ReadOnly Property isUnsafe() As Boolean
        '
        Get
            ' Only a literal space counts; an encoded "%20" does not.
            If InStr(mURL, " ", CompareMethod.Text) > 0 Then Return True 'Contains spaces (unless "%20")
            '
            Return False
        End Get
        '
    End Property
    '
    Public ReadOnly Property isOutsideBase() As Boolean
        '
        Get
            ' Only a leading "../" counts as leaving the base.
            If InStr(mURL, "../", CompareMethod.Text) = 1 Then Return True
            '
            Return False
        End Get
        '
    End Property
    '
    Public Overrides Function DataTypeDesc() As String
        Return "URL (Hyperlink)"
    End Function
    '
    Public Overrides ReadOnly Property ToString() As String
        '
        Get
            Return mURL
        End Get
        '
    End Property
    '
    Public Overrides WriteOnly Property ValueFromString() As String
        '
        Set(ByVal Value As String)
            ' Stores the text unchanged, without the backslash conversion that Value applies.
            mURL = Value
        End Set
        '
    End Property
    '
    Public Function RelOffset(ByVal NewBase As String) As String
        ' External links need no rebasing and are returned as they are.
        If External Then Return mURL
        Return ToRelAddr(FullURL, NewBase)
    End Function

    Public ReadOnly Property Extension() As String
        '
        Get
            Try
                Dim url As String = RemoveBookmark(FullURL)
                ' FileInfo's Extension includes the dot, as in ".htm". Any failure while building
                ' the path gives "".
                Return (New System.IO.FileInfo(url)).Extension
            Catch ex As System.Exception
                Return ""
            End Try
        End Get
        '
    End Property

End Class
