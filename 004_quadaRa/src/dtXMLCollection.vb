Public Class dtXMLCollection
    Implements iXMLItem
    '   Writes a collection of Files to the file
    '   --------------------------------------------
    Private mCollection As Collection
    Private ElementName As String
    '
    Public Sub New()
        ElementName = "ListOfXMLItems" 'Default to clear monic
        mCollection = New Collection
    End Sub '(New)
    '
    Public Overloads Sub Add(ByVal File As iXMLItem)
        mCollection.Add(File)
    End Sub '(Add)
    '
    Public Overloads Sub Add(ByVal File As iXMLItem, ByVal Key As String)
        mCollection.Add(File, Key)
    End Sub '(Add)
    Public Overloads Sub Add(ByVal File As iXMLItem, ByVal Key As String, ByVal Before As iXMLItem)
        mCollection.Add(File, Key, PositionOf(Before))
    End Sub '(Add)
    Private Function PositionOf(ByVal Target As iXMLItem) As Object
        If Target Is Nothing Then Return Nothing
        For i As Integer = 1 To mCollection.Count
            If mCollection.Item(i) Is Target Then Return i
        Next
        Throw New ArgumentException("Item is not in the collection.")
    End Function '(PositionOf)
    Public Overloads Sub Add(ByVal File As iXMLItem, ByVal Key As String, ByVal Before As iXMLItem, ByVal After As iXMLItem)
        ' The Collection takes only one position: Before when given, else After.
        mCollection.Add(File, Key, PositionOf(Before), If(Before Is Nothing, PositionOf(After), Nothing))
    End Sub '(Add)
    
    '
    Public Sub Remove(ByVal Index As Integer)
        mCollection.Remove(Index)
    End Sub '(Remove)
    '
    Public Sub Remove(ByVal Key As String)
        mCollection.Remove(Key)
    End Sub '(Remove)
    '
    Public Function Count() As Integer
        Return mCollection.Count()
    End Function '(Count)
    '
    Public Sub Clear()
        ' Removes items from the end so the remaining indexes stay valid as items go.
        For i As Integer = mCollection.Count To 1 Step -1
            mCollection.Remove(i)
        Next
    End Sub '
    ''' <summary>
    ''' Index is 1-based, matching the Collection.
    ''' </summary>
    Public Function Item(ByVal Index As Integer) As iXMLItem
        Dim rtn As Object
        rtn = mCollection.Item(Index)
        Return rtn
    End Function '(Item)
    '
    '===============================================================================
    '   XML Element
    '   -----------
    '   <ElementName>
    '       <File>  FileName                                :   List of files in the collection
    '           <FileName>string</FileName>
    '           <Title>string</Title>
    '           <Desc>string</Desc>
    '           <MimeType>string</MimeType>
    '           <HttpEquiv>string</HttpEquiv>
    '       </File>
    '   </ElementName>
    '
    Public Property XMLElementName() As String Implements iXMLItem.XMLElementName
        Get
            Return ElementName
        End Get
        Set(ByVal value As String)
            ElementName = value
        End Set
    End Property
    '
    Public Sub ReadXML(ByVal XMLNode As System.Xml.XmlNode) Implements iXMLItem.ReadXML
        ' The node must be named ElementName, so a reader must set XMLElementName to the name used
        ' when writing. A mismatch is reported through XMLTagError and nothing is read.
        If XMLNode.Name = ElementName Then
            If XMLNode.HasChildNodes Then
                Dim i As Integer
                Dim nde As System.Xml.XmlNode
                Dim TagName As String           'File
                Dim TagValue As String          'filename.ext
                Dim fle As dtFile
                ' Children are appended in document order to whatever the collection already
                ' holds, since nothing is cleared first. Every "file" child, matched
                ' case-insensitively, becomes a dtFile built from its GetItem text; any other tag
                ' is reported and skipped.
                For i = 0 To XMLNode.ChildNodes.Count - 1
                    nde = XMLNode.ChildNodes.Item(i)
                    TagName = nde.Name
                    TagValue = GetItem(nde)
                    Select Case LCase(TagName)
                        Case "file"
                            fle = New dtFile(TagValue)
                            Add(fle)
                        Case Else
                            XMLTagError(TagName, ElementName & " tag")
                    End Select
                Next i
            End If
        Else
            XMLTagError(XMLNode.Name, ElementName)
        End If
    End Sub
    '
    Public Sub WriteXML(ByVal doc As System.Xml.XmlDocument, ByVal owner As System.Xml.XmlElement) Implements iXMLItem.WriteXML
        Dim OwnerElement As System.Xml.XmlElement
        Dim i As Integer
        Dim fle As iXMLItem
        '
        OwnerElement = doc.CreateElement(ElementName)
        owner.AppendChild(OwnerElement)

        'Add Each File Name as a separate tag
        For i = 1 To Count()
            fle = Item(i)
            fle.WriteXML(doc, OwnerElement)
        Next
    End Sub
End Class
