Imports quadaRa.Functions.Chars

Public Class dtString
    Inherits dtType
    '
    Private mText As String
    ''' <summary>
    ''' The case style recorded for the text. It is only reported through StrCase and is never
    ''' applied to mText by any member here; CaseChange is a separate shared helper.
    ''' </summary>
    Private mCase As StringCase
    Private mMultiLine As Boolean = False
    Private mAllowCaseChange As Boolean = True
    '
    Public Sub New(ByVal text As String)
        MyBase.New()
        mText = text
        mCase = StringCase.None
    End Sub
    '
    Public Sub New(ByVal text As String, ByVal casetype As StringCase)
        MyBase.New()
        mText = text
        mCase = casetype
    End Sub
    '
    Public Sub New(ByVal text As String, ByVal casetype As StringCase, ByVal MultiLine As Boolean)
        MyBase.New()
        mText = text
        mCase = casetype
        mMultiLine = MultiLine
    End Sub
    '
    Public ReadOnly Property StrCase() As StringCase
        Get
            Return mCase
        End Get
    End Property
    '
    Public Property AllowCaseChange() As Boolean
        Get
            Return mAllowCaseChange
        End Get
        '
        Set(ByVal Value As Boolean)
            mAllowCaseChange = Value
        End Set
    End Property
    '
    Public Property MultiLine() As Boolean
        Get
            Return mMultiLine
        End Get
        '
        Set(ByVal Value As Boolean)
            mMultiLine = Value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
        End Set
    End Property
    '
    Public ReadOnly Property InitChar() As String
        '
        Get
            ' Takes the first character of the text; empty text gives an empty string.
            InitChar = Mid(mText, 1, 1)
        End Get
        '
    End Property

    Public Overrides Function DataTypeDesc() As String
        If mMultiLine Then
            Return "Multiline Text string"
        Else
            Return "Text string"
        End If
    End Function
    '
    Public Overrides ReadOnly Property ToString() As String
        Get
            Return mText
        End Get
    End Property
    '
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            mText = Value
        End Set
    End Property
    '
    Default Public ReadOnly Property ToPrivacyString(ByVal Format As dtStringPrivacyFormat) As String
        Get
            If Format = dtStringPrivacyFormat.vFull Then Return mText
            '
            ' Remove the Graphic Menu Link (if it Exists
            Dim str As String = mText
            If Mid(str, 1, 1) = "<" Then
                ' Without a closing ">" the text is kept whole, including its "<".
                Dim i As Integer = InStr(str, ">")
                If i > 0 Then str = Mid(str, i + 1)
            End If
            '
            If Format = dtStringPrivacyFormat.vPublic Then str = RemoveSection(str, "[", "]")
            If Format = dtStringPrivacyFormat.vMembers Then str = RemoveSection(str, "{", "}")
            str = Replace(str, "[", "")
            str = Replace(str, "]", "")
            str = Replace(str, "{", "")
            str = Replace(str, "}", "")

            ToPrivacyString = Trim(str)
        End Get
    End Property

    ''' <summary>
    ''' Returns the text converted to the chosen case without touching any instance.
    ''' </summary>
    Public Shared Function CaseChange(ByVal Text As String, ByVal type As StringCase) As String
        '
        Dim Res As String
        Dim i As Integer
        '
        Select Case type
            Case StringCase.Lower
                Res = Text.ToLower
            Case StringCase.None
                Res = Text
            Case StringCase.Sentence
                Dim Upper As Boolean = True
                ' The first character is upper-cased. After that, a character is upper-cased only
                ' when hasFullStop finds a full stop followed by nothing but spaces in the text
                ' up to and including the previous character. For example, "ab. cd" becomes
                ' "Ab. Cd" because "ab. " is checked when choosing the case of "c".
                For i = 0 To (Text.Length - 1)
                    If Upper Then
                        Res &= Text.Substring(i, 1).ToUpper
                    Else
                        Res &= Text.Substring(i, 1).ToLower
                    End If
                    Upper = hasFullStop(Text, i + 1)
                Next
            Case StringCase.Title
                ' StrConv proper case capitalises the first letter of each word and lower-cases
                ' the rest.
                Res = StrConv(Text, VbStrConv.ProperCase)
            Case StringCase.Toggle
                Res = ""
                For i = 0 To (Text.Length - 1)
                    ' Characters whose lower-case form equals themselves (lower-case letters,
                    ' digits, punctuation) go to upper case, and the rest go to lower case, so
                    ' "aB1" becomes "Ab1".
                    If Text.Substring(i, 1).ToLower = Text.Substring(i, 1) Then
                        Res &= Text.Substring(i, 1).ToUpper
                    Else
                        Res &= Text.Substring(i, 1).ToLower
                    End If
                Next
            Case StringCase.Upper
                Res = Text.ToUpper
        End Select
        CaseChange = Res
        '
    End Function
    '
    Private Shared Function hasFullStop(ByVal Text As String, ByVal pos As Integer) As Boolean
        '
        If (pos > 0) Then
            Dim str As String = Text.Substring(0, pos)
            Dim i As Integer = InStrRev(str, ".")
            If i > 0 Then
                ' InStrRev gives a 1-based position, which as a 0-based Substring start is the
                ' character just after the full stop. For "ab. ", i is 3 and the remainder " "
                ' trims to empty, so the result is True.
                If str.Substring(i).Trim.Length = 0 Then
                    Return True
                End If
            End If
        End If
        Return False
        '
    End Function
	End Class
