Imports quadaRa.Functions


''' <summary>
''' Shrinks an HTML or script file in place and returns the percentage of characters saved. Compress
''' reads the whole file into the shared StringOut and then runs a fixed pipeline.
''' replaceLiteralStrings swaps each quoted string for a numbered placeholder and records it in
''' pLiterals. RemoveTabs, RemoveComments and CompressWhiteSpace then edit only the text outside
''' quotes, and RestoreLiteralStrings puts the strings back. The helpers take no arguments and read
''' and write StringOut and pLiterals, so they only work in that order, after Compress has loaded
''' the text and created m_StatusBar.
''' </summary>
Public Class HTMLfile

    ''' <summary>
    ''' Quoted strings removed by replaceLiteralStrings, each followed by vbCr, in placeholder
    ''' order; it is emptied at the start of every replacement pass.
    ''' </summary>
    Private Shared pLiterals As String
    ''' <summary>
    ''' The text being compressed; every step replaces it with its own output.
    ''' </summary>
    Private Shared StringOut As String
    ''' <summary>
    ''' Created and closed by Compress; replaceLiteralStrings and RestoreLiteralStrings call Reset
    ''' on it, so they need it to exist first.
    ''' </summary>
    Private Shared m_StatusBar As ProgressBar
    ''' <summary>
    ''' Returns the saving rounded to two decimal places, or 0 when the file did not shrink; when
    ''' the file can't be opened it exits before any result is set, so the caller gets the Single
    ''' default of 0.
    ''' </summary>
    Shared Function Compress(ByVal Filename As String) As Single
        Dim filenumber As Integer
        Dim Source As String
        Dim percent As Single
        Dim StLen As Integer
        Dim EndLen As Integer
        Dim difference As Integer
        ' Get free file handles
        filenumber = FreeFile()

        ' Open the file
        Try
            FileOpen(filenumber, Filename, OpenMode.Input)
        Catch ex As Exception
            Msg.ProgErr("C#003E", "Can't open file: " & Filename, MsgBoxStyle.OkOnly)
            Exit Function
        End Try

        ' Read in file
        Source = StrConv(InputString(filenumber, CInt(LOF(filenumber))), VbStrConv.None)
        FileClose(filenumber)

        ' Create status progress bar
        m_StatusBar = New ProgressBar("Compress HTML file", 0, 100)
        m_StatusBar.Show()

        ' Source stays unchanged so its length can be compared with the result afterwards.
        StringOut = Source

        'Pull out string literals
        ProgServices.DisplayStatusText = "Compressing file - Replacing literal strings..."
        ' Literals come out first so that comment markers, tabs and spaces inside quotes, such as
        ' the // in a quoted URL, are untouched by the later steps.
        replaceLiteralStrings()

        'Remove tabs
        RemoveTabs()

        ProgServices.DisplayStatusText = "Compressing file - Removing comments..."
        'Take out comments
        RemoveComments()

        'Compress white space
        ProgServices.DisplayStatusText = "Compressing file - Compressing white space..."
        CompressWhiteSpace()

        'Put string literals back in
        ProgServices.DisplayStatusText = "Compressing file - Restoring literal strings..."
        RestoreLiteralStrings()

        ProgServices.DisplayStatusText = "Compressing file - Done."


        StLen = Len(Source)
        EndLen = Len(StringOut)
        difference = StLen - EndLen
        If (difference > 0) Then
            ' Rounds the kept fraction to two places and subtracts it from 100, e.g. StLen 1000
            ' and EndLen 750 give 7500, then 75, then a result of 25.
            percent = CSng(100 - Math.Round(EndLen / StLen * 10000) / 100)
            Compress = percent
        Else
            Compress = 0.0
        End If

        ' write out result
        FileOpen(1, Filename, OpenMode.Output)
        PrintLine(1, StringOut)
        FileClose(1)

        m_StatusBar.Close()


    End Function

    ''' <summary>
    ''' Walks each line character by character, copying text outside quotes to out and collecting
    ''' each quoted run, quotes included, into literal. A double quote or an apostrophe opens a
    ''' literal, and only the same character closes it.
    ''' </summary>
    Shared Sub replaceLiteralStrings()
        Dim c As String
        Dim out As String
        Dim escapeseq As Boolean
        Dim looper As Integer
        Dim chr_ As Integer
        Dim inString_ As Boolean
        Dim StringStartChar As String
        Dim literal As String
        Dim temp As String
        pLiterals = ""
        Dim LiteralCount As Integer

        out = ""
        LiteralCount = 0
        Dim lines() As String
        ' Splitting on vbCr means no literal can contain a vbCr, which keeps pLiterals splittable
        ' into exactly one entry per literal; in CRLF text each later line begins with its vbLf.
        lines = Split(StringOut, vbCr)

        For looper = 0 To UBound(lines)
            chr_ = 1
            temp = lines(looper)
            inString_ = False
            While chr_ <= Len(lines(looper))
                c = Mid(temp, chr_, 1)
                If Not inString_ Then
                    If c = """" Or c = "'" Then ' Start of string found
                        inString_ = True
                        escapeseq = False
                        StringStartChar = c
                        literal = c
                    Else
                        out = out & c
                    End If
                Else ' In a String
                    ' A literal still open at the last character of a line closes there and keeps
                    ' that character, so an apostrophe in plain text protects the rest of its
                    ' line. Example: a = "x\"y"; becomes a = __1__; and "x\"y" is stored.
                    If ((c = StringStartChar Or chr_ = Len(lines(looper))) And Not escapeseq) Then ' End of string
                        inString_ = False
                        If (c = StringStartChar) Then
                            literal = literal & StringStartChar
                        Else
                            literal = literal & c
                        End If
                        LiteralCount = LiteralCount + 1
                        ' Placeholders are __1__, __2__ and so on; the double underscores keep
                        ' __1__ from matching inside __11__.
                        out = out & "__" & Trim(Str(LiteralCount)) & "__"
                        pLiterals = pLiterals & literal & vbCr
                    Else
                        ' A backslash escapes only the next character, so \" stays inside the
                        ' literal while \\" still ends it.
                        If c = "\" And Not escapeseq Then
                            escapeseq = True
                        Else
                            escapeseq = False
                        End If
                        literal = literal & c
                    End If
                End If
                chr_ = chr_ + 1
            End While
            If inString_ Then
                LiteralCount = LiteralCount + 1
                out = out & "__" & Trim(Str(LiteralCount)) & "__"
                pLiterals = pLiterals & literal & vbCr
            End If
            m_StatusBar.Reset("Compressing file - Replacing literal strings -" & _
                Str(looper) & " of" & Str(UBound(lines)), looper, 0, UBound(lines))
            out = out & vbCr
        Next
        StringOut = out
    End Sub
    Shared Sub RemoveComments()
        Dim ptr1 As Integer
        Dim thechar As String
        Dim lines() As String
        Dim newstr As String
        Dim pos As Integer
        lines = Split(StringOut, vbCr)
        newstr = ""
        ptr1 = 0
        While ptr1 <= UBound(lines)
            thechar = lines(ptr1)
            'Look for "//" and remove
            pos = InStr(1, thechar, "// ")
            ' A line is dropped whole when its first "// " starts at position 2, which in CRLF
            ' text is just after the leading vbLf. Lines containing "hiding" in any case are kept.
            If (pos = 2 And InStr(1, LCase(thechar), "hiding") = 0) Then
                thechar = ""
            End If
            ' Only " // " with a space before it cuts the line, so a // directly after code is
            ' kept.
            pos = InStr(1, thechar, " // ")
            If (pos > 0) Then
                thechar = Mid(thechar, 1, pos - 1)
            End If
            newstr = newstr & thechar & vbCr
            ptr1 = ptr1 + 1
        End While
        'Look for "/*" and "*/"
        lines = Split(newstr, "*/")
        newstr = ""
        ptr1 = 0
        While ptr1 <= UBound(lines)
            thechar = lines(ptr1)
            'Look for "/*" and remove
            pos = InStr(1, thechar, "/*")
            If (pos > 0) Then
                thechar = Mid(thechar, 1, pos - 1)
            End If
            newstr = newstr & thechar
            ptr1 = ptr1 + 1
        End While
        StringOut = newstr
    End Sub

    ''' <summary>
    ''' Each tab becomes one space, then a single space directly after a CR is removed; further
    ''' leading spaces are collapsed by CompressWhiteSpace.
    ''' </summary>
    Shared Sub RemoveTabs()
        StringOut = Replace(StringOut, vbTab, " ")
        StringOut = Replace(StringOut, vbCr & " ", vbCr)
    End Sub

    ''' <summary>
    ''' Applies a table of 33 search and replace pairs in index order. Line feeds become spaces,
    ''' runs of spaces collapse, spaces around operators and brackets go, and CRs after {,
    ''' }, &gt; and ; are joined up. Placeholders contain no characters from the table, so literals
    ''' stay intact. Example: a = b ;, followed by CRLF, becomes a=b ; because no pair matches " ;".
    ''' </summary>
    Shared Sub CompressWhiteSpace()
        Dim ptr1 As Integer
        Dim loopswitch As Boolean
        Dim strlen As Integer
        Dim searchfor(32) As String
        Dim replacewith(32) As String
        Dim loop1 As Integer
        searchfor(0) = vbTab
        replacewith(0) = " "
        searchfor(1) = "  "
        replacewith(1) = " "
        searchfor(2) = vbLf
        replacewith(2) = " "
        searchfor(3) = " +"
        replacewith(3) = "+"
        searchfor(4) = " -"
        replacewith(4) = "-"
        searchfor(5) = " *"
        replacewith(5) = "*"
        searchfor(6) = " /"
        replacewith(6) = "/"
        searchfor(7) = " ="
        replacewith(7) = "="
        searchfor(8) = " =="
        replacewith(8) = "=="
        searchfor(9) = " ("
        replacewith(9) = "("
        searchfor(10) = " )"
        replacewith(10) = ")"
        searchfor(11) = " {"
        replacewith(11) = "{"
        searchfor(12) = " }"
        replacewith(12) = "}"
        searchfor(13) = "+ "
        replacewith(13) = "+"
        searchfor(14) = "- "
        replacewith(14) = "-"
        searchfor(15) = "* "
        replacewith(15) = "*"
        searchfor(16) = "/ "
        replacewith(16) = "/"
        searchfor(17) = "= "
        replacewith(17) = "="
        searchfor(18) = "== "
        replacewith(18) = "=="
        searchfor(19) = "( "
        replacewith(19) = "("
        searchfor(20) = ") "
        replacewith(20) = ")"
        searchfor(21) = "{ "
        replacewith(21) = "{"
        searchfor(22) = "} "
        replacewith(22) = "}"
        searchfor(23) = "> "
        replacewith(23) = "> "
        searchfor(24) = " <"
        replacewith(24) = " <"
        searchfor(25) = vbCr & " "
        replacewith(25) = vbCr
        searchfor(26) = " " & vbCr
        replacewith(26) = vbCr
        searchfor(27) = "{" & vbCr
        replacewith(27) = "{"
        searchfor(28) = "}" & vbCr
        replacewith(28) = "}"
        searchfor(29) = ">" & vbCr
        replacewith(29) = ">"
        searchfor(30) = ";" & vbCr
        replacewith(30) = ";"
        searchfor(31) = vbCr & vbCr
        replacewith(31) = vbCr
        searchfor(32) = "; "
        replacewith(32) = ";"
        ' The whole table runs twice because a later pair, such as joining a line after ;, can
        ' create a match for an earlier pair such as a double space.
        For loop1 = 0 To 1
            ptr1 = 0
            While ptr1 <= UBound(replacewith)
                loopswitch = True
                ' No replacement is longer than its search string, so each Replace either
                ' shrinks the text or leaves its length unchanged; this loop stops once nothing
                ' more matches.
                While (loopswitch = True)
                    ' Keeps the space in "- -" and "+ +" so they do not become -- or ++.
                    If ptr1 = 3 Then
                        StringOut = Replace(Replace(StringOut, "- -", "-" & vbNullChar & "-"), "- -", "-" & vbNullChar & "-")
                        StringOut = Replace(Replace(StringOut, "+ +", "+" & vbNullChar & "+"), "+ +", "+" & vbNullChar & "+")
                    End If
                    strlen = Len(StringOut)
                    StringOut = Replace(StringOut, searchfor(ptr1), replacewith(ptr1))
                    If (strlen = Len(StringOut)) Then loopswitch = False
                End While
                ptr1 = ptr1 + 1
            End While
        Next loop1
        StringOut = Replace(StringOut, vbNullChar, " ")
    End Sub

    ''' <summary>
    ''' Puts the literals back by index: entry i of pLiterals replaces placeholder __i+1__. The
    ''' empty last entry produced by the trailing vbCr looks for a number replaceLiteralStrings
    ''' never issued.
    ''' </summary>
    Shared Sub RestoreLiteralStrings()
        Dim Index As Integer
        Dim lines() As String
        Index = 0
        lines = Split(pLiterals, vbCr)
        While Index <= UBound(lines)
            m_StatusBar.Reset("Compressing file - Restoring literal strings -" & _
                Str(Index) & " of" & Str(UBound(lines)), Index, 0, UBound(lines))
            ' Start 1 and count 1 replace only the first occurrence of the placeholder.
            StringOut = Replace(StringOut, "__" & Trim(Str(Index + 1)) & "__", lines(Index), 1, 1)
            Index = Index + 1
        End While
    End Sub

    Shared Sub CombineLiteralStrings()
        Dim lineNum As Short
        lineNum = 0
    End Sub

End Class
