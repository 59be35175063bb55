Imports System.Xml
''' <summary>
''' Helpers for building and reading simple XML. AddItem and AddOptionalItem append a child
''' element holding a text value, GetItem and the attribute readers pull values back out, and
''' ToXML and FromXML escape and unescape characters in strings. The tag error routines report
''' structure problems through the program's message routine.
''' </summary>
Public Class XMLFunctions
    Public Shared Sub AddItem(ByVal Name As String, ByVal Value As String, ByVal doc As XmlDocument, ByVal element As XmlElement)
        Dim s As XmlElement
        s = doc.CreateElement(Name)
        Dim text As XmlText = doc.CreateTextNode(Value)
        s.AppendChild(text)
        element.AppendChild(s)
    End Sub
    ''' <summary>
    ''' A blank or whitespace-only value adds no element, so readers must treat a missing
    ''' element as empty; GetItem gives "" for a missing node.
    ''' </summary>
    Public Shared Sub AddOptionalItem(ByVal Name As String, ByVal Value As String, ByVal doc As XmlDocument, ByVal element As XmlElement)
        Dim s As XmlElement
        If Trim(Value) <> "" Then
            s = doc.CreateElement(Name)
            Dim text As XmlText = doc.CreateTextNode(Value)
            s.AppendChild(text)
            element.AppendChild(s)
        End If
    End Sub
    ''' <summary>
    ''' The typed overloads convert with CStr, which formats by the current culture. A zero
    ''' number or False still produces an element, since only blank text is skipped.
    ''' </summary>
    Public Shared Sub AddOptionalItem(ByVal Name As String, ByVal Value As Date, ByVal doc As XmlDocument, ByVal element As XmlElement)
        AddOptionalItem(Name, CStr(Value), doc, element)
    End Sub
    Public Shared Sub AddOptionalItem(ByVal Name As String, ByVal Value As Integer, ByVal doc As XmlDocument, ByVal element As XmlElement)
        AddOptionalItem(Name, CStr(Value), doc, element)
    End Sub
    Public Shared Sub AddOptionalItem(ByVal Name As String, ByVal Value As Boolean, ByVal doc As XmlDocument, ByVal element As XmlElement)
        AddOptionalItem(Name, CStr(Value), doc, element)
    End Sub
    Public Shared Sub AddOptionalItem(ByVal Name As String, ByVal Value As Single, ByVal doc As XmlDocument, ByVal element As XmlElement)
        AddOptionalItem(Name, CStr(Value), doc, element)
    End Sub
    Public Shared Sub AddOptionalItem(ByVal Name As String, ByVal Value As Double, ByVal doc As XmlDocument, ByVal element As XmlElement)
        AddOptionalItem(Name, CStr(Value), doc, element)
    End Sub
    ''' <summary>
    ''' Returns the value of the first child, which for an element built by AddItem is its text;
    ''' an absent node or a childless one gives an empty string.
    ''' </summary>
    Public Shared Function GetItem(ByVal node As XmlNode) As String
        If (node Is Nothing) Then Return ""
        If (node.HasChildNodes) Then
            Return node.ChildNodes.Item(0).Value
        Else
            Return ""
        End If
    End Function
    Public Shared Sub XMLTagError(ByVal Found As String, ByVal Expected As String)
        Call Msg.ProgErr("XML error", "Unexpected tag found" & vbCrLf & "Found " & Found & vbCrLf & "Expected " & Expected)
    End Sub
    Public Shared Sub XMLEmptyTagError(ByVal Tag As String)
        Call Msg.ProgErr("XML error", "No tags found within tag " & Tag)
    End Sub
    ''' <summary>
    ''' Leaves id unchanged when the node has no id attribute, so the caller's value acts as the
    ''' default.
    ''' </summary>
    Public Shared Sub XMLGetID(ByVal Node As XmlNode, ByRef id As String)
        Dim i As Integer
        Dim Attr As XmlAttribute
        If Node.Attributes.Count > 0 Then
            For i = 0 To (Node.Attributes.Count - 1)
                Attr = Node.Attributes.Item(i)
                If Attr.Name = "id" Then
                    id = Attr.Value
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing, not an empty string, when no attribute has the given name.
    ''' </summary>
    Public Shared Function XMLGetAttr(ByVal Node As XmlNode, ByRef Attr As String) As String
        Dim i As Integer
        Dim a As XmlAttribute
        If Node.Attributes.Count > 0 Then
            For i = 0 To (Node.Attributes.Count - 1)
                a = Node.Attributes.Item(i)
                If a.Name = Attr Then
                    XMLGetAttr = a.Value
                End If
            Next i
        End If
    End Function
#Region "Replace <> characters in strings"
    ''' <summary>
    ''' Undoes ToXML. &amp;amp; is replaced last so that escaped text such as &amp;amp;lt; comes
    ''' back as the literal &amp;lt; rather than &lt;.
    ''' </summary>
    Public Shared Function FromXML(ByRef line As String) As String
        Dim s As String
        s = line
        s = Replace(s, "&#45;", "-")
        s = Replace(s, "&#61;", "=")
        s = Replace(s, "&#43;", "+")
        s = Replace(s, "&#163;", "£")
        s = Replace(s, "&#37;", "%")
        s = Replace(s, "&#58;", ":")
        s = Replace(s, "&lt;", "<")
        s = Replace(s, "&gt;", ">")
        s = Replace(s, "&quot;", Chr(34))
        s = Replace(s, "&apos;", Chr(39))
        s = Replace(s, "&amp;", "&")
        Return s
    End Function
    ''' <summary>
    ''' Example: a&lt;b=c becomes a&amp;lt;b&amp;#61;c. The &amp; in the codes added after the
    ''' first step is not escaped again.
    ''' </summary>
    Public Shared Function ToXML(ByRef line As String) As String
        Dim s As String
        s = line
        s = Replace(s, "&", "&amp;")            'amperstand must be first
        s = Replace(s, "<", "&lt;")
        s = Replace(s, ">", "&gt;")
        s = Replace(s, Chr(34), "&quot;")
        s = Replace(s, Chr(39), "&apos;")
        s = Replace(s, "-", "&#45;")
        s = Replace(s, "=", "&#61;")
        s = Replace(s, "+", "&#43;")
        s = Replace(s, "£", "&#163;")
        s = Replace(s, "%", "&#37;")
        s = Replace(s, ":", "&#58;")
        Return s
    End Function
#End Region
End Class
