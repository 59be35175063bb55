Option Explicit On
Imports quadaRa.Functions
Imports System.ComponentModel
Imports System.Xml
Imports System.Windows.Forms
''' <summary>
''' Wraps an XML resource file as a cached list of strings with one default. It feeds a combo
''' box and reloads the list after the external editor has run.
''' </summary>
Public Class dtXMLResourceFile
    Inherits dtResourceFile
    ''' <summary>
    ''' Replaced with a fresh document on every read, so a failed or missing load leaves it
    ''' empty rather than holding old content.
    ''' </summary>
    Dim doc As XmlDocument
    Private mFileName As String
    'Values
    Dim Strings() As String
    ''' <summary>
    ''' Set only while the list is rebuilt. It is reset to empty first, and if several items are
    ''' marked as default, the last one read wins.
    ''' </summary>
    Dim DefaultString As String = ""

    Public Sub New(ByVal FileName As String, ByVal Edit As Boolean, Optional ByVal Common As Boolean = False)
        MyBase.New(FileName, Edit, Common)
        mFileName = FileName
        'strings does not exist yet
        Strings = Nothing
    End Sub
    Public Overrides Function DataTypeDesc() As String
        Return "XML Resource File"
    End Function
    ''' <summary>
    ''' Reads GetStringsArray only for its side effect of filling DefaultString. While Strings
    ''' is cached, the default from the last load is returned unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultValue() As String
        Get
            'load strings
            Strings = GetStringsArray
            Return DefaultString
        End Get
    End Property
    ''' <summary>
    ''' Runs the editor on this file, waits for it to close, then rebuilds the combo. If the
    ''' editor path does not exist, it asks the user for one instead and does not launch the
    ''' editor in this call.
    ''' </summary>
    Public Overrides Sub Edit(ByVal Combo As ComboBox)
        ProgServices.MouseHourGlass()
        Dim RFEditor As New dtFile("")
        Combo.DroppedDown = False
        ' Run Resource File Editor
        RFEditor.Value = Config.GetSetting(ProgServices.ProgramName, "ResourceFileEditor", "Location")
        ' An empty setting means none was stored yet, so the built-in path is written back and
        ' used from then on.
        If RFEditor.Value = "" Then
            RFEditor.Value = "C:\Program Files\Northwind Tools\ResourceFileEditor\ResourceFileEditor.exe"
            Config.SaveSetting(ProgServices.ProgramName, "ResourceFileEditor", "Location", RFEditor.Value)
        End If
        If RFEditor.Exists Then
            Try
                Dim execstring As String
                ' Both paths are wrapped in double quotes so that paths containing spaces each
                ' stay a single argument.
                execstring = """" & RFEditor.Value & """ " & """" & FullName & """"
                ' The last argument makes Shell wait until the editor exits, so the reload
                ' below sees the saved changes.
                Shell(execstring, AppWinStyle.NormalFocus, True)
            Catch ex As Exception
                Msg.FileErr("Edit Resource File", "Error editing resource file", ex)
            End Try
            ' have to refresh the strings array
            Strings = Nothing
            ' wipe the combo
            Combo.Items.Clear()
            'reload
            SetCombo(Combo)
        Else
            Msg.ProgMsg("Resource File Editor not found", _
                    vbCrLf & "Location " & RFEditor.Value & vbCrLf & _
                    "Please locate ResourceFileEditor", MsgBoxStyle.OkOnly)
            ' If the dialog is cancelled, an empty path is saved, so the next Edit falls back
            ' to the built-in path again.
            RFEditor.Value = GetRFEditor()
            Config.SaveSetting(ProgServices.ProgramName, "ResourceFileEditor", "Location", RFEditor.Value)
        End If
        RFEditor = Nothing
        ProgServices.MouseNormal()
    End Sub
    ''' <summary>
    ''' Lets the user pick the editor executable; the filter only shows files with exactly that
    ''' name.
    ''' </summary>
    Private Function GetRFEditor() As String
        Dim Editor As New OpenFileDialog
        Dim AllValid As String
        Editor.Title = "Select file"
        AllValid = "ResourceFileEditor.exe"
        AllValid = "Resource File Editor (" & AllValid & ")|" & AllValid
        Editor.Filter = AllValid
        Editor.FilterIndex = 1
        Editor.RestoreDirectory = True
        If Editor.ShowDialog() = DialogResult.OK Then
            Return Editor.FileName
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Adds items without clearing the combo first, so callers that refill an existing combo
    ''' must clear it themselves, as Edit does.
    ''' </summary>
    Public Overrides Sub SetCombo(ByVal Combo As ComboBox)
        Combo.BeginUpdate()
        Strings = GetStringsArray
        Combo.Sorted = True
        Combo.Items.AddRange(Strings)
        ' When editing is allowed, the combo accepts typed text as well as the listed choices.
        If CanEdit = True Then
            Combo.DropDownStyle = ComboBoxStyle.DropDown
        End If
        Combo.EndUpdate()
    End Sub
    Public Overrides ReadOnly Property GetStringsArray() As String()
        Get
            ' The file is parsed only when the cache is empty; Edit sets it to Nothing to
            ' force a fresh read.
            If Strings Is Nothing Then
                DefaultString = ""
                Dim Contents As String = ""
                Dim i As Integer
                Try
                    ReadXMLFile()
                    Dim Main_Node As XmlNode = doc
                    Dim ROOT_Node As XmlNode = GetNode(Main_Node, "ixbero_Systems_PDM_collections")
                    ' Accepts either of two root element names, trying the first before the
                    ' other.
                    If ROOT_Node Is Nothing Then
                        ROOT_Node = GetNode(Main_Node, "API_Systems_PDM_collections")
                    End If
                    Dim Res_Node As XmlNode = GetNode(ROOT_Node, "ResourceFile")
                    Dim item_Node, frames_Node, rf_Node, main_text_Node As XmlNode
                    Dim rf_text As String
                    If Not Res_Node Is Nothing Then
                        If Res_Node.HasChildNodes Then
                            'go through levels
                            For i = 0 To Res_Node.ChildNodes.Count - 1
                                ' Only RF children count; each holds an Item whose text child
                                ' supplies the value.
                                If Res_Node.ChildNodes().Item(i).Name = "RF" Then
                                    rf_Node = (Res_Node.ChildNodes().Item(i))
                                    item_Node = GetNode(rf_Node, "Item")
                                    main_text_Node = GetNode(item_Node, "text")
                                    rf_text = XMLFunctions.GetItem(main_text_Node)
                                    ' Texts starting with "[" or "<CONTROL" are left out of
                                    ' the list, yet such a text can still become the default
                                    ' below.
                                    If Not ((rf_text.StartsWith("[")) OrElse (rf_text.StartsWith("<CONTROL"))) Then
                                        Contents &= rf_text & vbCr
                                    End If
                                    frames_Node = GetNode(item_Node, "IsDefault")
                                    If Not frames_Node Is Nothing Then
                                        If XMLFunctions.GetItem(frames_Node) = "True" Then
                                            DefaultString = rf_text
                                        End If
                                    End If
                                End If
                            Next i
                        End If
                    End If
                Catch ex As Exception
                    Msg.FileErr("XML Resource File", "Unable to read file", ex)
                End Try
                ' Every kept text ends with vbCr, so texts A and B give "A" vbCr "B" vbCr,
                ' which splits into A, B and an empty last entry. On a read error, the texts
                ' gathered before the error are still kept.
                Strings = Split(Contents, vbCr)
            End If

            Return Strings
        End Get
    End Property
    ''' <summary>
    ''' Returns False only when loading throws. A missing file is reported but still returns
    ''' True, leaving an empty document.
    ''' </summary>
    Private Function ReadXMLFile() As Boolean
        ReadXMLFile = False
        doc = New XmlDocument()
        Dim FileDetails As New dtFile(FullName)
        If FileDetails.Exists Then
            Try
                Using reader As New XmlTextReader(FullName)
                ' With no resolver, the reader does not fetch external DTDs or entities named
                ' in the file.
                reader.XmlResolver = Nothing
                doc.Load(reader)
                reader.Close()
                End Using
            Catch ex As Exception
                Msg.FileErr("ResourceFile", "Unable to read " & mFileName & " file", ex)
                Exit Function
            End Try
        Else
            Msg.ProgErr("ResourceFile", "Does not exist " & mFileName, MsgBoxStyle.OkOnly)
        End If
        ReadXMLFile = True
    End Function
    ''' <summary>
    ''' Searches direct children only, and since the loop never stops early, it returns the last
    ''' match. A Nothing parent or no match gives Nothing, so lookups chained from a missing
    ''' node also yield Nothing.
    ''' </summary>
    Private Function GetNode(ByVal XMLNode As XmlNode, ByVal ElementName As String) As XmlNode
        Dim ItemNode As XmlNode = Nothing
        Dim i As Integer
        If Not XMLNode Is Nothing Then
            If XMLNode.HasChildNodes Then
                For i = 0 To XMLNode.ChildNodes.Count - 1
                    If XMLNode.ChildNodes.Item(i).Name = ElementName Then
                        ItemNode = XMLNode.ChildNodes().Item(i)
                    End If
                Next i
            End If
        End If
        Return ItemNode
    End Function
End Class
