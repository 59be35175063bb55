Imports System.Xml


''' <summary>
''' Settings are stored as elements along the path ApplicationConfig/Section/MajorKey/Key, with the
''' value held in an attribute on the Key element. All state is shared, so every caller uses one
''' document and one file.
''' </summary>
Public Class Config

  ''' <summary>
  ''' Initialised is set by ReadXMLFile, not by Init. If the first read fails, the next call runs
  ''' Init again and replaces doc.
  ''' </summary>
  Private Shared Initialised As Boolean = False

  Private Shared doc As XmlDocument
  Private Shared Filename As String
  ''' <summary>
  ''' LastWrite is updated only after a write, so until the first save every ReadXMLFile call
  ''' reloads the file from disk.
  ''' </summary>
  Private Shared LastWrite As Date = Nothing
  Private Shared file As dtFile = New dtFile("")

  Private Shared Sub Init()
    If Initialised Then Exit Sub
    ' A config file left in the application folder is moved once to the application data folder
    ' before that path is used.
    Dim OldFilename As String = Functions.File.AppPath & "\application_config.xml"

    Filename = Functions.File.AppDataPath & "\application_config.xml"
    file.ValueFromString = OldFilename
    If file.Exists() AndAlso Not System.IO.File.Exists(Filename) Then
      System.IO.File.Move(OldFilename, Filename)
    End If
    file.ValueFromString = Filename

    doc = New XmlDocument
  End Sub

  Private Shared mIntialisedNoFile As Boolean = False
  ''' <summary>
  ''' ReadXMLFile skips loading when the file's timestamp equals LastWrite. When the file is
  ''' missing, it builds an empty document with a declaration and root element. mIntialisedNoFile
  ''' stops that root from being appended twice. A failed load returns without setting Initialised,
  ''' so the calling method exits.
  ''' </summary>
  Private Shared Sub ReadXMLFile()
    If file.Exists Then
      If file.LastWriteTime.CompareTo(LastWrite) = 0 Then Exit Sub
      Try
        Using x As XmlTextReader = New XmlTextReader(Filename)
        ' Setting XmlResolver to Nothing stops the reader from resolving external DTDs or
        ' entities.
        x.XmlResolver = Nothing
        doc.Load(x)
        End Using
      Catch ex As Exception
        Functions.Msg.FileErr("Config", "Unable to read " & Filename & " file", ex)
        Initialised = False
        Exit Sub
      End Try
    ElseIf Not mIntialisedNoFile Then
      doc.AppendChild(doc.CreateXmlDeclaration("1.0", "", ""))
      Dim root As XmlElement = doc.CreateElement("ApplicationConfig")
      doc.AppendChild(root)
      mIntialisedNoFile = True
    End If
    Initialised = True
  End Sub

  Private Shared Sub WriteXMLFile()
    'Writes the Config file
    If doc Is Nothing Then
      Functions.Msg.ProgErr("Config", "Application error Config file not set - request support", MsgBoxStyle.OkOnly)
      Exit Sub
    End If

    Try
      Dim x As XmlTextWriter = New XmlTextWriter(Filename, System.Text.Encoding.UTF8)
      x.Formatting = Formatting.Indented
      x.Indentation = 3
      doc.WriteTo(x)
      x.Flush()
      x.Close()
      ' Recording the timestamp of our own write lets the next ReadXMLFile skip reloading a file
      ' it just produced.
      LastWrite = file.LastWriteTime
    Catch ex As Exception
      Functions.Msg.FileErr("Config", "Unable to write " & Filename & " file", ex)
    End Try
  End Sub

  Public Shared Sub SaveSetting(ByVal Section As String, ByVal MajorKey As String, ByVal Key As String, ByVal Value As String)
    Try

      ' XML element names cannot contain spaces, so "Main Form" becomes "Main_Form". Names must
      ' otherwise already be valid element names.
      Section = Replace(Section, " ", "_")
      MajorKey = Replace(MajorKey, " ", "_")
      Key = Replace(Key, " ", "_")

      Init()
      ReadXMLFile()
      If Not Initialised Then Exit Sub

      ' GetNode creates any missing element, so after these lines the full path exists in memory.
      Dim Config As XmlNode = GetNode(doc, "ApplicationConfig")
      Dim SectionNode As XmlNode = GetNode(Config, Section)
      Dim majorKeyNode As XmlNode = GetNode(SectionNode, MajorKey)
      Dim KeyNode As XmlNode = GetNode(majorKeyNode, Key)
      ' The first attribute is treated as the value, whatever its name.
      If KeyNode.Attributes.Count > 0 Then
        KeyNode.Attributes.Item(0).Value = Value
      Else
        Dim v As XmlNode = doc.CreateNode(XmlNodeType.Attribute, "Value", "")
        v.Value = Value
        KeyNode.Attributes.SetNamedItem(v)
      End If
      WriteXMLFile()

    Catch ex As Exception
      Functions.Msg.ProgMsg("SaveSettings", "Error while trying to Save settings (" & MajorKey & "/" & Key & ")- please exit program and report problem" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
    End Try

  End Sub

  Public Shared Function GetSetting(ByVal Section As String, ByVal MajorKey As String, ByVal Key As String) As String
    Dim ReturnValue As String
    Try

      Section = Replace(Section, " ", "_")
      MajorKey = Replace(MajorKey, " ", "_")
      Key = Replace(Key, " ", "_")

      ' If an exception is raised, the function returns Nothing rather than "".
      GetSetting = Nothing

      Init()
      ReadXMLFile()
      If Not Initialised Then Exit Function

      Dim Config As XmlNode = GetNode(doc, "ApplicationConfig")
      Dim SectionNode As XmlNode = GetNode(Config, Section)
      Dim majorKeyNode As XmlNode = GetNode(SectionNode, MajorKey)
      Dim KeyNode As XmlNode = GetNode(majorKeyNode, Key)
      If KeyNode.Attributes.Count > 0 Then
        ReturnValue = KeyNode.Attributes.Item(0).Value
      Else
        ' A missing value yields "". The empty Value attribute is added in memory only; it reaches
        ' the file at the next SaveSetting.
        Dim v As XmlNode = doc.CreateNode(XmlNodeType.Attribute, "Value", "")
        KeyNode.Attributes.SetNamedItem(v)
        ReturnValue = ""
      End If
      GetSetting = ReturnValue

    Catch ex As Exception
      Functions.Msg.ProgMsg("GetSettings", "Error while trying to Get settings (" & MajorKey & "/" & Key & ")- please exit program and report problem" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
    End Try
  End Function
  Public Shared Function GetDecryptedSetting(ByVal Section As String, ByVal MajorKey As String, ByVal Key As String) As String
    Dim ReturnValue As String
    ReturnValue = GetSetting(Section, MajorKey, Key)
    ' An empty value is returned as is, never decrypted. SaveEncryptedSetting stores ""
    ' unencrypted, so the two methods stay consistent.
    If ReturnValue = "" Then Return ReturnValue
    Return Krypto.DecryptStringFromHex(ReturnValue)
  End Function

  Public Shared Sub SaveEncryptedSetting(ByVal Section As String, ByVal MajorKey As String, ByVal Key As String, ByVal Value As String)
    If Value = "" Then
      SaveSetting(Section, MajorKey, Key, Value)
    Else
      Dim CodedValue As String
      CodedValue = Krypto.EncryptStringToHex(Value)
      SaveSetting(Section, MajorKey, Key, CodedValue)
    End If
  End Sub

  ''' <summary>
  ''' GetNode scans the direct children by name. If there are duplicates, the last match wins.
  ''' Missing elements are created through the shared doc.
  ''' </summary>
  Private Shared Function GetNode(ByVal XMLNode As XmlNode, ByVal ElementName As String) As XmlNode
    Dim i As Integer
    Dim ThisNodeName As String
    Dim ThisNode As XmlNode = Nothing

    If XMLNode Is Nothing Then

    ElseIf XMLNode.HasChildNodes Then
      For i = 0 To XMLNode.ChildNodes.Count - 1
        ThisNodeName = XMLNode.ChildNodes.Item(i).Name
        If ThisNodeName = ElementName Then
          ThisNode = XMLNode.ChildNodes.Item(i)
        End If
      Next
    End If

    If ThisNode Is Nothing Then
      Dim newNode As XmlNode = doc.CreateElement(ElementName)
      XMLNode.AppendChild(newNode)
      ThisNode = newNode
    End If

    Return ThisNode
  End Function
  ''' <summary>
  ''' InConfig makes the form-position methods ignore any call made while one of them is running,
  ''' such as a save triggered while GetFormPosition is moving the form.
  ''' </summary>
  Private Shared InConfig As Boolean = False
  Public Shared Sub SaveFormPosition(ByVal Form As Form, ByVal Name As String)
    If InConfig Then Exit Sub
    ' Nothing is stored without a program name, because it is used as the Section.
    If ProgServices.ProgramName = "" Then Exit Sub
    InConfig = True
    Dim FormSize As String = Nothing
    Select Case Form.WindowState
      Case FormWindowState.Maximized
        FormSize = "Maximised"
      ' A minimised window is not saved, so the last normal or maximised value is kept.
      Case FormWindowState.Minimized
        InConfig = False
        Exit Sub
      Case System.Windows.Forms.FormWindowState.Normal
        ' Top, Left, Height and Width are encoded in that order. GetFormPosition reads them back
        ' in the same order.
        FormSize = CSV.CodeInteger(Form.Top) & CSV.CodeInteger(Form.Left) & CSV.CodeInteger(Form.Height) & CSV.CodeInteger(Form.Width)
    End Select
    SaveSetting(ProgServices.ProgramName, Name, "Size", FormSize)
    InConfig = False
  End Sub

  Public Shared Sub GetFormPosition(ByVal Form As Form, ByVal Name As String)
    If InConfig Then Exit Sub
    If ProgServices.ProgramName = "" Then Exit Sub
    InConfig = True

    Dim FormSize As String = GetSetting(ProgServices.ProgramName, Name, "Size")
    Select Case FormSize
      Case "Maximised"
        Form.WindowState = FormWindowState.Maximized
      ' "" means nothing has been stored yet, so the form keeps its current position.
      Case ""
      Case Else
        Dim CSV As New quadaRa.CSV(FormSize)

        Form.Top = CSV.GetInteger
        ' Reading stops once the CSV value runs out, so a shorter stored value sets only the
        ' leading fields.
        If Not CSV.isEmpty Then
          Form.Left = CSV.GetInteger
          If Not CSV.isEmpty Then
            Form.Height = CSV.GetInteger
            If Not CSV.isEmpty Then
              Form.Width = CSV.GetInteger
            End If
          End If
        End If
    End Select

    InConfig = False
  End Sub


End Class
