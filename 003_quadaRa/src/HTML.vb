''' <summary>
''' Builds HTML fragments as strings and answers questions about page files. WriteHead opens a page
''' with its head, body tag and heading, and WriteTail closes it; the tail's "go to top" link
''' targets the top12345 anchor that WriteHead writes. Line accumulates text by putting CRLF before
''' each addition, so every multi-line result starts with a CRLF. StringToHTML and HTMLtoString
''' escape and unescape text. ValidWebPage, FullURL and GetPageTitle resolve page names against a
''' base directory and inspect the files on disk.
''' </summary>
Public Class HTML

    ''' <summary>
    ''' pageTitle, when not empty, replaces Title in the title tag only; the h2 heading always shows
    ''' Title. BackColour is written after a #, so it is passed without one.
    ''' </summary>
    Shared Function WriteHead(ByVal Title As String, ByVal frame As String, _
    ByVal BaseDir As String, ByVal BackgroundImage As String, _
    ByVal BackColour As String, Optional ByRef pageTitle As String = "") As String
        Dim txt As String
        txt = ""
        Line(txt, "<html>")
        Line(txt, "<head>")
        Line(txt, "<meta http-equiv=" & Chr(34) & "Content-Type" & Chr(34))
        Line(txt, "content=" & Chr(34) & "text/html; charset=iso-8859-1" & Chr(34) & ">")
        If pageTitle <> "" Then
            Line(txt, "<title>" & pageTitle & "</title>")
        End If
        If pageTitle = "" Then
            Line(txt, "<title>" & Title & "</title>")
        End If
        If frame <> "" Then
            Line(txt, "<base target=" & Chr(34) & frame & Chr(34) & ">")
        End If
        Line(txt, "</head>")
        If BackgroundImage <> "" Then
            ' The background path is first passed with BaseDir through URL.ToRelAddr, and the
            ' result through URL.ConvertBackSlash.
            Line(txt, "<body bgColor='#" & BackColour & "' background='" & quadaRa.Functions.URL.ConvertBackSlash(quadaRa.Functions.URL.ToRelAddr(BackgroundImage, BaseDir)) & "'>")
        Else
            Line(txt, "<body bgColor='#" & BackColour & "'>")
        End If
        Line(txt, "<h2><a name=" & Chr(34) & "top12345" & Chr(34) & "></a>" & Title & "</h2>")
        Line(txt, "")
        WriteHead = txt
    End Function
    Shared Sub Line(ByRef Text As String, ByVal newtext As String)
        ' CRLF goes before the new text, so the result ends without a line break and Line(txt, "")
        ' adds a blank line.
        Text = Text & vbCrLf & newtext
    End Sub
    Shared Function WriteFrameHead(ByRef Filename As String, ByRef Title As String, ByRef frame As String) As String
        Dim txt As String
        txt = ""
        Line(txt, "<html>")
        Line(txt, "<head>")
        Line(txt, "<meta http-equiv=" & Chr(34) & "Content-Type" & Chr(34))
        Line(txt, "content=" & Chr(34) & "text/html; charset=iso-8859-1" & Chr(34) & ">")

        Line(txt, "<title>" & Title & "</title>")
        ' With no frame given, a bare base tag is still written.
        If frame = "" Then
            Line(txt, "<base>")
        Else
            Line(txt, "<base target=" & Chr(34) & frame & Chr(34) & ">")
        End If
        Line(txt, "</head>")
        WriteFrameHead = txt
    End Function
    Shared Function WriteTail(ByVal LastLine As String) As String
        Dim txt As String
        txt = ""
        ' target _self keeps the jump inside the current frame.
        Line(txt, "<p><a href=" & Chr(34) & "#top12345" & Chr(34) & " target=" & Chr(34) & "_self" & Chr(34) & "><strong>go to top of page</strong></a></p>")
        Line(txt, "<hr><p><small><strong>" & LastLine & "</small></p>")
        Line(txt, "</body>")
        Line(txt, "</html>")
        WriteTail = txt
    End Function
    Shared Function Link(ByRef Page As String, ByRef text As String) As String
        ' An empty Page yields the bare text, so callers can pass an empty page to get unlinked
        ' text.
        If Page = "" Then
            Link = text
        Else
            Link = "<a href=" & Chr(34) & Page & Chr(34) & ">" & text & "</a>"
        End If
    End Function
    Shared Function Anchor(ByRef text As String) As String
        Anchor = "<a name=" & Chr(34) & text & Chr(34) & "></a>"
    End Function
    Shared Function StringToHTML(ByRef line As String) As String
        Dim text As String
        text = line
        ' The ampersand is replaced first so that the entities added next are not escaped again.
        ' Example: <a&b> becomes &lt;a&amp;b&gt;.
        text = Replace(text, "&", "&amp;")
        text = Replace(text, """", "&quot;")
        text = Replace(text, "<", "&lt;")
        text = Replace(text, ">", "&gt;")
        ' Only CRLF pairs become <br/>; a lone CR or LF is left as it is.
        text = Replace(text, vbCrLf, "<br/>")
        ' An empty result becomes &nbsp;, so the output never ends up as empty markup.
        If text = "" Then
            text = "&nbsp;"
        End If
        StringToHTML = text
    End Function
    Shared Function HTMLtoString(ByRef line As String) As String
        Dim text As String
        text = line
        text = Replace(text, "&quot;", """")
        text = Replace(text, "&lt;", "<")
        text = Replace(text, "&gt;", ">")
        text = Replace(text, "<br/>", vbCrLf)
        ' &amp; is decoded last so that text such as &amp;lt; comes back as &lt; rather than <.
        text = Replace(text, "&amp;", "&")

        HTMLtoString = text
    End Function
    ''' <summary>
    ''' Returns an empty string for a usable local page, otherwise a short reason. Any #fragment is
    ''' dropped before checking.
    ''' </summary>
    Shared Function ValidWebPage(ByVal WebPage As String, ByVal BaseDir As String) As String
        Dim pos As Integer
        If WebPage = "" Then
            Return ("No web page defined")
        End If
        ' The .htm# search doesn't match .html#, so the two cases are handled separately. Example:
        ' a.htm#x has pos 2, and Mid(1, 5) keeps a.htm.
        pos = InStr(1, LCase(WebPage), ".htm#", CompareMethod.Text)
        If pos > 0 Then
            WebPage = Mid(WebPage, 1, pos + 3)
        End If
        pos = InStr(1, LCase(WebPage), ".html#", CompareMethod.Text)
        If pos > 0 Then
            WebPage = Mid(WebPage, 1, pos + 4)
        End If

        If WebPage <> "" Then
            Dim URL As String
            URL = FullURL(WebPage, BaseDir)
            ' FullURL returns the page unchanged for http, https, ftp and mailto addresses, and
            ' also whenever BaseDir is empty.
            If URL = WebPage Then 'External file
                Return "External reference"
            End If
            ' An error raised by Dir, for example on a malformed path, jumps to FILEERROR and
            ' reports an invalid page.
            On Error GoTo FILEERROR
            If Dir(URL) = "" Then Return ("Invalid web page")
            If InStr(1, WebPage, " ", CompareMethod.Text) > 0 Then Return ("Unsafe")
            ValidWebPage = ""
        Else
            Return ("")
        End If


        Exit Function
FILEERROR:
        ValidWebPage = "Invalid web page"
    End Function
    ''' <summary>
    ''' BaseDir is joined with no separator, so it must already end in one, as in C:\site\ joined
    ''' with a.htm. The scheme tests are case-insensitive and count only at the start of WebPage.
    ''' </summary>
    Shared Function FullURL(ByVal WebPage As String, ByVal BaseDir As String) As String
        Dim URL As String
        URL = BaseDir & WebPage
        If InStr(1, LCase(WebPage), "http:", CompareMethod.Text) = 1 Then
            URL = WebPage
        End If
        If InStr(1, LCase(WebPage), "https:", CompareMethod.Text) = 1 Then
            URL = WebPage
        End If
        If InStr(1, LCase(WebPage), "ftp:", CompareMethod.Text) = 1 Then
            URL = WebPage
        End If
        If InStr(1, LCase(WebPage), "mailto:", CompareMethod.Text) = 1 Then
            URL = WebPage
        End If

        FullURL = URL
    End Function
    ''' <summary>
    ''' Returns the trimmed text of the first non-empty title in an .htm or .html file. A path
    ''' without .htm comes back with forward slashes, and the fragment-free file name is returned
    ''' when no title text is found.
    ''' </summary>
    Shared Function GetPageTitle(ByRef URLin As String) As String
        Dim FileNum As Integer
        Dim Title As String
        Dim line As String
        Dim pos As Integer
        Dim found As Integer
        Dim filename As String
        FileNum = FreeFile()
        filename = URLin

        pos = InStr(1, LCase(filename), ".htm#", CompareMethod.Text)
        If pos > 0 Then
            filename = Mid(filename, 1, pos + 3)
        End If
        pos = InStr(1, LCase(filename), ".html#", CompareMethod.Text)
        If pos > 0 Then
            filename = Mid(filename, 1, pos + 4)
        End If
        If Dir(filename) = "" Then
            Return ("File does not exist " & URLin)
        End If
        If InStr(1, LCase(filename), ".htm", CompareMethod.Text) = 0 Then
            Return (Replace(filename, "\", "/", 1, -1, CompareMethod.Text))
        End If

        Try
            FileOpen(FileNum, filename, OpenMode.Input)
        Catch ex As Exception
            Title = "Unable to Open file " & ex.Message
            Return Title
        End Try
        ' pos works as a state flag: -9999 means no <title> has been seen yet, a positive value is
        ' the tag's column on the current line, and -6 means a later line of title text.
        pos = -9999
        While EOF(FileNum) = False
            line = LineInput(FileNum)
            If pos < -99 Then
                found = InStr(1, LCase(line), "<title>", CompareMethod.Text)
                If found > 0 Then
                    pos = found
                End If
            End If
            If pos > -90 Then
                ' Skips the seven characters of <title>; with pos at -6, Mid(line, 1) keeps the
                ' whole line. Example: for "  <title>Home</title>", pos 3 gives Home</title>,
                ' which is cut to Home.
                line = Mid(line, pos + 7)
                pos = -6 'Flag that this is title text
                ' An empty remainder, as when <title> ends its line, moves on to read the title
                ' from the next line.
                If line <> "" Then
                    found = InStr(1, LCase(line), "</title>", CompareMethod.Text)
                    If found > 0 Then
                        line = Mid(line, 1, found - 1)
                    End If
                    line = RemoveNonAlphaNumChars(line)
                    line = Trim(line)
                    ' A title that is empty after cleaning ends the search, and the file name is
                    ' returned.
                    If line = "" Then Exit While
                    Title = line


                    FileClose(FileNum)
                    Return Title
                End If
            End If
        End While
        FileClose(FileNum)
        GetPageTitle = filename
    End Function
    ''' <summary>
    ''' Keeps only printable ASCII, codes 32 to 126, so punctuation and spaces stay while tabs and
    ''' accented letters are dropped.
    ''' </summary>
    Shared Function RemoveNonAlphaNumChars(ByVal line As String) As String
        Dim c As String
        Dim newline As String
        Dim i As Integer
        Dim charCode As Integer

        newline = ""
        For i = 1 To Len(line)
            c = Mid(line, i, 1)
            charCode = Asc(c)
            If charCode < 32 Then charCode = 0
            If charCode > 126 Then charCode = 0
            If charCode > 0 Then
                newline = newline & Mid(line, i, 1)
            End If
        Next

        RemoveNonAlphaNumChars = newline
    End Function
    ''' <summary>
    ''' Returns only the opening frameset tag. The first frame is sized by BorderHeight in pixels,
    ''' or in percent when BorderPix is False, and the second takes the rest. Example: rows True,
    ''' 20, BorderPix False, FrameBorder False and FrameSpacing 0 give &lt;frameset rows="20%,*"
    ''' frameborder="0" framespacing="0"&gt;.
    ''' </summary>
    Shared Function WriteFrameSet(ByRef rows As Boolean, ByRef BorderHeight As Integer, _
    ByRef BorderPix As Boolean, ByRef FrameBorder As Boolean, ByRef FrameSpacing As Integer, _
    ByRef OnLoad As String) As String   ' returns the HTML to write the frameset  start part
        Dim txt As String
        txt = "<frameset"
        If rows = True Then
            ' Str puts a leading space before positive numbers, which Trim removes.
            txt = txt & " rows=" & Chr(34) & Trim(Str(BorderHeight))
        Else
            txt = txt & " cols=" & Chr(34) & Trim(Str(BorderHeight))
        End If
        If BorderPix Then
            txt = txt & ",*" & Chr(34)
        Else
            txt = txt & "%,*" & Chr(34)
        End If
        If FrameBorder Then
            txt = txt & " frameborder=" & Chr(34) & "1" & Chr(34)
        Else
            txt = txt & " frameborder=" & Chr(34) & "0" & Chr(34)
        End If
        txt = txt & " framespacing=" & Chr(34) & Trim(Str(FrameSpacing)) & Chr(34)
        If OnLoad <> "" Then
            txt = txt & " onload=" & Chr(34) & OnLoad & Chr(34)
        End If
        txt = txt & ">"
        WriteFrameSet = txt
    End Function

    Shared Function WriteFrame(ByRef Name As String, ByRef resize As Boolean, ByRef scrolling As String, _
    ByRef Target As String, ByRef htmlpage As String) As String
        Dim txt As String
        txt = "<frame name=" & Chr(34) & Name & Chr(34)
        txt = txt & " scrolling=" & Chr(34) & scrolling & Chr(34)
        ' resize chooses between the noresize and resize keywords, each padded with spaces.
        If Not resize Then
            txt = txt & " noresize "
        Else
            txt = txt & " resize "
        End If
        ' Name, scrolling, Target and htmlpage are written as given, without escaping.
        txt = txt & " target=" & Chr(34) & Target & Chr(34)
        txt = txt & " src=" & Chr(34) & htmlpage & Chr(34)
        txt = txt & ">"
        WriteFrame = txt
    End Function
End Class
