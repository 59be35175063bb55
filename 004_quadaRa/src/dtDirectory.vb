Option Strict On

Imports System
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports quadaRa.Functions

Public Class dtDirectory
  Inherits dtType
  Implements iXMLItem

  ''' <summary>
  ''' After the Value setter runs, this is either empty or ends with a backslash.
  ''' </summary>
  Private m_dir As String
  ''' <summary>
  ''' Tag name used for XML reading and writing. It defaults to "File" and can be changed through
  ''' XMLElementName.
  ''' </summary>
  Private ElementName As String = "File"

  Public Sub New(ByVal dir As String)
    Value = dir
  End Sub

  Public Overloads Property Value() As String
    Get
      Return m_dir
    End Get
    Set(ByVal Path As String)
      ' A string compared with Nothing is also equal when it is "", so an empty path stays empty
      ' and gets no backslash; "C:\Data" becomes "C:\Data\".
      If Path = Nothing Then
        Path = ""
      Else
        Path = URL.ConvertForwardSlash(Path)
        If Not Path.EndsWith("\") Then
          Path &= "\"
        End If
      End If
      m_dir = Path
    End Set
  End Property

  Public ReadOnly Property Exists() As Boolean
    Get
      Try
        ' Any exception during the check, such as one from a malformed path, is reported as the
        ' folder not existing.
        Return System.IO.Directory.Exists(m_dir)
      Catch
        Return False
      End Try
    End Get
  End Property

  Public Overrides Function DataTypeDesc() As String
    ' Return description of this data type
    Return "Directory"
  End Function

  Public Overrides ReadOnly Property ToString() As String
    Get
      Return m_dir
    End Get
  End Property

  Public Overrides WriteOnly Property ValueFromString() As String
    Set(ByVal value As String)
      ' Stores the text as given, without the slash conversion or trailing backslash that Value
      ' adds, so a path read by ReadXML keeps its original form.
      m_dir = value
    End Set
  End Property

  Public Property XMLElementName() As String Implements iXMLItem.XMLElementName
    Get
      Return ElementName
    End Get
    Set(ByVal value As String)
      ElementName = value
    End Set
  End Property

  Public Sub ReadXML(ByVal XMLNode As System.Xml.XmlNode) Implements iXMLItem.ReadXML
    If XMLNode.Name = ElementName Then
      Dim Value As String = GetItem(XMLNode)
      ValueFromString = Value
    Else
      XMLTagError(XMLNode.Name, ElementName)
    End If
  End Sub

  Public Sub WriteXML(ByVal doc As System.Xml.XmlDocument, ByVal owner As System.Xml.XmlElement) Implements iXMLItem.WriteXML
    ' An element named ElementName holding the path is appended to owner, as ReadXML reads it.
    AddOptionalItem(ElementName, ToString, doc, owner)
  End Sub

  ''' <summary>
  ''' Empty paths are ignored, and a trailing backslash is added before the shell opens the folder.
  ''' Shell errors are shown as a message instead of being thrown.
  ''' </summary>
  Public Shared Sub Open(ByVal Dir As String)
    If Dir.Length > 0 Then
      Try
        If Not Dir.EndsWith("\") Then Dir &= "\"
        Dim Shell As New Shell32.ShellClass
        Shell.Open(Dir)
      Catch ex As Exception
        Msg.ProgErr("Unable to open directory " & Dir, vbNewLine & ex.Message)
      End Try
    End If
  End Sub

  Public Shared Sub Explore(ByVal Dir As String)
    If Dir.Length > 0 Then
      Try
        If Not Dir.EndsWith("\") Then Dir &= "\"
        Dim Shell As New Shell32.ShellClass
        ' Explore shows the folder with the folder tree pane, unlike Open.
        Shell.Explore(Dir)
      Catch ex As Exception
        Msg.ProgErr("Unable to explore directory " & Dir, vbNewLine & ex.Message)
      End Try
    End If
  End Sub

End Class
