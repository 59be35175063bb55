Option Strict On

Imports System
Imports System.Xml
Imports System.Windows.Forms
Imports quadaRa.Functions
Imports System.Runtime.InteropServices

Public Class dtClassification
  Inherits dtString

  ''' <summary>
  ''' Name of the one class file that all classifications of this item must come from. It stays
  ''' empty until the first Add call, or a Filename element read from XML, sets it.
  ''' </summary>
  Private mFileName As New dtFile("")
  ''' <summary>
  ''' Holds the keys as a semicolon-separated list. Each key ends with ";" and sits at the same
  ''' index as its class text in the base Value.
  ''' </summary>
  Private mIDs As String = ""

  Public Sub New(ByVal text As String)
    MyBase.New(text, StringCase.None, True)
  End Sub

  Public Overloads Property Value() As String
    Get
      Return MyBase.Value
    End Get
    Set(ByVal Value As String)
      MyBase.Value = Value
    End Set
  End Property

  Public Overrides Function DataTypeDesc() As String
    Return "Classification"
  End Function

  ' The keys parallel the list of classes
  Public Property Keys() As String
    Get
      Return mIDs
    End Get
    Set(ByVal Value As String)
      mIDs = Value
    End Set
  End Property

  ''' <summary>
  ''' Every key ends with ";", so the array always has one trailing empty element; "K1;K2;" gives
  ''' three entries, the last one "".
  ''' </summary>
  Public ReadOnly Property KeysArray() As String()
    Get
      Return Split(mIDs, ";")
    End Get
  End Property

  Public Property Filename() As String
    Get
      Return mFileName.Value
    End Get
    Set(ByVal Value As String)
      mFileName.Value = Value
    End Set
  End Property


  ''' <summary>
  ''' Accepts one entry from the dictionary tool. Blank file names or keys are ignored without a
  ''' message, and only text that starts with "Classes -&gt; " is stored.
  ''' </summary>
  Public Overloads Sub Add(ByVal Text As String, ByVal FileName As String, ByVal Key As String)
    FileName = Trim(FileName)
    Key = Trim(Key)
    Text = Trim(Text)
    If FileName = "" Then
      Exit Sub
    End If
    If Key = "" Then
      Exit Sub
    End If
    ' The first accepted file name fixes the class file for this item, and later entries must name
    ' the same file.
    If mFileName.Value = "" Then
      mFileName.Value = FileName
    End If
    If mFileName.Value = FileName Then
      If Text.StartsWith("Classes -> ") Then
        ' Mid from position 11 drops the 11-character prefix, so "Classes -> Fasteners -> Bolts"
        ' becomes "Fasteners -> Bolts" after the trim.
        AddClass(Trim(Mid(Text, 11)), Key)
      End If
    Else
      ' A different file name leaves the classification unchanged, and both names are logged so
      ' the conflict can be traced.
      Msg.ProgErr("Class File", "Only one class file may be used to classify items - see Application Log file")
      LogFile.Write("Current file=" & mFileName.Value)
      LogFile.Write("New file=" & FileName)
    End If
  End Sub

  ''' <summary>
  ''' Each top-level class (the part before the first "-&gt;") holds at most one entry. A new path
  ''' under an existing top-level class replaces that entry and its key at the same index instead of
  ''' adding a second one.
  ''' </summary>
  Private Sub AddClass(ByVal Classification As String, ByVal Key As String)
    Dim Ch As String, Cl As String
    Dim Classes() As String = Split(Value, ";")
    Dim Keys() As String = Split(mIDs, ";")
    Dim i As Integer

    Cl = GetFirst(Classification)
    ' The loop stops one short because the trailing ";" leaves an empty last element; "A;B;"
    ' splits into three items and only indexes 0 and 1 are compared.
    For i = 0 To UBound(Classes) - 1
      Ch = GetFirst(Classes(i))
      If Ch = Cl Then
        ' Simply replace the existing key
        Classes(i) = Classification
        Keys(i) = Key
        ' Rejoining keeps the trailing empty element, so the ";" terminator survives the
        ' replacement.
        MyBase.Value = Join(Classes, ";")
        mIDs = Join(Keys, ";")
        Exit Sub
      End If
    Next i
    ' Class not found so append to the end of the array
    ' Need to ensure that terminator set properly
    MyBase.Value &= Classification & ";"
    ' Both lists grow together, so index i in one still matches index i in the other.
    mIDs &= Key & ";"
  End Sub

  ''' <summary>
  ''' InStr is one-based, so for "Fasteners -&gt; Bolts" it returns 11 and the first 10 characters,
  ''' trimmed, give "Fasteners". Text with no "-&gt;" is returned whole, trimmed.
  ''' </summary>
  Private Function GetFirst(ByVal Classification As String) As String
    Dim Pos As Integer = InStr(Classification, "->")
    If Pos = 0 Then
      Pos = Classification.Length + 1
    End If
    Return Trim(Classification.Substring(0, Pos - 1))
  End Function

  ''' <summary>
  ''' Adds to whatever is already held rather than clearing it, so a caller that reloads must empty
  ''' the fields first, as Edit does. A Filename element is stored directly and skips the one-file
  ''' check in Add.
  ''' </summary>
  Public Sub ReadXML(ByVal XMLNode As System.Xml.XmlNode)
    If XMLNode.Name = "Classification" Then
      If XMLNode.HasChildNodes Then
        Dim LNode As System.Xml.XmlNode
        Dim Name As String, Value As String
        Dim i As Integer
        Dim LAttribute As System.Xml.XmlAttribute
        Dim j As Integer
        Dim sN As String
        Dim sI As String, sV As String

        For i = 0 To XMLNode.ChildNodes.Count - 1
          LNode = XMLNode.ChildNodes.Item(i)
          Name = LNode.Name
          Value = GetItem(LNode)
          Select Case Name
            Case "Filename"
              mFileName.Value = Value
            Case "Class"
              ' The id and value attributes may come in either order. Whichever arrives second
              ' calls AddClass once both are non-empty, and a Class missing either one is skipped.
              If LNode.Attributes.Count > 0 Then
                ' Assume id will be first - just in case want fail safe version
                sI = ""
                sV = ""
                For j = 0 To LNode.Attributes.Count - 1
                  LAttribute = LNode.Attributes.ItemOf(j)
                  sN = LAttribute.Name
                  Select Case sN
                    Case "id"
                      sI = Trim(LAttribute.Value)
                      If sV <> "" Then AddClass(sV, sI)
                    Case "value"
                      sV = Trim(LAttribute.Value)
                      If sI <> "" Then AddClass(sV, sI)
                  End Select
                Next j
              End If
            Case Else
              ' Unknown child tags are reported, and the remaining children are still read.
              XMLTagError(Name, "Classification tag")
          End Select
        Next i
      End If
    Else
      XMLTagError(XMLNode.Name, "Classification")
    End If
  End Sub

  ''' <summary>
  ''' Nothing is written when there are no classes. The Classification element and its Filename are
  ''' created only on the first pass through the loop.
  ''' </summary>
  Public Sub WriteXML(ByVal doc As System.Xml.XmlDocument, ByVal owner As System.Xml.XmlElement)
    Dim Classes() As String = Split(Value, ";")
    Dim Keys() As String = Split(mIDs, ";")
    Dim myElement As XmlElement
    Dim i As Integer
    Dim mNode As XmlElement

    For i = 0 To UBound(Classes) - 1
      If i = 0 Then
        myElement = doc.CreateElement("Classification")
        owner.AppendChild(myElement)
        AddOptionalItem("Filename", mFileName.Value, doc, myElement)
      End If
      mNode = doc.CreateElement("Class")
      mNode.SetAttribute("value", Trim(Classes(i)))
      ' Keys are read by the same index as classes, so the key list needs at least as many entries
      ' as the class list.
      mNode.SetAttribute("id", Trim(Keys(i)))
      myElement.AppendChild(mNode)
    Next i
  End Sub

  ''' <summary>
  ''' Writes the classification to ClassSelection.xml in the application folder and runs the tool on
  ''' the class file and that selection file. It then reloads whatever the tool left in the file.
  ''' </summary>
  Public Sub Edit()
    MouseHourGlass()
    Dim FN As String = File.AppPath & "\ClassSelection.xml"
    FileWrite(FN)
    ' Now load editor
    Dim NewIFPLocation As String = GetSetting(ProgramName, "ClassEditor", "Location")
    If NewIFPLocation = "" Then
      NewIFPLocation = "C:\Program Files\quadaRa\Dictionary\PDM Dictionary.exe"
      SaveSetting(ProgramName, "ClassEditor", "Location", NewIFPLocation)
    End If
    Try
      Dim cmd As String = """" & NewIFPLocation & """ " & """" & mFileName.Value & """ " & """" & FN & """"
      ' True makes this call wait until the tool exits, so the reload below sees the finished
      ' file.
      Shell(cmd, AppWinStyle.NormalFocus, True)
    Catch ex As Exception
      Msg.FileErr("Edit Classification", "Error loading Class/Dictionary tool", ex)
    End Try
    ' The fields must be cleared first because ReadXML appends. If the tool fails to start, the
    ' reload restores what was written above; if the file fails validation, the classification is
    ' left empty.
    mFileName.Value = ""
    mIDs = ""
    MyBase.Value = ""
    FileRead(FN)
    MouseNormal()
  End Sub

  ''' <summary>
  ''' Starts the tool on its own, with no files, and returns at once without waiting or reading
  ''' anything back.
  ''' </summary>
  Public Shared Sub LoadClassEditor()
    MouseHourGlass()
    Dim NewIFPLocation As String = GetSetting(ProgramName, "ClassEditor", "Location")
    If NewIFPLocation = "" Then
      NewIFPLocation = "C:\Program Files\quadaRa\Dictionary\PDM Dictionary.exe"
      SaveSetting(ProgramName, "ClassEditor", "Location", NewIFPLocation)
    End If
    Try
      Dim cmd As String = """" & NewIFPLocation & """"
      Shell(cmd, AppWinStyle.NormalFocus, False)
    Catch ex As Exception
      Msg.FileErr("Load Class Editor", "Unable to load program", ex)
    End Try
    MouseNormal()
  End Sub


  ''' <summary>
  ''' Failures are shown to the user rather than thrown, and no result is returned for the caller to
  ''' test.
  ''' </summary>
  Public Sub FileWrite(ByVal FileName As String)
    Dim xmlSegments As XmlDocument
    xmlSegments = CreateXMLDocument()
    Dim writer As XmlTextWriter = Nothing
    Try
      writer = New XmlTextWriter(FileName, System.Text.Encoding.UTF8)
      writer.Formatting = Formatting.Indented
      writer.Indentation = 3
      xmlSegments.WriteTo(writer)
      writer.Flush()
    Catch ex As Exception
      Msg.FileErr("Write XML document", "Unable to open file for write", ex)
    Finally
      If writer IsNot Nothing Then writer.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Wraps the classification in a root element whose namespace matches the one CheckSchema
  ''' validates against, so a file written here can pass FileRead's check.
  ''' </summary>
  Private Function CreateXMLDocument() As XmlDocument
    Dim xmlDoc As New XmlDocument
    xmlDoc.AppendChild(xmlDoc.CreateXmlDeclaration("1.0", "", ""))
    Dim dtsElement As XmlElement = xmlDoc.CreateElement("quadaRa_PDM_collections")
    Dim SchemaName As String = "ClassSelection"
    dtsElement.SetAttribute("xmlns", "http://www.quadara.example/xml/" & SchemaName)
    xmlDoc.AppendChild(dtsElement)
    WriteXML(xmlDoc, dtsElement)
    Return xmlDoc
  End Function

  ''' <summary>
  ''' Validates before loading, so an invalid file is rejected with a message and the current
  ''' classification is untouched. Returns True once the document has been walked.
  ''' </summary>
  Public Function FileRead(ByVal FileName As String) As Boolean
    Dim xmlDoc As XmlDocument
    Dim xN As XmlNode
    Dim e As XMLValidator.SchemaError

    FileRead = False

    Cursor.Current = Cursors.WaitCursor

    Dim XMLVal As New XMLValidator
    e = CheckSchema(FileName, XMLVal)
    If e <> XMLValidator.SchemaError.OK Then
      Msg.ProgErr("XML", "Validation error - the input file does not conform to a valid XML Schema" & vbNewLine & "See 'application.log' file for details")
      Return False
    End If

    xmlDoc = New XmlDocument
    Dim objXmlReader As New XmlTextReader(FileName)
    ' With no resolver, references to external resources in the file are not fetched during
    ' loading.
    objXmlReader.XmlResolver = Nothing
    xmlDoc.Load(objXmlReader)
    objXmlReader.Close()

    Try
      xN = xmlDoc
      If Not xN Is Nothing Then
        If xN.HasChildNodes Then
          If xN.HasChildNodes Then
            Dim i As Integer
            Dim cN As String
            Dim LNode As XmlNode
            Dim j As Integer
            For i = 0 To xN.ChildNodes.Count - 1
              cN = xN.ChildNodes.Item(i).Name
              Select Case cN
                Case "quadaRa_PDM_collections"
                  LNode = xN.ChildNodes.Item(i)
                  If LNode.HasChildNodes Then
                    For j = 0 To LNode.ChildNodes.Count - 1
                      ' Each child of the root goes to ReadXML, which accepts only Classification
                      ' elements and reports the rest.
                      ReadXML(LNode.ChildNodes.Item(j))
                    Next j
                  End If
                ' The XML declaration node is named "xml" and is skipped.
                Case "xml"
                  ' Do nothing
                Case Else
                  XMLTagError(xN.ChildNodes.Item(i).Name, "quadaRa_PDM_collections")
              End Select
            Next i
          Else
            XMLEmptyTagError("quadaRa_PDM_collections")
          End If
        Else
          XMLTagError(xN.Name, "Document?")
        End If
      End If
    Catch ex As Exception
      ' Errors raised while reading the contents are shown as a message and returned as False.
      Msg.ProgMsg("FileRead", ex.Message)
      Return False
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Checks the file against classselection10.xsd in the shared resources folder, using the
  ''' namespace that CreateXMLDocument writes. The validator's result is returned unchanged.
  ''' </summary>
  Private Function CheckSchema(ByVal Filename As String, ByVal Validator As XMLValidator) As XMLValidator.SchemaError
    Dim res As XMLValidator.SchemaError

    res = Validator.CheckFile(Filename, "http://www.quadara.example/xml/ClassSelection", File.SharedResources() & "\classselection10.xsd")
    If res = XMLValidator.SchemaError.OK Then
      Return res
    Else
      Return res
    End If
  End Function

End Class
