Imports System.Drawing
Imports System.Windows.Forms
Imports galnoRo.HTML

Partial Public Class HTMLParser

#Region "Variables and Definitions"

    ''' <summary>
    ''' Raised once at the end of every Parse call, whether the scan succeeded or stopped on an
    ''' error, and carries the URL last given to SetString.
    ''' </summary>
    Public Event FinishedParsing(ByVal URL As String)

    ''' <summary>
    ''' SetString stores the chosen value in mAction. HTML colours the source and Links gathers
    ''' the links into Links.
    ''' </summary>
    Public Enum ParseAction As Short
        None = -1
        Parse = 0
        Links = 1
        HTML = 2
        UpdateLinks = 3
    End Enum

    ''' <summary>
    ''' Must run before Parse, because HTMLParseString reads HTMLString and HTMLStringLength as
    ''' shared fields rather than parameters. The base is cut at the last backslash only:
    ''' "C:\site\page.htm" gives "C:\site", while a URL that has only forward slashes keeps the
    ''' whole URL as its base.
    ''' </summary>
    Public Sub SetString(ByVal HTML_String As String, ByVal URL As String, ByVal Action As ParseAction)
        ' Takes the HTML and URL and setups the module to get ready to parse the file
        HTMLString = HTML_String
        ' When the length is 0 the parse loop body never runs, and Parse only resets the box
        ' text and raises the event.
        HTMLStringLength = Len(HTMLString)
        mURL = URL

        ' Set the base directory of the web site
        mBase = mURL
        ' InStrRev gives the 1-based position of the last backslash, or 0 when there is none,
        ' which leaves mBase equal to the URL.
        Dim i As Integer = InStrRev(mBase, "\")
        If i > 0 Then
            ' Taking i - 1 characters drops the backslash itself.
            mBase = Mid(mBase, 1, i - 1)
        End If

        ' Which action do we perform parsing ?
        mAction = Action
    End Sub

    ''' <summary>
    ''' The parse methods share both fields. Every position they use is 1-based into HTMLString,
    ''' and HTMLStringLength is the upper bound for all scanning loops.
    ''' </summary>
    Private HTMLString As String, HTMLStringLength As Integer
    Private mAction As ParseAction

    ''' <summary>
    ''' Both are reset to blue at the start of each top-level parse. CheckTag uses pTagColour
    ''' for accepted tag names and for end tags.
    ''' </summary>
    Private pTagColour As Color, pAttrColour As Color
    ''' <summary>
    ''' Declared before the two fonts because field initialisers run in declaration order. The
    ''' fonts take this size once at construction, so changing m_TextSize afterwards does not
    ''' resize them.
    ''' </summary>
    Private m_TextSize As Single = 8.25!

    ''' <summary>
    ''' FontNormal is used for comment bodies, and FontBold for tags, declarations and comment
    ''' delimiters.
    ''' </summary>
    Private FontNormal As New Font("Microsoft Sans Serif", m_TextSize, FontStyle.Regular)
    Private FontBold As New Font("Microsoft Sans Serif", m_TextSize, FontStyle.Bold)

    Private mURL As String, mBase As String

    ''' <summary>
    ''' Hidden control that holds the text and receives every colour and font change through its
    ''' selection; RTF reads the formatted result from it.
    ''' </summary>
    Private Rich As New RichTextBox

    ''' <summary>
    ''' HTMLTagType picks the value from the text between the angle brackets, and both
    ''' HTMLParseString and CheckTag branch on it.
    ''' </summary>
    Private Enum TagType
        Unknown = -1
        ProcessInstruction = 0		' <?	 ?>
        MultiLineComment = 1		'<!-- -->
        SingleLineComment = 2		'<!* *>
        DOCTYPE = 3
        ENTITY = 4
        ELEMENT = 5
        TagEnd = 6		    ' </html>
        TagComplete = 7		' <br/>
        TagStart = 8		' <html>
    End Enum

#End Region

#Region "Parse Methods"

    ' Parses the HTML string and colour codes it
    Public Sub Parse()
        ' Assigning Text drops any formatting left from a previous parse, so each run starts
        ' from plain text.
        Rich.Text = HTMLString

        Dim i As Integer
        ' Starting at 1 with an empty expected end tag marks the top level: colours and mLinks
        ' are reset, and reaching the end of the string is not an error. The return is 1 on
        ' success and 2 when an error stopped the scan. Only the HTML action colours the source.
        i = HTMLParseString(1, "", mAction = ParseAction.HTML, Rich)

        ' Raised even when HTMLParseString returned 2.
        RaiseEvent FinishedParsing(mURL)
    End Sub

    ''' <summary>
    ''' Any exception while producing the RTF becomes a fixed message string instead of reaching
    ''' the caller.
    ''' </summary>
    Public ReadOnly Property RTF() As String
        Get
            Try
                Return Rich.Rtf
            Catch
                Return "RTF return error"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Set to an empty string at the start of each top-level parse.
    ''' </summary>
    Private mLinks As String

    Public ReadOnly Property Links() As String
        Get
            Try
                Return mLinks
            Catch
                Return "Links return error"
            End Try
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return HTMLString
        End Get
    End Property

    ''' <summary>
    ''' Recursive scanner in which each call handles one nesting level. It returns when it meets
    ''' the end tag it was given, when an error occurs, or when the string runs out. IPosition
    ''' is ByRef and moves past each complete tag's '&gt;', so a caller resumes where the nested
    ''' call stopped. Returns 1 for a normal return and 2 for an error or unclosed element, and
    ''' a 2 from any level is passed straight up. String positions are 1-based, while
    ''' RichTextBox selection indices are 0-based.
    ''' </summary>
    Private Function HTMLParseString(ByRef IPosition As Integer, ByVal EndTag As String, ByVal ColourCode As Boolean, _
    Optional ByVal RichText As RichTextBox = Nothing) As Integer
        ' End Tag is the tag we expect to find at the end e.g. </html>
        ' Starts at istart position in the HTML string(which is global).
        ' Checks for embedded tags and correct closing of tags
        ' Returns the next starting point where the length becomes false
        ' It proceesses in a loop
        ' Ip tag is found ( < char ) position all non tag chars in the Rich Text box
        ' When finds a full tag, check it. If it is an embedded tag, reenter the parsing level and
        ' look for the end tag ( if a recognized end tag is found ). If some other end tag is found report an error
        ' If  embedded text is requested, check it and return when found.
        ' It returns the next position.
        ' It goes until the end of input (position = length )

        Dim DocType As Boolean
        Dim mStr1 As String, FirstTag As Boolean, mChar As String
        ' SqrCount counts open '[' inside a DOCTYPE, so that a '>' within an internal subset
        ' does not close the tag.
        Dim InQuotes As Boolean, SqrCount As Integer, mstr As String
        Dim TagFound As Boolean
        Dim InComment As Boolean
        ' Stays 1 unless an error or a missing end tag is found.
        Dim result As Integer = 1
        Dim i As Integer
        Dim StartTag As Integer
        Dim mTagType As TagType
        Dim iStart As Integer
        Dim i2 As Integer
        ' Set True after each tag that was classified and checked. It keeps its value across
        ' outer passes, and False makes this level return 2.
        Dim Val As Boolean

        ' Only the call from Parse starts at 1; nested calls start past their opening tag, so
        ' the reset happens once per parse.
        If IPosition = 1 Then
            ' Code starts here
            FirstTag = True
            pTagColour = Color.Blue
            pAttrColour = Color.Blue

            mLinks = ""
        Else
            FirstTag = False
        End If

        ' iStart is the scanning cursor. IPosition only advances to just past each complete
        ' tag, and it is what the caller sees.
        iStart = IPosition
        While iStart <= HTMLStringLength

            ' Find first symbol ( start of tag )
            i = InStr(iStart, HTMLString, "<")
            ' With no '<' left, the end of the string is used, so the trailing text still gets
            ' the non-tag colour.
            If i = 0 Then
                i = HTMLStringLength + 1
            End If

            ' Deal with a non tag
            If i > iStart Then
                ' This should colour code the non tags
                RichText.SelectionStart = iStart - 1
                ' The selection starts at the zero-based index of the 1-based iStart and
                ' stops before the '<'. Example: "ab<p>" with iStart 1 and i 3 selects
                ' indices 0 to 1, "ab".
                RichText.SelectionLength = i - iStart
                RichText.SelectionColor = Color.Red
                ' iStart now sits on the '<'.
                iStart = i
            End If
            ' Start of a tag found

            StartTag = iStart + 1
            iStart = iStart + 1
            TagFound = False
            InQuotes = False
            InComment = False
            ' Quote, comment and bracket state is reset for every tag, while DocType is not.
            SqrCount = 0

            mstr = ""
            ' Reads one character per pass until a '>' closes the tag or the string ends.
            While Not TagFound And iStart <= HTMLStringLength
                mChar = Mid(HTMLString, iStart, 1)


                ' Quick exit - If DOCTYPE occurs, don't do anything with code until finished
                If iStart - StartTag = 7 Then
                    If Mid(HTMLString, StartTag, 8) = "!DOCTYPE" Then
                        DocType = True
                    End If
                End If

                ' Find if the code is a "<!" comment code
                ' If so, find the matching end string and skip to it
                If iStart - StartTag = 2 Then
                    If Mid(HTMLString, StartTag, 3) = "!--" Then
                        InComment = True
                        i2 = InStr(Mid(HTMLString, iStart), "-->")
                        InComment = False

                        iStart += i2
                    End If
                End If

                ' A '>' ends the tag only outside double quotes and outside DOCTYPE brackets.
                ' Each double quote toggles InQuotes after this test: in InQuotes = InQuotes =
                ' False the second "=" compares, so the line assigns Not InQuotes.
                If mChar = ">" And Not InQuotes And SqrCount = 0 Then
                    ' We have a complete tag
                    mstr = Mid(HTMLString, StartTag, iStart - StartTag)
                    If FirstTag Then
                        FirstTag = False
                    End If
                    mTagType = HTMLTagType(mstr)
                    ' CheckTag gets the 1-based position of '<' and the length including both
                    ' brackets, 3 for "<p>". It colours the tag and returns 1, or 7 for an end
                    ' tag that contains a space.
                    i2 = CheckTag(mTagType, StartTag - 1, iStart - StartTag + 2, ColourCode, RichText)

                    ' Exit While leaves only the inner loop; Val False then makes this level
                    ' return 2.
                    If i2 <> 1 Then
                        ' Error in the tag attributes
                        mStr1 = "HTML tags attribute error" & vbCrLf & "Tag - " & mstr
                        Val = False
                        Exit While
                    End If
                    ' From here IPosition points just past the '>', which is where the helpers
                    ' and any nested call begin.
                    IPosition = iStart + 1
                    ' To pass over the ">"
                    iStart += 1

                    Val = True
                    Select Case mTagType

                        ' These forms are not searched for a matching end tag. Only comments
                        ' get extra colouring, and the outer loop carries on after the '>'.
                        Case TagType.ProcessInstruction, _
                            TagType.SingleLineComment, _
                            TagType.MultiLineComment, _
                            TagType.DOCTYPE, _
                            TagType.ELEMENT, _
                            TagType.ENTITY
                            If mTagType = TagType.SingleLineComment Then
                                ' The length passed is the tag text plus one, because iStart
                                ' already stands past the '>'.
                                ColourComment(StartTag, iStart - StartTag, RichText, TagType.SingleLineComment)
                            End If
                            If mTagType = TagType.MultiLineComment Then
                                ColourComment(StartTag, iStart - StartTag, RichText, TagType.MultiLineComment)
                            End If
                            Exit While

                        Case TagType.TagStart
                            ' Tag is built from the tag text without brackets. Its ClosingTag
                            ' decides whether a nested search for a matching end tag is made.
                            Dim HTMLTag As Tag
                            HTMLTag = New Tag(mstr)

                            Select Case HTMLTag.ClosingTag
                                Case HTMLTags.EndTag.MustHave, HTMLTags.EndTag.CanHave
                                    ' Search for the end tag of form </mstr>

                                    If LCase(mstr) = "xmp" Then
                                        ' xmp works to printout html code in a page.  The end tag is </xmp>.  As this can't be found
                                        ' by other means, it is special cased here.  Note it is a case insensitvie tag.

                                        mStr1 = HTMLGetTillEndTag("</" & LCase(mstr) & ">", HTMLString, IPosition, HTMLStringLength, _
                                                ColourCode, RichText)
                                    Else
                                        ' Get the chars before the start tag, if any
                                        mStr1 = HTMLGetNonTag(HTMLString, IPosition, HTMLStringLength, ColourCode, RichText)

                                    End If

                                    ' Find the end tag
                                    iStart = IPosition
                                    ' The expected end tag keeps any attributes, e.g. "/a
                                    ' href=x"; HTMLTagsMatch cuts it at the first whitespace
                                    ' before comparing. On a normal return, IPosition is past
                                    ' the end tag's '>'.
                                    i2 = HTMLParseString(IPosition, "/" + mstr, ColourCode, RichText)

                                    ' A 2 from any depth is handed straight back, so the whole
                                    ' parse stops.
                                    If i2 = 2 Then
                                        ' Didn't find end tag, reached the end of string
                                        result = 2
                                        Return result
                                    End If
                                    iStart = IPosition
                                    ' Get the chars before the start tag, if any
                                    mStr1 = HTMLGetNonTag(HTMLString, IPosition, HTMLStringLength, ColourCode, RichText)

                                    iStart = IPosition
                                    Exit While

                                ' The last character is dropped whether or not it is '/', so
                                ' "br/" becomes "br".
                                Case HTMLTags.EndTag.NotRequired
                                    ' e.g. <br/>.  Does not need a closing tag </br>
                                    mstr = Mid(mstr, 1, Len(mstr) - 1)
                                    ' Remove the /

                                    ' Get the chars before the start tag, if any
                                    mStr1 = HTMLGetNonTag(HTMLString, IPosition, HTMLStringLength, ColourCode, RichText)

                                    iStart = IPosition
                                    Exit While

                                ' There is no Exit While here, so scanning continues in the
                                ' inner loop with StartTag unchanged. The bottom increment
                                ' skips one more character, and the next tag's text begins at
                                ' this tag.
                                Case Else
                            End Select

                        Case TagType.TagEnd
                            ' A match returns 1 to the level that made the nested call, with
                            ' IPosition already past this end tag.
                            If HTMLTagsMatch(mstr, EndTag) Then
                                result = 1
                                Return result
                            Else
                                ' Found an end tag out of order or one that is not needed.
                                ' any error messages can goe in here.

                                ' Get end of tag
                                i = InStr(1, EndTag, " ", CompareMethod.Text)

                                If i > 0 Then
                                    EndTag = Mid(EndTag, 1, i)
                                End If


                                mStr1 = "HTML tags do not match" & vbCrLf & "Expected tag " & Chr(34) & EndTag & Chr(34) _
                                    & vbCrLf & "Found tag " & Chr(34) & mstr & Chr(34)

                                ' A mismatched end tag also returns 1, so the caller treats
                                ' its element as closed and continues after this end tag.
                                result = 1
                                Return result
                            End If


                        Case TagType.TagComplete
                            ' Drops the final character, the "/" of e.g. "br/".
                            mstr = Mid(mstr, 1, Len(mstr) - 1)
                            ' Remove the /

                            ' Get the chars before the start tag, if any
                            mStr1 = HTMLGetNonTag(HTMLString, IPosition, HTMLStringLength, ColourCode, RichText)
                            iStart = IPosition
                            Exit While


                        ' HTMLTagType returns Unknown only for empty tag text, so this case is
                        ' reached for "<>".
                        Case TagType.Unknown
                            mStr1 = "Invalid HTML tag found, type not understood" & vbCrLf & mstr
                            Val = False
                            Exit While
                    End Select
                End If

                ' quotes counters added 11/3/05
                If mChar = Chr(34) Then
                    ' Quote mark
                    InQuotes = InQuotes = False
                End If
                ' Count if inside a [ has occured 
                ' a bit hacky ? 
                If mChar = "]" Then
                    ' Brackets count only once DocType is set. In "<!DOCTYPE x [<!ENTITY a
                    ' "b">]>" the inner '>' arrives with SqrCount 1 and does not end the tag.
                    If DocType Then SqrCount -= 1
                End If
                If mChar = "[" Then
                    If DocType Then SqrCount += 1
                End If

                iStart += 1
            End While

            ' Handle errors in document format.  Can some be solved
            ' e.g. not matching quote marks

            If iStart >= HTMLStringLength Then
                ' Reaching the end inside quotes, or inside a nested level, is an error. At
                ' the top level with quotes closed it is a normal finish. The >= test also
                ' covers iStart one past the end after a final '>'.
                If InQuotes Then
                    ' the length of the HTML string is finished, therefore some
                    ' open situation was not found. 
                    ' This is usually end of tag not found
                    ' However if no end tag is required and we are not in ""'s then it is situation open
                    mStr1 = "Mismatching quote marks"
                    Val = False
                ElseIf EndTag <> "" Then
                    mStr1 = "End of Tag not found" + vbCrLf + EndTag
                    Val = False
                End If
            End If

            ' Val starts False and becomes True only when a tag completes. A pass that
            ' completes no tag, such as text with no '<' at all, therefore also returns 2.
            If Not Val Then
                result = 2
                Return result
            End If
        End While

        ' Leaving the loop normally at a nested level means the expected end tag never
        ' appeared.
        If EndTag <> "" Then
            ' Strictly can check for </xhtml> and <?whatever> and
            ' other end tags, but for now, just return the error and extra position,
            ' as it is flexible for the interface designer to decide what to do

            mStr1 = "End of Tag not found" + vbCrLf + EndTag
            result = 2
        End If

        ' A zero length collapses the selection once all formatting has been applied.
        RichText.SelectionStart = 1
        RichText.SelectionLength = 0

        Return result
    End Function

#End Region

#Region "Processing Methods"

    ''' <summary>
    ''' The order of checks matters: "!--" is tested before DOCTYPE, the declarations before the
    ''' general "!" case, and "/" before start tags. Examples: "?xml?" is ProcessInstruction,
    ''' "!-- x --" MultiLineComment, "!DOCTYPE html" DOCTYPE, "!x" SingleLineComment, "/p"
    ''' TagEnd, "br/" TagComplete and "p" TagStart; empty text stays Unknown.
    ''' </summary>
    Private Function HTMLTagType(ByVal Tag As String) As TagType
        ' Determines what type of tag it is.

        Dim istart As Integer
        HTMLTagType = TagType.Unknown

        istart = Len(Tag)
        If istart <> 0 Then
            ' A process instruction needs at least three characters, so "??" falls through and
            ' ends up as TagStart.
            If istart > 2 Then
                If Mid(Tag, 1, 1) = "?" And Mid(Tag, istart, 1) = "?" Then

                    Return TagType.ProcessInstruction
                End If
            End If

            ' At least seven characters are needed, so "!----" is not a multi-line comment and
            ' is classed as a single-line one.
            If istart > 6 Then
                If Mid(Tag, 1, 3) = "!--" And Mid(Tag, istart - 1, 2) = "--" Then
                    ' Comment, !doctype etreeww
                    Return TagType.MultiLineComment
                End If
            End If

            ' The length must exceed 8, so "!DOCTYPE" with nothing after it is classed as a
            ' single-line comment.
            If istart > 8 Then
                If Mid(Tag, 1, 8) = "!DOCTYPE" Then
                    ' Comment, !doctype etreeww
                    Return TagType.DOCTYPE
                End If
            End If

            If istart > 8 Then
                ' Only seven characters are compared, yet the text still needs more than
                ' eight. "!ENTITY x" therefore qualifies, and "!ENTITY" alone does not.
                If Mid(Tag, 1, 7) = "!ENTITY" Then
                    Return TagType.ENTITY
                End If
            End If

            If istart > 8 Then
                If Mid(Tag, 1, 8) = "!ELEMENT" Then
                    Return TagType.ELEMENT
                End If
            End If

            ' Always still Unknown here, since every earlier match returned.
            If HTMLTagType = TagType.Unknown Then
                If istart > 1 Then
                    If Mid(Tag, 1, 1) = "!" Then
                        Return TagType.SingleLineComment
                    End If
                End If
            End If


            If Mid(Tag, 1, 1) = "/" Then
                Return TagType.TagEnd
            End If

            ' Always true here, because text starting with "/" returned above; a trailing "/"
            ' marks a self-closed tag.
            If Mid(Tag, 1, 1) <> "/" Then
                HTMLTagType = TagType.TagStart
                If Mid(Tag, istart, 1) = "/" Then
                    HTMLTagType = TagType.TagComplete
                End If
            End If
        End If

        Return HTMLTagType
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the first character other than a space between start and
    ''' length, or 0. Tabs and line breaks count as non-blank.
    ''' </summary>
    Private Function FindNextNonBlank(ByVal Chars As String, ByVal start As Integer, ByVal length As Integer) As Integer
        ' Find next non blank char in the Chars() array - used when finding the end of a comment for example
        Dim i As Integer
        For i = start To length
            If Mid(Chars, i, 1) <> " " Then
                Return i
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Scans from ipos and stops at the first '&lt;' not inside double quotes, moving ipos onto
    ''' it and returning the text before it, trimmed and entity-decoded. Example: from 1 in "ab
    ''' &amp;lt; &lt;p&gt;" it returns "ab &lt;" and sets ipos to 9. Without such a '&lt;', ipos
    ''' is unchanged and an empty string is returned.
    ''' </summary>
    Private Function HTMLGetNonTag(ByVal Chars As String, ByRef ipos As Integer, ByVal length As Integer, ByVal ColourCode As Boolean, _
    Optional ByVal RichText As RichTextBox = Nothing) As String
        ' While ipos <= length, gets chars as long as they are not "<"
        ' return when get to "<".  If no "<" return in next return (a return found on exit of the function )
        ' when reach the end
        ' Do some character translations on the way through

        Dim InQuotes As Boolean, i As Integer, mChar As String
        Dim mstr As String

        InQuotes = False
        mstr = ""
        For i = ipos To length
            mChar = Mid(Chars, i, 1)
            Select Case mChar
                ' Check this out as seems to work without it - could leave it in so that it doesnt switch off
                ' the blue backgrounds, but only at the end .. can work on this later
                Case vbCr, vbLf
                    mstr += mChar
                Case "<"
                    If Not InQuotes Then
                        mstr = Trim(mstr)


                        ' This really needs to be done at the end of the processing stage and also in the 
                        ' execution part of the processing
                        mstr = FromXML(mstr)

                        ipos = i
                        Return mstr
                    End If

                Case Else
                    mstr += mChar
            End Select

            ' The second "=" compares, so InQuotes becomes Not InQuotes at each double quote,
            ' and a '<' after an odd number of quotes is kept as text.
            If mChar = Chr(34) Then
                ' Quote mark
                InQuotes = InQuotes = False
            End If
        Next

        ' Remove non printing chars
        ' 8/8/05 changing to spaces
        mstr = Replace(mstr, Chr(13), " ")
        mstr = Replace(mstr, Chr(10), " ")

        mstr = Trim(mstr)

        Return ""
    End Function

    ''' <summary>
    ''' Same scan as HTMLGetNonTag, but a '&lt;' stops it only when the characters from there
    ''' equal EndTag ignoring case, so other tags in between are kept as text.
    ''' </summary>
    Private Function HTMLGetTillEndTag(ByVal EndTag As String, ByVal Chars As String, ByRef ipos As Integer, ByVal length As Integer, ByVal ColourCode As Boolean, _
    Optional ByVal RichText As RichTextBox = Nothing) As String
        ' While ipos <= length, gets chars as long as they are not "<" followed by Endtag
        ' return when get to "<".  If no "<" return in next return (a return found on exit of the function )
        ' when reach the end
        ' Do some character translations on the way through

        ' Use this for xmp, required to print out XHTML code as actual code rather than having it as html attributes

        Dim InQuotes As Boolean, i As Integer, mChar As String
        Dim mstr As String
        Dim Match As String

        InQuotes = False
        mstr = ""
        For i = ipos To length
            mChar = Mid(Chars, i, 1)
            Select Case mChar
                Case vbCr
                    mstr += mChar
                Case vbLf
                    mstr += mChar
                Case "<"
                    If Not InQuotes Then
                        ' Try and find endtag

                        If i + Len(EndTag) - 1 <= Len(Chars) Then

                            Match = Mid(Chars, i, Len(EndTag))
                            Match = LCase(Match)
                            ' Match has exactly Len(EndTag) characters, so StartsWith here
                            ' works as a case-insensitive equality test.
                            If Match.StartsWith(LCase(EndTag)) Then
                                mstr = Trim(mstr)


                                ' This really needs to be done at the end of the processing stage and also in the 
                                ' execution part of the processing
                                mstr = FromXML(mstr)

                                ipos = i
                                Return mstr
                            End If
                        End If
                    End If
                Case Else
                    mstr += mChar
            End Select

            If mChar = Chr(34) Then
                ' Quote mark
                InQuotes = InQuotes = False
            End If
        Next

        ' Remove non printing chars
        mstr = Replace(mstr, Chr(13), " ")
        mstr = Replace(mstr, Chr(10), " ")

        mstr = Trim(mstr)

        Return ""
    End Function

    ''' <summary>
    ''' The comparison is case-sensitive. ("/p","/p") matches, and ("/a","/a href=x") matches
    ''' after EndTag is cut at its first CR, LF, tab or space. ("/br","/br/") matches through
    ''' the trailing-slash rule, while "/P" against "/p" does not.
    ''' </summary>
    Private Function HTMLTagsMatch(ByVal Tag As String, ByVal EndTag As String) As Boolean
        ' does the string EndTag contain or end with "/" + Tag or
        ' Return is true if end tag match e.g. <head> and </head>
        Dim result As Boolean

        result = False

        If Len(Tag) = Len(EndTag) Then
            If Tag = EndTag Then
                result = True
            End If
        Else
            ' Check if only differ by a space
            Dim tag2 As String, i As Integer

            tag2 = EndTag

            tag2 = Replace(tag2, Chr(13), " ")
            tag2 = Replace(tag2, Chr(10), " ")
            tag2 = Replace(tag2, Chr(9), " ")
            i = InStr(1, tag2, " ", CompareMethod.Text)
            If i > 0 Then
                tag2 = Mid(tag2, 1, i - 1)

                If Len(Tag) = Len(tag2) Then
                    If Tag = tag2 Then
                        result = True
                    End If
                    ' Once the cut names have the same length, this returns even when they
                    ' differ; otherwise the trailing-slash check is tried.
                    Return result
                End If
            End If

            ' Check if the end tag only differs by a trailing /
            If Len(Tag) + 1 = Len(EndTag) AndAlso Tag & "/" = EndTag Then
                result = True
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns EndTag cut before its first CR, LF, tab or space, or unchanged when it has none:
    ''' "/a href=x" gives "/a".
    ''' </summary>
    Private Function HTMLEndTag(ByVal EndTag As String) As String
        ' The input string is the end tag, strip attributes if any
        Dim i As Integer

        HTMLEndTag = EndTag
        ' default to make sure function doesn't do anything
        Dim tag2 As String

        tag2 = EndTag

        tag2 = Replace(tag2, Chr(13), " ")
        tag2 = Replace(tag2, Chr(10), " ")
        tag2 = Replace(tag2, Chr(9), " ")
        i = InStr(1, tag2, " ", CompareMethod.Text)
        If i > 0 Then
            ' The replacements keep the length, so the position found in tag2 also applies to
            ' EndTag.
            HTMLEndTag = Mid(EndTag, 1, i - 1)
        End If
    End Function


    ''' <summary>
    ''' Returns 1 for every tag except an end tag that contains a space, which returns 7. All
    ''' colouring is skipped when ColourCode is False.
    ''' </summary>
    Private Function CheckTag(ByVal TagType As TagType, ByVal istart As Integer, ByVal iLen As Integer, _
     ByVal ColourCode As Boolean, ByVal RichText As RichTextBox) As Integer
        ' Check that the Tag is properly formed
        CheckTag = 1

        Dim k, l As Integer, mStr As String
        ' istart is the 1-based position of '<' and iLen reaches the '>', so mStr holds the
        ' whole tag with its brackets.
        mStr = Mid(HTMLString, istart, iLen)
        Select Case TagType
            Case TagType.ProcessInstruction
                ' Colour code to suit the type
                If ColourCode Then
                    ' Subtracting 1 turns the 1-based '<' position into the zero-based
                    ' selection index.
                    RichText.SelectionStart = istart - 1
                    RichText.SelectionLength = iLen
                    RichText.SelectionFont = FontBold
                    RichText.SelectionColor = Color.FromArgb(100, 0, 100)

                End If
            Case TagType.SingleLineComment
                If ColourCode Then
                    RichText.SelectionStart = istart - 1
                    RichText.SelectionLength = iLen
                    RichText.SelectionFont = FontBold
                    RichText.SelectionColor = Color.FromArgb(0, 50, 0)
                End If
            Case TagType.DOCTYPE
                If ColourCode Then
                    RichText.SelectionStart = istart - 1
                    RichText.SelectionLength = iLen
                    RichText.SelectionFont = FontBold
                    RichText.SelectionColor = Color.FromArgb(100, 100, 100)
                End If

            Case TagType.ELEMENT
                If ColourCode Then
                    RichText.SelectionStart = istart - 1
                    RichText.SelectionLength = iLen
                    RichText.SelectionFont = FontBold
                    RichText.SelectionColor = Color.FromArgb(100, 100, 100)
                End If

            Case TagType.ENTITY
                If ColourCode Then
                    RichText.SelectionStart = istart - 1
                    RichText.SelectionLength = iLen
                    RichText.SelectionFont = FontBold
                    RichText.SelectionColor = Color.FromArgb(100, 100, 100)
                End If

            Case TagType.TagEnd
                ' </html>  ' blue
                If ColourCode Then
                    RichText.SelectionStart = istart - 1
                    RichText.SelectionLength = iLen
                    RichText.SelectionFont = FontBold
                    RichText.SelectionColor = pTagColour
                End If
                ' Only a space is tested, not tabs or line breaks. "</p >" returns 7 and, with
                ' the whole tag still selected, is painted red.
                If InStr(1, mStr, " ", CompareMethod.Text) > 0 Then
                    CheckTag = 7
                    If ColourCode Then
                        RichText.SelectionColor = Color.Red
                    End If
                End If

            Case TagType.TagComplete, TagType.TagStart
                ' <htm l>  '   <html>   <br />    ('html' blue the rest red
                ' Color from there on red
                ' Note the > terminates this

                Dim Tg As New Tag(mStr)

                ' Try and remove excess spacing
                Dim k2 As Integer
                ' Unlike in HTMLParseString, the Tag here is built from text that includes the
                ' angle brackets. Tabs and line breaks become spaces, so the first space marks
                ' the end of the tag name.
                mStr = Replace(mStr, Chr(13), " ")
                mStr = Replace(mStr, Chr(10), " ")
                mStr = Replace(mStr, Chr(9), " ")

                k = InStr(1, mStr, " ", CompareMethod.Text)
                ' With no whitespace, the whole tag including its brackets gets one colour:
                ' blue when Tag accepts it, red otherwise.
                If k = 0 Then
                    If ColourCode Then
                        RichText.SelectionStart = istart - 1
                        RichText.SelectionLength = iLen
                        RichText.SelectionFont = FontBold
                        ' Colour whole tag blue to show good tag
                        If Tg.Valid Then
                            RichText.SelectionColor = pTagColour
                        Else
                            RichText.SelectionColor = Color.Red
                        End If
                    End If
                Else

                    ' Colour tag name
                    If ColourCode Then
                        RichText.SelectionStart = istart - 1
                        ' Example: "<a href=x>" at istart 1 gives k 3, so indices 0 and 1,
                        ' "<a", are painted. k2 is 4, and ProcessAttrTags gets "href=x>"
                        ' starting at 1-based position 4.
                        RichText.SelectionLength = k - 1
                        RichText.SelectionFont = FontBold
                        ' Colour tag name
                        If Tg.Valid Then
                            RichText.SelectionColor = pTagColour
                        Else
                            RichText.SelectionColor = Color.Red
                        End If
                    End If

                    ' Colour attr names
                    k2 = k + 1
                    'Colour attr values
                    mStr = Mid(mStr, k + 1)
                    ' The attribute text still ends with the '>'. The position passed is the
                    ' 1-based index of its first character in HTMLString.
                    l = ProcessAttrTags(mStr, istart + k2 - 1, ColourCode, RichText)
                End If

            Case TagType.Unknown
                ' Can't deal with this tag
                ' Do nothing
        End Select

        Return CheckTag
    End Function

    ''' <summary>
    ''' mStr is a tag's attribute text, still ending with its '&gt;', and istart the 1-based
    ''' position of its first character. Names take pAttrColour and the rest of the tag red, as
    ''' after an invalid tag name; the '&gt;' takes pTagColour. Under the Links action each link
    ''' attribute (Attrib.isLink) adds a line to mLinks: its status, from Attrib's default
    ''' property against the page's URL, and its value. Returns the number of
    ''' attributes. Example: "href=x>" at 4 paints "href" at indices 3 to 6 and returns 1.
    ''' </summary>
    Private Function ProcessAttrTags(ByVal mStr As String, ByVal istart As Integer, _
    ByVal ColourCode As Boolean, ByVal RichText As RichTextBox) As Integer
        Dim i As Integer = 1, j As Integer, iLen As Integer = Len(mStr) - 1
        Dim Att As Attrib, Quote As String

        If ColourCode Then
            RichText.SelectionStart = istart - 1
            RichText.SelectionLength = iLen
            RichText.SelectionFont = FontNormal
            RichText.SelectionColor = Color.Red
            RichText.SelectionStart = istart + iLen - 1
            RichText.SelectionLength = 1
            RichText.SelectionFont = FontBold
            RichText.SelectionColor = pTagColour
        End If

        While i <= iLen
            ' Blanks and the '/' of "<br />" separate attributes.
            If InStr(" /", Mid(mStr, i, 1)) > 0 Then
                i += 1
                Continue While
            End If
            ' The name runs to a blank, '=' or the '>'.
            j = i
            While j <= iLen AndAlso InStr(" =", Mid(mStr, j, 1)) = 0
                j += 1
            End While
            Att = New Attrib(Mid(mStr, i, j - i))
            ProcessAttrTags += 1
            If ColourCode Then
                RichText.SelectionStart = istart + i - 2
                RichText.SelectionLength = j - i
                RichText.SelectionFont = FontBold
                RichText.SelectionColor = pAttrColour
            End If

            ' A value follows an '=', quoted or running to the next blank.
            ' The closing '>' is never blank, so a non-blank is always found.
            i = FindNextNonBlank(mStr, j, Len(mStr))
            If Mid(mStr, i, 1) = "=" Then
                i = FindNextNonBlank(mStr, i + 1, Len(mStr))
                Quote = Mid(mStr, i, 1)
                If Quote = Chr(34) Or Quote = "'" Then
                    i += 1
                    j = InStr(i, mStr, Quote)
                Else
                    j = InStr(i, mStr, " ")
                End If
                If j = 0 Then j = iLen + 1
                Att.Value = FromXML(Mid(mStr, i, j - i))
                If mAction = ParseAction.Links AndAlso Att.isLink Then
                    mLinks += Att(mURL) & " " & Att.Value & vbCrLf
                End If
                i = j + 1
            End If
        End While
    End Function

    ''' <summary>
    ''' Receives the position just after '&lt;' and the tag text length plus one, as
    ''' HTMLParseString passes them. After the adjustments, istart is the 1-based '&lt;' and
    ''' ilen is the full tag length plus one. Example: "&lt;!-- x --&gt;" comes in as 2 and 9
    ''' and becomes 1 and 11. "&lt;!--" then covers indices 0 to 3, "--&gt;" starts at 7, and
    ''' the body " x " covers indices 4 to 6.
    ''' </summary>
    Private Sub ColourComment(ByVal istart As Integer, ByVal ilen As Integer, _
    ByVal RichText As RichTextBox, ByVal type As TagType)

        ilen += 2
        istart += -1

        'colour code beginning
        RichText.SelectionStart = istart - 1

        If type = TagType.MultiLineComment Then
            ' A multi-line comment opens with the four characters "<!--", a single-line one
            ' with the two characters "<!".
            RichText.SelectionLength = 4
        Else
            RichText.SelectionLength = 2
        End If

        RichText.SelectionColor = Color.DarkBlue
        RichText.SelectionFont = FontBold

        'colour code end
        If type = TagType.MultiLineComment Then
            RichText.SelectionStart = istart + ilen - 5
            RichText.SelectionLength = 3
        Else
            ' Example: "<!x>" comes in as 2 and 3 and becomes 1 and 5, so "<!" sits at indices
            ' 0 and 1, the '>' at 3, and the body "x" at 2.
            RichText.SelectionStart = istart + ilen - 3
            RichText.SelectionLength = 1
        End If
        RichText.SelectionColor = Color.DarkBlue
        RichText.SelectionFont = FontBold

        'colour code inside
        ' Starts from first char after comment start to last char before comment end
        If type = TagType.MultiLineComment Then
            RichText.SelectionStart = istart + 2 + 1
            RichText.SelectionLength = ilen - 4 - 2 - 2
        Else
            RichText.SelectionStart = istart + 1
            RichText.SelectionLength = ilen - 4
        End If
        RichText.SelectionColor = Color.DimGray
        RichText.SelectionFont = FontNormal
    End Sub

#End Region

#Region "Character Translation"

    ''' <summary>
    ''' Trim removes only spaces. The first loop then strips leading tabs and line breaks, and
    ''' the second strips trailing ones, which may leave a space that stood before a trailing
    ''' tab.
    ''' </summary>
    Public Shared Function FromXML(ByRef line As String) As String
        Dim Ch As String, l2 As String

        'Remove leading spaces
        l2 = Trim(line)

        ' remove beginning white spaces
        While Not l2 = ""
            Ch = Mid(l2, 1, 1)
            Select Case Ch
                Case vbCr, vbLf, vbTab, " "
                    l2 = Mid(l2, 2)
                Case Else
                    Exit While
            End Select
        End While

        'remove trailling white spaces
        While Not l2 = ""
            Ch = Mid(l2, Len(l2), 1)
            Select Case Ch
                Case vbCr, vbLf, vbTab
                    l2 = Mid(l2, 1, Len(l2) - 1)
                Case Else
                    Exit While
            End Select
        End While

        'Now find XML characters
        l2 = Replace(l2, "&#45;", "-")
        l2 = Replace(l2, "&#61;", "=")
        l2 = Replace(l2, "&#43;", "+")
        l2 = Replace(l2, "&#37;", "%")
        l2 = Replace(l2, "&#58;", ":")
        l2 = Replace(l2, "&lt;", "<")
        l2 = Replace(l2, "&gt;", ">")
        l2 = Replace(l2, "&quot;", """")
        l2 = Replace(l2, "&apos;", "'")
        l2 = Replace(l2, "&amp;", "&")
        Return l2
    End Function

#End Region

End Class
