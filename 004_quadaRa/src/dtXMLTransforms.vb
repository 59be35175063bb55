Option Strict On
Imports System.Xml
''' <summary>
''' Holds the user stylesheet folder and prefix settings, reads and writes them as an XML
''' element, and runs XSLT transforms that produce HTML.
''' </summary>
Public Class dtXMLTransforms
    Private mXSLTUserFolder As New dtDirectory("")
    ''' <summary>
    ''' Starts as "###" until ReadXML loads a stored prefix.
    ''' </summary>
    Private mPrefix As New dtString("###")
    ''' <summary>
    ''' Name of the element that WriteXML creates and ReadXML expects, which keeps the two in
    ''' step.
    ''' </summary>
    Private elementname As String = "StylesheetInfo"
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Shows the transform form modally, passing the stored folder and prefix objects, and
    ''' disposes the form once the dialog closes.
    ''' </summary>
    Public Sub Run(ByVal FileName As String, ByVal SelectionFileName As dtFile, ByVal XSLTFolder As String)
        Dim transbox As New frmXMLTransform(FileName, SelectionFileName, XSLTFolder, mXSLTUserFolder, mPrefix)
        transbox.ShowDialog()
        transbox.Dispose()
    End Sub
    ''' <summary>
    ''' Shared, so it does not use instance settings. The user picks a stylesheet starting in
    ''' DefaultFolder, then an HTML file name starting in the input file's folder, and the input
    ''' is transformed into that file.
    ''' </summary>
    Public Shared Sub RunSingle(ByVal Filename As dtFile, ByVal DefaultFolder As String)
        ' get stylesheet
        Dim Folder As New dtFile(DefaultFolder)
        If Folder.Exists Then
            Dim SH As New IO.FileIO
            SH.InitialDirectory = Folder.Value
            SH.Title = "Select XSLT Stylesheet"
            SH.Open("XSLT Stylesheet", "xsl", "xslt", "*")
            ' If the stylesheet dialog is cancelled, the method ends here with no message.
            If SH.FileExists Then
                Dim Filter As String
                Dim OutFile As String = Nothing
                'get output
                SH.Title = "Specify HTML output file name"
                SH.InitialDirectory = Filename.FileDirectory
                Filter = Functions.File.Filter("Web Page", "html", "html", "*")
                ' A False result means no output name was chosen, so nothing is written.
                If SH.GetSaveAsFileName(OutFile, Filter, "") Then
                    ' Transform the Xml document to the requested
                    ' target (the HTML file).
                    Dim writer As System.IO.StreamWriter = Nothing
                    Try
                        Dim xslt As New System.Xml.Xsl.XslTransform
                        xslt.Load(SH.FileName)
                        writer = New System.IO.StreamWriter(OutFile)
                        ' No arguments or resolver are passed to the stylesheet. The input
                        ' file is parsed as an XPathDocument and the result goes straight to
                        ' the output file.
                        xslt.Transform(New System.Xml.XPath.XPathDocument(Filename.Value), Nothing, writer, Nothing)
                        writer.Close()
                        Functions.Msg.ProgMsg("XSLT Transform complete", "File created" & vbCrLf & OutFile, MsgBoxStyle.OkOnly)
                    Catch ex As Exception
                        If Not writer Is Nothing Then writer.Close()
                        Functions.Msg.FileErr("XSLT Transform", "Unable to create output", ex)
                    End Try

                End If
            End If
        Else
            Functions.Msg.ProgMsg("Transform", "The folder where XSLT stylesheets should be stored does not exist" & vbCrLf & _
                Folder.FullName, MsgBoxStyle.OkOnly)
        End If
    End Sub
    ''' <summary>
    ''' Child names are lower-cased before matching, so "UserXSLTFolder" and "userxsltfolder"
    ''' both load. Unknown children are reported and skipped, and a wrongly named node is
    ''' reported without loading anything.
    ''' </summary>
    Public Sub ReadXML(ByVal XMLNode As XmlNode)
        ' should never have been called if undefined
        If XMLNode.Name = elementname Then
            If XMLNode.HasChildNodes Then
                Dim i As Integer
                For i = 0 To XMLNode.ChildNodes.Count - 1
                    Dim Node As XmlNode = XMLNode.ChildNodes().Item(i)
                    Dim name As String = Node.Name
                    Dim Value As String = XMLFunctions.GetItem(Node)
                    Select Case LCase(name)
                        Case "userxsltfolder"
                            mXSLTUserFolder.Value = Value
                        Case "prefix"
                            mPrefix.Value = Value
                        Case Else
                            ' unidentified TAG:
                            XMLFunctions.XMLTagError(name, elementname & " tag")
                    End Select
                Next i
            End If
        Else
            ' tag appears in wrong node!!
            XMLFunctions.XMLTagError(XMLNode.Name, elementname)
        End If
    End Sub

    ''' <summary>
    ''' Appends a new element under owner that holds both settings, using the names ReadXML
    ''' matches.
    ''' </summary>
    Public Sub WriteXML(ByVal doc As XmlDocument, ByVal owner As XmlElement)
        Dim Node As XmlElement = doc.CreateElement(elementname)
        owner.AppendChild(Node)
        XMLFunctions.AddOptionalItem("UserXSLTFolder", mXSLTUserFolder.ToString, doc, Node)
        XMLFunctions.AddOptionalItem("Prefix", mPrefix.ToString, doc, Node)
    End Sub
End Class
