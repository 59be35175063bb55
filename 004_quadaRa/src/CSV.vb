''' cSVTools Functions


Public Class CSV

  ''' <summary>
  ''' Raised by NextItem when a quoted item has no closing quote in the text so far; a handler
  ''' supplies the next physical line through the argument's NewLine.
  ''' </summary>
  Public Event ItemSpansLine(ByVal e As CSVItemSpansLineArg)

  ''' <summary>
  ''' InitLine keeps the untouched input for error reports, while m_Line is consumed item by item.
  ''' </summary>
  Private InitLine As String = ""
  Private m_Line As String = ""
  Private m_err As String = ""
  ''' <summary>
  ''' ErrNo holds the 1-based item number of the first failed conversion on the line (0 means none)
  ''' and m_err its text; later failures on the same line are not recorded.
  ''' </summary>
  Private ErrNo As Integer = 0
  Private ItemNo As Integer = 0

#Region " Properties "

  Private mSeparator As String = ","
  Public Property Separator() As String
    Get
      Return mSeparator
    End Get
    Set(ByVal Value As String)
      ' Exactly one character is accepted, because the parser steps over the separator as a single
      ' character.
      If Value.Length = 1 Then
        mSeparator = Value
        Exit Property
      End If
      Throw New System.Exception("Invalid CSV Separator - must be of length 1")
    End Set
  End Property

  ''' <summary>
  ''' True once every item has been read, since each read trims and shortens m_Line.
  ''' </summary>
  Public ReadOnly Property isEmpty() As Boolean
    Get
      Return (m_Line = "")
    End Get
  End Property
#End Region

#Region " Shared Encoding functions "

  Overloads Shared Function CodeString(ByVal value As String) As String
    Return CodeString(value, ",")
  End Function

  Overloads Shared Function CodeString(ByVal value As String, ByVal mSeparator As String) As String

    Dim p As Integer
    Dim DoubleQuoted As Integer
    Dim temp As String
    Dim Quoted As Integer

    temp = value
    DoubleQuoted = 0

    ' Each quote is doubled, and the search resumes at p + 2 to skip the pair just written.
    p = InStr(1, temp, """", CompareMethod.Text)
    While p > 0
      temp = Mid(temp, 1, p - 1) & """" & """" & Mid(temp, p + 1)
      p = InStr(p + 2, temp, """", CompareMethod.Text)
      DoubleQuoted = 1
    End While

    ' hard code the carriage return LINEfeed to "~~"   to allow
    ' csv files to be created that can be imported to spreadsheets which
    ' have problems with ";;"

    Quoted = InStr(1, temp, mSeparator, CompareMethod.Text)
    ' The item is wrapped in quotes if it held a quote or the separator, and line breaks become ~~
    ' so a record stays on one physical line; NextItem turns ~~ back into a line break. Example:
    ' a,b gives "a,b" followed by the separator.
    If Quoted + DoubleQuoted > 0 Then
      temp = """" & temp & """"
    End If
    Return Replace(temp, vbCrLf, "~~") & mSeparator
  End Function

  Shared Function CodeHTML(ByVal value As String) As String
    Return CodeString(quadaRa.Functions.Chars.ToXML(value), ",")
  End Function

  Overloads Shared Function CodeBoolean(ByVal value As Boolean) As String
    Return CodeBoolean(value, ",")
  End Function

  Overloads Shared Function CodeBoolean(ByVal value As Boolean, ByVal mSeparator As String) As String
    If value Then Return "T" & mSeparator
    Return "F" & mSeparator
  End Function

  Overloads Shared Function CodeInteger(ByVal value As Integer) As String
    Return CodeInteger(value, ",")
  End Function

  Overloads Shared Function CodeInteger(ByVal value As Integer, ByVal mSeparator As String) As String
    ' Str$ puts a leading space before non-negative numbers, so 5 gives " 5,"; NextItem trims it
    ' on reading.
    Return Str$(value) & mSeparator
  End Function


  Overloads Shared Function CodeDate(ByVal value As Date) As String
    Return CodeDate(value, ",")
  End Function

  Overloads Shared Function CodeDate(ByVal value As Date, ByVal mSeparator As String) As String
    Dim ss As String
    ss = CStr(value)
    Return ss & mSeparator
  End Function


  Overloads Shared Function CodeSingle(ByVal value As Single) As String
    Return CodeSingle(value, ",")
  End Function

  Overloads Shared Function CodeSingle(ByVal value As Single, ByVal mSeparator As String) As String
    Return Str$(value) & mSeparator
  End Function

  Overloads Shared Function CodeColour(ByVal value As System.Drawing.Color) As String
    Return CodeColour(value, ",")
  End Function

  Overloads Shared Function CodeColour(ByVal value As System.Drawing.Color, ByVal mSeparator As String) As String
    ' Written as the OLE colour integer so GetColour can rebuild it with FromOle.
    Return Str$(System.Drawing.ColorTranslator.ToOle(value)) & mSeparator
  End Function


#End Region

#Region " Constructors "
  Sub New()
    NewLine("")
  End Sub

  Sub New(ByVal value As String)
    NewLine(value)
  End Sub

#End Region

#Region " Methods "

  Sub NewLine(ByVal Line As String)
    ' An error left from the previous line is reported before the counters are reset, so it is not
    ' lost.
    ErrMsg()
    InitLine = Line
    m_Line = Line
    m_err = ""
    ErrNo = 0
    ItemNo = 0
  End Sub

  'String 
  Function GetString() As String
    Return (NextItem(m_Line))
  End Function

  'Date 
  Function GetDate() As Date
    Dim w As String
    w = NextItem(m_Line)
    Try
      ' An item that is empty or not a date yields dtDate.UnknownDate and records no error.
      GetDate = CDate(w)
    Catch
      GetDate = quadaRa.dtDate.UnknownDate()
    End Try
  End Function

  'XML String 
  Function GetHTML() As String
    Dim w As String
    w = NextItem(m_Line)
    Return quadaRa.Functions.Chars.FromXML(w)
  End Function

  ' Boolean
  Function GetBoolean() As Boolean
    Dim w As String
    w = NextItem(m_Line)
    ' Accepts what CodeBoolean writes and common spellings; empty reads as False. Any other text
    ' leaves the result False and records an error.
    Select Case w
      Case "True" : GetBoolean = True
      Case "False" : GetBoolean = False
      Case "T" : GetBoolean = True
      Case "F" : GetBoolean = False
      Case "1" : GetBoolean = True
      Case "0" : GetBoolean = False
      Case "" : GetBoolean = False
      Case Else
        If ErrNo = 0 Then
          m_err = "CSV Error reading Boolean value (" & w & ")"
          ErrNo = ItemNo
        End If
    End Select
  End Function

  'Integer 
  Function GetInteger() As Integer
    Dim w As String
    GetInteger = 0
    w = NextItem(m_Line)
    ' An empty item, including one read past the end of the line, returns 0 with no error.
    If w = "" Then Exit Function
    Try
      GetInteger = CInt(w)
    Catch
      If ErrNo = 0 Then
        m_err = "CSV Error reading Integer value (" & w & ")"
        ErrNo = ItemNo
      End If
    End Try
  End Function

  'Long Integer 
  Function GetLong() As Long
    Dim w As String
    GetLong = 0
    w = NextItem(m_Line)
    If w = "" Then Exit Function
    Try
      GetLong = CLng(w)
    Catch
      If ErrNo = 0 Then
        m_err = "CSV Error reading Integer value (" & w & ")"
        ErrNo = ItemNo
      End If
    End Try
  End Function


  Function GetColour() As System.Drawing.Color
    Dim w As String
    Dim ColourOle As Integer = 0
    w = NextItem(m_Line)
    ' Empty items give Black; a failed conversion leaves ColourOle at 0 before FromOle.
    If w = "" Then Return System.Drawing.Color.Black
    Try
      ColourOle = CInt(w)
    Catch
      If ErrNo = 0 Then
        m_err = "CSV Error reading Colour value (" & w & ")"
        ErrNo = ItemNo
      End If
    End Try
    Return System.Drawing.ColorTranslator.FromOle(ColourOle)
  End Function

  'Single 
  Function GetSingle() As Single
    Dim w As String
    Dim s As Single = 0.0
    w = NextItem(m_Line)
    If w = "" Then Return s
    Try
      ' Read with the invariant culture, as CodeSingle's Str$ writes. On a failed conversion the
      ' result is never assigned, so the function returns 0.
      GetSingle = Single.Parse(w, System.Globalization.CultureInfo.InvariantCulture)
    Catch
      If ErrNo = 0 Then
        m_err = "CSV Error reading Single real value (" & w & ")"
        ErrNo = ItemNo
      End If
    End Try
  End Function


  Sub ErrMsg()
    If ErrNo = 0 Then Exit Sub
    ' Shows the recorded error with the whole original line and item number, then clears it so it
    ' is shown once.
    quadaRa.Functions.Msg.ProgMsg("CSV Error", "Error reading CSV input" & vbCrLf & "Error:" & m_err & vbCrLf & "Line :" & InitLine & vbCrLf & "Item :" & Str$(ErrNo), MsgBoxStyle.OKOnly)
    ErrNo = 0
    m_err = ""
  End Sub

  Private Function NextItem(ByRef line As String) As String
    Dim Quoted As Boolean
    Dim Done As Boolean
    Dim w As String
    Dim Delimiter As String = """"
    Dim p As Integer
    ' ItemNo counts every call, even past the end, so it matches the position of the item just
    ' read.
    ItemNo = ItemNo + 1
    line = Trim$(line)
    If Len(line) = 0 Then
      NextItem = ""
      Exit Function
    End If
    w = ""
    ' A leading quote marks a quoted item; the opening quote is dropped and the loop scans for the
    ' closing one.
    Quoted = (Mid$(line, 1, 1) = Delimiter)
    If Quoted Then line = Mid$(line, 2)
    Done = False
    While Not Done
      If Quoted Then
        p = InStr(1, line, Delimiter, CompareMethod.Text)
        While p = 0
          ' we are still reading the line
          Dim e As New CSVItemSpansLineArg
          RaiseEvent ItemSpansLine(e)
          Windows.Forms.Application.DoEvents() 'Allow others to update and allow the user to stop processing.
          ' A handler that set NewLine extends the item: the pieces are joined with a line break
          ' and the quote search repeats on the longer text.
          If (e.NewLineAdded) Then
            ' this gives another line to process
            line = line & vbCrLf & e.NewLine
            p = InStr(1, line, Delimiter, CompareMethod.Text)
          Else
            quadaRa.Functions.Msg.ProgErr("C#001E", " Invalid CSV file - miss matched quotes", MsgBoxStyle.OKOnly)
            Done = True
            ' A p past the end sends control to the last branch below, which takes all remaining
            ' text as the item and empties the line.
            p = Len(line) + 1
          End If
          e = Nothing
        End While
        ' A quote as the very last character closes the item and ends the line.
        If p = Len(line) Then
          w = w & Mid$(line, 1, p - 1)
          line = ""
          Done = True
        ElseIf Mid$(line, p + 1, 1) = Delimiter Then
          w = w & Mid$(line, 1, p)
          line = Mid$(line, p + 2)
        Else
          ' A single quote closes the item; after it only spaces and the separator are expected.
          w = w & Mid$(line, 1, p - 1)
          line = Mid$(line, p + 1)
          line = Trim$(line)
          If Len(line) > 0 Then
            If Mid$(line, 1, 1) = mSeparator Then
              line = Mid$(line, 2)
            Else
              quadaRa.Functions.Msg.ProgErr("C#002E", "Invalid CSV file - missing comma", MsgBoxStyle.OKOnly)
            End If
          End If
          Done = True
        End If
      Else
        Done = True
        ' Unquoted items run to the next separator, or to the end of the line if there is none.
        p = InStr(1, line, mSeparator, CompareMethod.Text)
        If p = 0 Then
          w = line
          line = ""
        Else
          w = Mid$(line, 1, p - 1)
          line = Mid$(line, p + 1)
        End If
      End If
    End While
    ' double check that carriage returns are not going to confuse
    If Len(w) > 1 Then
      ' to make does not appear wit ";;" in CVS files as it does in Lotus for example
      w = Replace(w, ";;", vbCrLf)
      ' to make does not appear wit "~~" in CVS files that are going to excel for example
      w = Replace(w, "~~", vbCrLf)
    End If
    ' Trim$ removes surrounding spaces even from quoted items.
    NextItem = Trim$(w)
  End Function

   ''' <summary>
   ''' Keeps only characters whose Asc code is 32 to 126, so a tab between two letters is dropped.
   ''' </summary>
   Private Function RemoveNonAlphaNumChars(ByVal line As String) As String
    Dim ch As String
    Dim i As Integer
    Dim ansi As Integer
    Dim w As String = ""
    For i = 1 To Len(line)
      ch = Mid$(line, i, 1)
      ansi = Asc(ch)
      If ansi < 32 Then ansi = 0
      If ansi > 126 Then ansi = 0
      If ansi > 0 Then w = w & Mid$(line, i, 1)
    Next
    RemoveNonAlphaNumChars = w
  End Function

#End Region

End Class

 
''' <summary>
''' Passed to ItemSpansLine; a handler with another line assigns NewLine and otherwise leaves it
''' untouched.
''' </summary>
Public Class CSVItemSpansLineArg

#Region " Declarations "
  Private mNewLineAdded As Boolean = False
  Private mNewLine As String
#End Region

#Region " Properties "
  Public Property NewLineAdded() As Boolean
    Get
      Return mNewLineAdded
    End Get
    Set(ByVal Value As Boolean)
      mNewLineAdded = Value
    End Set
  End Property

  Public Property NewLine() As String
    Get
      Return mNewLine
    End Get
    Set(ByVal Value As String)
      mNewLine = Value
      ' Setting NewLine is what tells NextItem that text was supplied, so handlers need not set
      ' NewLineAdded as well.
      NewLineAdded = True
    End Set
  End Property
#End Region


End Class
