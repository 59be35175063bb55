Imports System.Xml
Public Interface iXMLItem
    ''' <summary>
    ''' The document is passed because new XmlElement nodes must be created through its factory
    ''' methods.
    ''' </summary>
    Sub WriteXML(ByVal doc As XmlDocument, _
                  ByVal owner As XmlElement)

    Sub ReadXML(ByVal XMLNode As XmlNode)


    Property XMLElementName() As String

End Interface
