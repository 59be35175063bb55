Namespace Functions
''' <summary>
''' Shared text helpers that take a string and return a new one; nothing is kept between calls.
''' </summary>
Public Class Chars

    ''' <summary>
    ''' Escapes XML-special characters and several punctuation marks as entities, e.g. "a-b&lt;c"
    ''' becomes "a&amp;#45;b&amp;lt;c"; FromXML undoes these replacements.
    ''' </summary>
    Public Shared Function ToXML(ByRef line As String) As String
        Dim workline As String = line
        ' "&" must be replaced first, or the "&" in each entity added below would be escaped
        ' again.
        workline = Replace(workline, "&", "&amp;")
        workline = Replace(workline, "<", "&lt;")
        workline = Replace(workline, ">", "&gt;")
        workline = Replace(workline, """", "&quot;")
        workline = Replace(workline, "'", "&apos;")
        workline = Replace(workline, "-", "&#45;")
        workline = Replace(workline, "=", "&#61;")
        workline = Replace(workline, "+", "&#43;")
        workline = Replace(workline, "%", "&#37;")
        workline = Replace(workline, ":", "&#58;")
        Return workline
    End Function

    ''' <summary>
    ''' Strips surrounding whitespace, then decodes the entities ToXML writes, so a round trip
    ''' through both loses leading and trailing whitespace.
    ''' </summary>
    Public Shared Function FromXML(ByRef line As String) As String
        Dim firstChar As String
        Dim Result As String

        Result = Trim(line)
        ' Trim removes only spaces, so leading carriage returns, line feeds and tabs are peeled
        ' off one character at a time here.
        While Result <> ""
            firstChar = Mid(Result, 1, 1)
            Select Case firstChar
                Case Chr(13), Chr(10), Chr(9), Chr(32)
                    Result = Mid(Result, 2)
                Case Else
                    Exit While
            End Select
        End While

        While Result <> ""
            firstChar = Mid(Result, Len(Result), 1)
            Select Case firstChar
                Case Chr(13), Chr(10), Chr(9), Chr(32)
                    Result = Mid(Result, 1, Len(Result) - 1)
                Case Else
                    Exit While
            End Select
        End While

        Result = Replace(Result, "&#45;", "-")
        Result = Replace(Result, "&#61;", "=")
        Result = Replace(Result, "&#43;", "+")
        Result = Replace(Result, "&#37;", "%")
        Result = Replace(Result, "&#58;", ":")
        Result = Replace(Result, "&lt;", "<")
        Result = Replace(Result, "&gt;", ">")
        Result = Replace(Result, "&quot;", """")
        Result = Replace(Result, "&apos;", "'")
        ' "&amp;" is decoded last so that "&amp;lt;" yields "&lt;", not "<".
        Result = Replace(Result, "&amp;", "&")
        Return Result
    End Function

    ''' <summary>
    ''' Numbers CRLF-separated lines as "0001:", "0002:" and so on; bare line feeds don't split
    ''' lines.
    ''' </summary>
    Public Shared Function AddLineNumbers(ByVal Text As String) As String
        Dim Result As String
        Dim pos As Integer
        Dim lineno As Integer
        lineno = 1
        Result = ""
        pos = InStr(Text, vbCrLf, CompareMethod.Text)
        ' Text without any CRLF is returned unchanged, with no number.
        If pos = 0 Then Return Text
        While pos > 0
            Result = Result & Format(lineno, "0000") & ":" _
                                  & Mid(Text, 1, pos - 1) & vbCrLf
            Text = Mid(Text, pos + Len(vbCrLf))
            pos = InStr(Text, vbCrLf, CompareMethod.Text)
            lineno += 1
        End While
        Return Result & Format(lineno, "0000") & ":" & Text
    End Function

    ''' <summary>
    ''' Removes every span from StartChar through the next EndChar, e.g. ("a&lt;b&gt;c&lt;d&gt;e",
    ''' "&lt;", "&gt;") gives "ace"; a StartChar with no EndChar after it stops the loop and the
    ''' rest is kept.
    ''' </summary>
    Public Shared Function RemoveSection(ByVal Text As String, _
                                         ByVal StartChar As String, _
                                         ByVal EndChar As String) As String
        Dim tmp As String = Text
        Dim StartPos As Integer = InStr(tmp, StartChar)
        While StartPos > 0
            Dim EndPos As Integer = InStr(StartPos, tmp, EndChar)
            If EndPos > 0 Then
                ' The cut resumes right after EndPos, so only EndChar's first character is removed
                ' with the section.
                tmp = Mid(tmp, 1, StartPos - 1) & Mid(tmp, EndPos + 1)
                StartPos = InStr(StartPos, tmp, StartChar)
            Else
                StartPos = 0
            End If
        End While
        Return tmp
    End Function

End Class
End Namespace
