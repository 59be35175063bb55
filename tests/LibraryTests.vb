' Tests drive library calls the way a caller would, with no person present: a nested User class
' runs a timer that answers whichever modal box the call under test opens. Each User takes one
' step per box, in the order the boxes appear. Once the steps are used up, or a step throws, the
' box is simply closed. Answered counts the boxes seen, so a test can assert how many boxes a call
' showed. Pick and Press build steps for dialogs, and Find looks up a named control at any depth.
' Files are written under folders from NewFolder, and settings the tests change are put back in
' Finally blocks.
Imports quadaRa
Imports System.IO

''' <summary>The library's calls that no screen of Menu Designer opens, driven as a caller drives them.</summary>
Public Class LibraryTests
    Inherits ProgramSetup

    ''' <summary>
    ''' Answers the modal boxes the code opens as a user would: the top one goes to the next step,
    ''' or is closed once the steps are used up (or one fails). Answered counts the boxes seen.
    ''' </summary>
    Private Class User
        Implements IDisposable
        ''' <summary>
        ''' A Windows Forms timer ticks through the message loop, and ShowDialog keeps that loop
        ''' running, so Tick can reach a box while the call that opened it is still blocked in it.
        ''' </summary>
        Private WithEvents T As New Timer With {.Interval = 200}
        ''' <summary>
        ''' Step n receives the nth box seen; a test that expects more boxes than steps relies on
        ''' the extra ones being closed.
        ''' </summary>
        Private Steps() As Action(Of Form)
        Public Answered As Integer
        ''' <summary>
        ''' With no arguments Steps is an empty array, so every box met is closed, as in New User().
        ''' </summary>
        Sub New(ParamArray Steps() As Action(Of Form))
            Me.Steps = Steps
            T.Start()
        End Sub
        ''' <summary>
        ''' When no modal form is open the tick returns at once and Answered stays the same.
        ''' </summary>
        Private Sub T_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles T.Tick
            Dim Top As Form = Nothing
            For Each F As Form In Application.OpenForms
                ' Later entries in OpenForms overwrite earlier ones, so a box opened from inside
                ' another box is the one answered.
                If F.Modal Then Top = F
            Next
            If Top Is Nothing Then Return
            ' The count is raised before the step runs, so Answered - 1 indexes the step for this
            ' box: the first box gets Steps(0).
            Answered += 1
            Try
                ' With two steps, boxes one and two run them and a third box is closed; that is
                ' why RunSingle expects Answered to be 3.
                If Answered <= Steps.Length Then Steps(Answered - 1)(Top) Else Top.Close()
            Catch
                ' A failing step, such as Press finding no button with that text, still closes the
                ' box, so the blocked call returns and the test's own asserts report the problem.
                Top.Close()
            End Try
        End Sub
        Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the timer ends the answering; tests hold User in Using so boxes after the
            ' block are left alone.
            T.Dispose()
        End Sub
    End Class

    ''' <summary>A file dialog's step: types Name as the file name and presses Button.</summary>
    Private Shared Function Pick(ByVal Name As String, ByVal Button As String) As Action(Of Form)
        ' Every editable drop-down combo in the dialog gets the name, since that is where the file
        ' dialog takes a typed file name; the named button is pressed afterwards.
        Return Sub(F)
                   For Each C As ComboBox In F.Controls.OfType(Of ComboBox)
                       If C.DropDownStyle = ComboBoxStyle.DropDown Then C.Text = Name
                   Next
                   Press(F, Button)
               End Sub
    End Function

    Private Shared Sub Press(ByVal F As Control, ByVal Button As String)
        ' First throws when no button has exactly this text; inside a step, User turns that into
        ' closing the box.
        F.Controls.OfType(Of Button).First(Function(B) B.Text = Button).PerformClick()
    End Sub

    Private Shared Function Find(ByVal Parent As Control, ByVal Name As String) As Control
        ' Find searches all descendants, and indexing (0) throws when no control has that name, so
        ' a renamed control fails the test.
        Return Parent.Controls.Find(Name, True)(0)
    End Function

#Region "XML"
    <Fact>
    Public Sub XMLValidatorChecksAFileAgainstItsSchema()
        Dim Dir As String = NewFolder()
        File.WriteAllText(Dir & "/t.xsd", "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema' targetNamespace='urn:t' elementFormDefault='qualified'>" &
            "<xs:element name='list'><xs:complexType><xs:sequence><xs:element name='n' type='xs:int' maxOccurs='unbounded'/></xs:sequence></xs:complexType></xs:element></xs:schema>")
        File.WriteAllText(Dir & "/good.xml", "<list xmlns='urn:t'><n>1</n></list>")
        ' Each of the seven values a to g fails xs:int, giving more errors than the validator
        ' lists.
        File.WriteAllText(Dir & "/bad.xml", "<list xmlns='urn:t'><n>a</n><n>b</n><n>c</n><n>d</n><n>e</n><n>f</n><n>g</n></list>")
        Dim V As New XMLValidator
        Assert.Equal(XMLValidator.SchemaError.Failed, V.CheckFile(Dir & "/bad.xml", "urn:t", Dir & "/t.xsd"))
        ' Five errors are listed, the sixth ends the check.
        Assert.Contains("Error[5]", V.Message)
        Assert.DoesNotContain("Error[6]", V.Message)
        Assert.Contains("More than five errors", V.Message)
        ' A passing check leaves Message empty after the failed one, so one validator can be
        ' reused across files.
        Assert.Equal(XMLValidator.SchemaError.OK, V.CheckFile(Dir & "/good.xml", "urn:t", Dir & "/t.xsd"))
        Assert.Equal("", V.Message)
        Assert.Equal("list", V.Document.DocumentElement.Name)
        ' A missing schema file gives Installation, not Failed.
        Assert.Equal(XMLValidator.SchemaError.Installation, V.CheckFile(Dir & "/good.xml", "urn:t", Dir & "/none.xsd"))
    End Sub

    ''' <summary>
    ''' The output shows how many n elements the input held, which tells a test which file was
    ''' transformed: data.xml gives "2 items".
    ''' </summary>
    Private Const Xslt As String = "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>" &
        "<xsl:template match='/'><html><body><xsl:value-of select='count(//n)'/> items</body></html></xsl:template></xsl:stylesheet>"

    <Fact>
    Public Sub RunSingleTransformsTheFileIntoTheHTMLFileTheUserNames()
        Dim Dir As String = NewFolder()
        File.WriteAllText(Dir & "/count.xsl", Xslt)
        File.WriteAllText(Dir & "/data.xml", "<list><n>1</n><n>2</n></list>")
        ' The first step picks the stylesheet in an Open dialog and the second names the output in
        ' a Save dialog.
        Using U As New User(Pick(Dir & "/count.xsl", "Open"), Pick(Dir & "/out.html", "Save"))
            dtXMLTransforms.RunSingle(New dtFile(Dir & "/data.xml"), Dir)
            Assert.Equal(3, U.Answered)
        End Using
        Assert.Contains("2 items", File.ReadAllText(Dir & "/out.html"))
        ' Without the stylesheet folder the user is told so and asked nothing.
        Using U As New User()
            ' The stylesheet folder passed here does not exist.
            dtXMLTransforms.RunSingle(New dtFile(Dir & "/data.xml"), Dir & "/none")
            Assert.Equal(1, U.Answered)
        End Using
    End Sub

    <Fact>
    Public Sub TransformDialogWritesOneHTMLFilePerTickedStylesheet()
        ' Stylesheets come from two places: Dir, passed to Run as the program's folder, and
        ' UserDir, named in the settings.
        Dim Dir As String = NewFolder(), UserDir As String = NewFolder()
        File.WriteAllText(Dir & "/count.xsl", Xslt)
        File.WriteAllText(UserDir & "/copy.xsl", Replace(Xslt, "items", "copied"))
        File.WriteAllText(Dir & "/sales.xml", "<list><n>1</n><n>2</n><n>3</n></list>")
        File.WriteAllText(Dir & "/sel.xml", "<list><n>1</n></list>")
        Dim Settings As New dtXMLTransforms, Doc As New Xml.XmlDocument
        ' The tag is read in lower case here; WriteXML writes it as UserXSLTFolder.
        Doc.LoadXml("<StylesheetInfo><userxsltfolder>" & UserDir & "</userxsltfolder></StylesheetInfo>")
        Settings.ReadXML(Doc.DocumentElement)
        Dim Rows As Integer, RunAtStart As Boolean
        Dim TickAllAndRun As Action(Of Form) =
            Sub(F)
                ' The step records the row count and whether Run was enabled before it ticks
                ' anything, then ticks every stylesheet, runs them and closes the dialog.
                Dim List As ListView = Find(F, "ListView1"), Run As Button = Find(F, "cmdRun")
                Rows = List.Items.Count
                RunAtStart = Run.Enabled
                For Each Row As ListViewItem In List.Items
                    Row.Checked = True
                Next
                Run.PerformClick()
                Press(F, "Close")
            End Sub
        Using U As New User(TickAllAndRun)
            ' The data file in the program's backslash form: its folder is where the files go.
            Settings.Run(Dir & "\sales.xml", New dtFile(Dir & "/sel.xml"), Dir)
            Assert.Equal(1, U.Answered)
        End Using
        ' One row for count.xsl in Dir and one for copy.xsl in UserDir.
        Assert.Equal(2, Rows)
        Assert.False(RunAtStart)
        ' Files are named by data file and stylesheet; the selection file is the input.
        Assert.Contains("1 items", File.ReadAllText(Dir & "/salescount.html"))
        Assert.Contains("1 copied", File.ReadAllText(Dir & "/salescopy.html"))
        Dim Out As New Xml.XmlDocument
        Out.AppendChild(Out.CreateElement("root"))
        Settings.WriteXML(Out, Out.DocumentElement)
        ' The folder read with forward slashes comes back with backslashes and a trailing
        ' backslash.
        Assert.Equal(Replace(UserDir, "/", "\") & "\", Out.SelectSingleNode("//UserXSLTFolder").InnerText)
        ' Prefix holds the data file's name without its extension, the first part of each output
        ' name.
        Assert.Equal("sales", Out.SelectSingleNode("//Prefix").InnerText)
    End Sub

    <Fact>
    Public Sub XMLCollectionReadsFileTagsAndWritesEachItem()
        Dim Doc As New Xml.XmlDocument
        ' File and file are both read as items; Other is not, and it is reported in one box.
        Doc.LoadXml("<ListOfXMLItems><File>a.htm</File><file>b.htm</file><Other/></ListOfXMLItems>")
        Dim C As New dtXMLCollection
        Using U As New User()
            C.ReadXML(Doc.DocumentElement)
            Assert.Equal(1, U.Answered)
        End Using
        Assert.Equal(2, C.Count)
        Assert.Equal("b.htm", CType(C.Item(2), dtFile).Value)
        Dim Out As New Xml.XmlDocument
        Out.AppendChild(Out.CreateElement("root"))
        C.WriteXML(Out, Out.DocumentElement)
        Dim Back As New dtXMLCollection
        ' WriteXML adds one element under root, and FirstChild is that element, read back into a
        ' fresh collection.
        Back.ReadXML(Out.DocumentElement.FirstChild)
        Assert.Equal(2, Back.Count)
        Assert.Equal("b.htm", CType(Back.Item(2), dtFile).Value)
        ' After this Add, c.htm stands second, and the next assert shows the filter it gets for
        ' the extension htm.
        C.Add(New dtFile("c.htm", "htm", ""), "c", C.Item(2), C.Item(1))
        Assert.Equal("c.htm", CType(C.Item(2), dtFile).Value)
        Assert.Equal("File (*.htm)|*.htm|All Files (*.*)|*.*", CType(C.Item(2), dtFile).Filter)
        C.Clear()
        Assert.Equal(0, C.Count)
    End Sub

    <Fact>
    Public Sub XMLResourceFileListsItsTextsAndDefault()
        ' A unique name keeps the test file apart from real resources in the shared folder;
        ' Finally deletes it.
        Dim Name As String = "libtest" & Guid.NewGuid.ToString("N") & ".xml"
        Dim Path As String = Replace(Functions.File.SharedResources, "\", "/") & "/" & Name
        ' Three RF items, one marked IsDefault, and an Other element that raises no box.
        File.WriteAllText(Path, "<API_Systems_PDM_collections><ResourceFile><RF><Item><text>Pear</text></Item></RF>" &
            "<RF><Item><text>Apple</text><IsDefault>True</IsDefault></Item></RF><RF><Item><text>[sort]</text></Item></RF><Other/></ResourceFile></API_Systems_PDM_collections>")
        Try
            Using U As New User()
                Dim R As New dtXMLResourceFile(Name, True, True)
                Assert.Equal("Apple", R.DefaultValue)
                Dim Combo As New ComboBox
                R.SetCombo(Combo)
                ' The combo lists a blank entry, then Apple and Pear in alphabetical order; the
                ' [sort] item is not among the entries.
                Assert.Equal(New String() {"", "Apple", "Pear"}, Combo.Items.Cast(Of String).ToArray)
                Assert.Equal(ComboBoxStyle.DropDown, Combo.DropDownStyle)
                Assert.Equal(0, U.Answered)
            End Using
        Finally
            File.Delete(Path)
        End Try
    End Sub

    <Fact>
    Public Sub ClassificationReadsBackOnlyWhatPassesItsSchema()
        ' The schema exists only during the inner Try, so the first read runs with no schema at
        ' all.
        Dim Xsd As String = Replace(Functions.File.SharedResources, "\", "/") & "/classselection10.xsd"
        Dim Dir As String = NewFolder()
        Dim C As New dtClassification(""), Back As New dtClassification("")
        Using U As New User()
            C.Add("Classes -> Fasteners -> Bolts", "parts.xml", "K1")
            C.Add("Classes -> Tools", "parts.xml", "K2")
            ' One entry per top class: the later one replaces it. Another class file is refused.
            C.Add("Classes -> Fasteners -> Nuts", "parts.xml", "K3")
            C.Add("Classes -> Paint", "other.xml", "K4")
            C.FileWrite(Dir & "/sel.xml")
            ' bad.xml is sel.xml with the Classification element renamed, which the schema's
            ' sequence does not accept.
            File.WriteAllText(Dir & "/bad.xml", Replace(File.ReadAllText(Dir & "/sel.xml"), "Classification", "Other"))
            ' Without its schema the file is refused.
            Assert.False(Back.FileRead(Dir & "/sel.xml"))
            Assert.Equal(2, U.Answered)
            ' The schema checks only the outer structure: a quadaRa_PDM_collections root holding
            ' one Classification element whose children are skipped.
            File.WriteAllText(Xsd, "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema' targetNamespace='http://www.quadara.example/xml/ClassSelection' elementFormDefault='qualified'>" &
                "<xs:element name='quadaRa_PDM_collections'><xs:complexType><xs:sequence><xs:element name='Classification'><xs:complexType><xs:sequence>" &
                "<xs:any processContents='skip' maxOccurs='unbounded'/></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:schema>")
            Try
                ' Nor is a file its schema does not allow.
                Assert.False(Back.FileRead(Dir & "/bad.xml"))
                Assert.True(Back.FileRead(Dir & "/sel.xml"))
            Finally
                File.Delete(Xsd)
            End Try
            ' Answered counts boxes over the whole block, from the refused Add onwards.
            Assert.Equal(3, U.Answered)
        End Using
        ' Value drops the leading "Classes -> " and ends each entry with ";"; Nuts replaced Bolts
        ' in the Fasteners entry, which stays first, and Paint is absent because other.xml was
        ' refused.
        Assert.Equal("Fasteners -> Nuts;Tools;", Back.Value)
        Assert.Equal("K3;K2;", Back.Keys)
        Assert.Equal("parts.xml", Back.Filename)
    End Sub
#End Region

#Region "CSV and text"
    <Fact>
    Public Sub CSVReadsBackWhatItCoded()
        Dim Day As New Date(2021, 3, 5, 10, 30, 0)
        ' The Code results are joined into one line and the Get calls read them back in the same
        ' order; the string holds a comma, quotes and a line break so that quoting is exercised.
        Dim V As New CSV(CSV.CodeString("a, ""b""" & vbCrLf & "c") & CSV.CodeBoolean(True) & CSV.CodeInteger(-42) &
            CSV.CodeDate(Day) & CSV.CodeSingle(2.5) & CSV.CodeColour(Color.Red) & CSV.CodeHTML("x<y"))
        Assert.Equal("a, ""b""" & vbCrLf & "c", V.GetString)
        Assert.True(V.GetBoolean)
        Assert.Equal(-42, V.GetInteger)
        Assert.Equal(Day, V.GetDate)
        Assert.Equal(2.5!, V.GetSingle)
        Assert.Equal(Color.Red.ToArgb, V.GetColour.ToArgb)
        Assert.Equal("x<y", V.GetHTML)
        ' isEmpty is True once every coded item has been read.
        Assert.True(V.isEmpty)
        Dim S As New CSV("1;two")
        ' The separator is set after construction and still governs the first read.
        S.Separator = ";"
        Assert.Equal(1, S.GetInteger)
        Assert.Equal("two", S.GetString)
        ' A number is read back the same where the decimal mark is a comma.
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' de-DE writes 2.5 as "2,5", which would clash with the comma separator if the number
            ' were coded by culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Assert.Equal(2.5!, New CSV(CSV.CodeSingle(2.5)).GetSingle)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub CSVAsksForMoreLinesUntilAQuotedItemCloses()
        ' Each time a quoted item is still open at the end of a line, the handler supplies the
        ' next line from this queue.
        Dim More As New Queue(Of String)({"second", "third"", next"})
        Dim V As New CSV("""first")
        AddHandler V.ItemSpansLine, Sub(e As CSVItemSpansLineArg) e.NewLine = More.Dequeue
        Using U As New User()
            ' The pieces are joined with line breaks, and the quote closing in "third" lets "next"
            ' be read as the following item.
            Assert.Equal("first" & vbCrLf & "second" & vbCrLf & "third", V.GetString)
            Assert.Equal("next", V.GetString)
            Assert.Equal(0, U.Answered)
            ' An unreadable value is reported once, when the next line begins.
            V.NewLine("T,maybe,F")
            ' T reads as True; the next read meets "maybe", gives False, and shows no box until
            ' NewLine.
            Assert.True(V.GetBoolean)
            Assert.False(V.GetBoolean)
            V.NewLine("")
            Assert.Equal(1, U.Answered)
        End Using
    End Sub

    <Fact>
    Public Sub CharsEscapeAndTrimXMLText()
        ' The text holds every character that XML escaping touches, plus others that must pass
        ' through unchanged.
        Dim Text As String = "a-b<c>=""d"" + 'e' 50% 1:2 & f"
        Assert.Equal(Text, Functions.Chars.FromXML(Functions.Chars.ToXML(Text)))
        ' FromXML decodes one level only: "&amp;lt;" becomes "&lt;", not "<".
        Assert.Equal("a&lt;b", Functions.Chars.FromXML("a&amp;lt;b"))
        ' Spaces, tabs and line breaks at either end are trimmed; the inner space stays.
        Assert.Equal("x y", Functions.Chars.FromXML(vbCrLf & " " & vbTab & "x y " & vbCrLf & " "))
        ' Numbers are four digits wide, followed by a colon.
        Assert.Equal("0001:a" & vbCrLf & "0002:b", Functions.Chars.AddLineNumbers("a" & vbCrLf & "b"))
        ' Each delimited section is removed along with its delimiters.
        Assert.Equal("ace", Functions.Chars.RemoveSection("a<b>c<d>e", "<", ">"))
    End Sub

    <Fact>
    Public Sub CompressKeepsWordsOperatorsAndQuotes()
        Dim File As String = NewFolder() & "/menu.html"
        System.IO.File.WriteAllText(File, "<p>Menu <b>Designer</b> here</p>" & vbCrLf & "x = a - -b;" & vbCrLf & "s = '")
        ' Compress rewrites the file in place.
        quadaRa.HTMLfile.Compress(File)
        Dim Text As String = System.IO.File.ReadAllText(File)
        Assert.Contains("Menu <b>Designer</b> here", Text)
        ' Spaces around "=" and the first "-" go, but the one between the two minus signs stays,
        ' so "- -b" does not become "--b".
        Assert.Contains("a- -b;", Text)
        ' An unclosed quote at the end of the file is kept.
        Assert.EndsWith("s='", Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub LeftRightPlacesTextAtBothEnds()
        ' Two letters at each end of a 10 wide line leave 6 spaces between.
        Assert.Equal("AB      CD", LeftRight.getLeftRight("AB", "CD", 10))
        Dim Line1 As String = "", Line2 As String = ""
        ' A line of 60 x's, a space and 30 y's splits after the space, which stays on the first
        ' line.
        LeftRight.SplitText(StrDup(60, "x") & " " & StrDup(30, "y"), Line1, Line2)
        Assert.Equal(StrDup(60, "x") & " ", Line1)
        Assert.Equal(StrDup(30, "y"), Line2)
        ' A line with no space stays whole.
        LeftRight.SplitText(StrDup(90, "z"), Line1, Line2)
        Assert.Equal(StrDup(90, "z"), Line1)
        Assert.Equal("", Line2)
    End Sub

    <Fact>
    Public Sub UniqueKeyFollowsTheHighestKeySeenAndArraysRotate()
        ' NextKey gives one more than the highest number seen after the prefix.
        Dim K As New UniqueKey("N")
        K.SetHighest("N12")
        ' A lower key does not lower the highest, so the next key is N13, not N4.
        K.SetHighest("N3")
        Assert.Equal("N13", K.NextKey)
        Assert.Equal("N14", K.NextKey)
        Dim A() As Integer = {1, 2, 3, 4}
        ' Moving up by 2 brings the last two elements to the front: {1,2,3,4} becomes {3,4,1,2}.
        Functions.Arrays.CycleUpElementsInt(A, 2)
        Assert.Equal(New Integer() {3, 4, 1, 2}, A)
    End Sub

    <Fact>
    Public Sub PackingTakesTheFilesOfAFolderThatHoldsOnlyFolders()
        Dim Dir As String = NewFolder()
        ' site holds no files of its own, only the folder sub, which holds the page.
        System.IO.Directory.CreateDirectory(Dir & "/site/sub")
        File.WriteAllText(Dir & "/site/sub/page.htm", "text")
        Using U As New User()
            ' Paths are given in the program's backslash form; the last argument is a list of
            ' names passed along with the folder.
            Functions.File.Concat("Packing", Dir & "\site", Dir & "\packed.con", New String() {"_themes"})
            Assert.Equal(0, U.Answered)
        End Using
        Assert.Contains("page.htm", File.ReadAllText(Dir & "/packed.con"))
    End Sub

    <Fact>
    Public Sub ImageListKeepsOneImageANameWhenAFolderIsReadAgain()
        Dim Dir As String = NewFolder()
        ' Two different images, copied from the program's images folder.
        File.Copy(Functions.File.AppPath & "/images/doc1.gif", Dir & "/a.gif")
        File.Copy(Functions.File.AppPath & "/images/foldopen.gif", Dir & "/b.gif")
        Dim L As New UserImageList
        L.GetImages(Dir, "*.gif")
        L.LoadAll()
        L.GetImages(Dir, "*.gif")
        L.LoadAll()
        ' Reading and loading the same folder twice leaves 2 images, not 4.
        Assert.Equal(2, L.ImageList.Images.Count)
    End Sub
#End Region

#Region "Crypto"
    <Fact>
    Public Sub CryptoEncryptsAStringAndDecryptsItBack()
        Using U As New User()
            ' Every provider in the enumeration is tried, and the provider's name is the failure
            ' message if Success is False.
            For Each P As Crypto.CryptoSymmetricProviderEnum In [Enum].GetValues(GetType(Crypto.CryptoSymmetricProviderEnum))
                Dim C As New Crypto
                Dim Coded As String = C.EncryptStringToString("Menu text £ 123", "a short key", True, True, P)
                Assert.True(C.Success, P.ToString)
                ' A fresh Crypto decrypts, so the coded text and the key are all that carry over.
                Assert.Equal("Menu text £ 123", New Crypto().DecryptStringToString(Coded, "a short key", True, False, P))
            Next
            Dim Hex As String = Krypto.EncryptStringToHex("plain words")
            Assert.Matches("^[0-9A-F]+$", Hex)
            Assert.Equal("plain words", Krypto.DecryptStringFromHex(Hex))
            ' The same bytes as comma separated character codes.
            Dim Codes As String = ""
            ' Each pair of hex digits becomes one byte value, coded as a CSV integer, and
            ' DecryptStringFromHex reads that form too.
            For i As Integer = 0 To Hex.Length - 1 Step 2
                Codes &= CSV.CodeInteger(Convert.ToInt32(Hex.Substring(i, 2), 16))
            Next
            Assert.Equal("plain words", Krypto.DecryptStringFromHex(Codes))
            ' Set up field by field, the default provider codes; with no key nothing is coded.
            Dim D As New Crypto With {.Source = "default provider", .Key = "k", .Base64 = True}
            D.EncryptStringToString()
            ' Decrypting with Rijndael recovers the text, so what the default provider codes reads
            ' back as Rijndael.
            Assert.Equal("default provider", New Crypto().DecryptStringToString(D.EncryptedString, "k", True, False, Crypto.CryptoSymmetricProviderEnum.Rijndael))
            Assert.Null(New Crypto().EncryptStringToString("text", Nothing, True, False, Crypto.CryptoSymmetricProviderEnum.Rijndael))
            Assert.Equal(0, U.Answered)
        End Using
    End Sub

    <Fact>
    Public Sub CryptoEncryptsAFileAndDecryptsItBack()
        Dim Dir As String = NewFolder()
        ' Data(3000) holds 3001 bytes; the seed of 1 gives the same bytes on every run.
        Dim Data(3000) As Byte
        Call New Random(1).NextBytes(Data)
        File.WriteAllBytes(Dir & "/in.bin", Data)
        ' The file methods announce themselves as untested in boxes the user closes.
        Using U As New User()
            Dim C As New Crypto
            C.EncryptFileToFile(Dir & "/in.bin", Dir & "/coded.bin", "file key", False, True, Crypto.CryptoSymmetricProviderEnum.Rijndael)
            Assert.True(C.Success)
            C.DecryptFileToFile(Dir & "/coded.bin", Dir & "/out.bin", "file key", False, True, Crypto.CryptoSymmetricProviderEnum.Rijndael)
            Assert.True(C.Success)
            ' A wrong key gives nothing back, and the check says so.
            Assert.Null(C.DecryptFileToString(Dir & "/coded.bin", "wrong key", False, True, Crypto.CryptoSymmetricProviderEnum.Rijndael))
            Assert.False(C.Success)
        End Using
        Assert.NotEqual(Data, File.ReadAllBytes(Dir & "/coded.bin"))
        Assert.Equal(Data, File.ReadAllBytes(Dir & "/out.bin"))
    End Sub
#End Region

#Region "Editors"
    <Fact>
    Public Sub PasswordEditorMarksAChangeUntilTheOriginalIsTypedBack()
        Dim Pw As New dtString("secret")
        Dim E As New epPassword("Password", Pw, "")
        ' HasChanged compares the typed value with the original "secret".
        E(Pw) = "secret2"
        Assert.True(E.HasChanged)
        Assert.Equal("secret2", E(Pw))
        E(Pw) = "secret"
        Assert.False(E.HasChanged)
        Dim Start As Integer = 1
        ' Searching "secret" with False passed finds "CRE" and moves Start to 3, the 1-based
        ' position of "cre"; the same search with True passed fails.
        Assert.True(E.FindString("CRE", False, Start))
        Assert.Equal(3, Start)
        Assert.False(E.FindString("CRE", True, Start))
    End Sub

    <Fact>
    Public Sub DateEditorGivesThePickedDateOrUnknown()
        Dim Day As New dtDate(New Date(2021, 3, 5))
        Dim E As New epDate("Day", Day, "")
        ' The picker is the first control in the editor's right panel.
        Dim Picker As DateTimePicker = E.PanelRight.Controls(0)
        Picker.Value = New Date(2022, 1, 2)
        Assert.True(E.HasChanged)
        Assert.Equal(New Date(2022, 1, 2), E.Value(Day))
        Picker.Value = Day.Value
        Assert.False(E.HasChanged)
        ' Unchecking the picker gives dtDate.UnknownDate rather than the date still shown.
        Picker.Checked = False
        Assert.Equal(dtDate.UnknownDate, E.Value(Day))
    End Sub

    <Fact>
    Public Sub DateTextFormsReadBack()
        ' In the program's own culture, where date text is day first.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Dim D As New dtDate(New Date(2021, 3, 22)), Back As New dtDate("")
            ' 22 takes the suffix "nd".
            Assert.Equal("22nd", D.DDth)
            Assert.Equal("", Back.ToString)
            Back.ValueFromString = D.XMLDate
            Assert.Equal(D.Value, Back.Value)
            Back.ValueFromString = "not a date"
            ' Unreadable text leaves the date unset, shown as "Not Set".
            Assert.Equal("Not Set", Back.DMMMYYYY)
            Back.FromString = D.ToString
            Assert.Equal(D.Value, Back.Value)
            ' ISO text reads the same where date text is month first.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            ' The ISO form from XMLDate reads back the same under en-US, where date text is month
            ' first.
            Back.ValueFromString = D.XMLDate
            Assert.Equal(D.Value, Back.Value)
        Finally
            ' Finally restores InvariantCulture rather than the culture in force before the test.
            Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        End Try
    End Sub

    <Fact>
    Public Sub TimeEditorGivesThePickedTimeOrNotSet()
        Dim T As New dtTime("9:05 pm")
        ' "9:05 pm" is held as the 24-hour text "21:05".
        Assert.Equal("21:05", T.Value)
        Assert.Equal("9:05pm", T.AMPMTime)
        ' AMPMTime drops the minutes when they are zero.
        Assert.Equal("2pm", New dtTime("14:00").AMPMTime)
        Assert.False(New dtTime("later").IsSet)
        Dim E As New epTime("Start", T, "")
        Dim Picker As DateTimePicker = E.PanelRight.Controls(0)
        ' Only the picker's time counts; its date part is ignored.
        Picker.Value = New Date(2000, 1, 1, 9, 5, 0)
        ' The value comes back zero-padded as "09:05".
        Assert.Equal("09:05", E.Value(T))
        Assert.True(E.HasChanged)
        Picker.Value = New Date(2000, 1, 1, 21, 5, 0)
        Assert.False(E.HasChanged)
        Picker.Checked = False
        Assert.Equal("Not Set", E.Value(T))
    End Sub

    <Fact>
    Public Sub FontEditorTakesTheFontPickedInTheDialog()
        Dim F As New dtFont, Back As New dtFont
        F.Value = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold)
        ' ToString and ValueFromString round-trip the family, size in points and bold style.
        Back.ValueFromString = F.ToString
        Assert.Equal(F.Value.FontFamily.Name, Back.Value.FontFamily.Name)
        Assert.Equal(12.0!, Back.Value.SizeInPoints)
        Assert.True(Back.Value.Bold)
        Dim E As New epFont("Font", F, "")
        Dim Pick14 As Action(Of Form) =
            Sub(D)
                For Each L As ListBox In D.Controls.OfType(Of ListBox)
                    ' Only the list whose text is a number, the size list, is set to 14.
                    If IsNumeric(L.Text) Then L.SelectedIndex = L.FindStringExact("14")
                Next
                Press(D, "OK")
            End Sub
        Using U As New User(Pick14)
            ' A click on the editor's button opens the font dialog.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(E.PanelRight.Controls(1), {EventArgs.Empty})
        End Using
        Assert.Equal(14.0!, E.Value(F).SizeInPoints)
        Assert.True(E.HasChanged)
    End Sub
#End Region

#Region "Summary, list widths, dialogs"
    <Fact>
    Public Sub SummaryPrintsEachItemWithItsCountBlankItemsToo()
        Dim S As New Summary
        ' Seven items, with page three times, folder twice and one blank.
        For Each Item As String In {"page", "folder", "page", "", "image", "page", "folder"}
            S.SummaryItem(Item)
        Next
        Dim Y As Single = 10, Z As Single = 10, F As Font = SystemFonts.DefaultFont
        Using Printed As New Bitmap(200, 80), Expected As New Bitmap(200, 80), G As Graphics = Graphics.FromImage(Printed), H As Graphics = Graphics.FromImage(Expected)
            ' SummaryPrint draws at the left edge from Y, moving Y down 15 per line: four lines
            ' take Y from 10 to 70.
            S.SummaryPrint(New Printing.PrintPageEventArgs(G, Rectangle.Empty, Rectangle.Empty, Nothing), 0, Y, 15, F)
            ' The page must match these lines drawn the same way.
            For Each Line As String In {"[blank] 1", "folder 2", "image 1", "page 3"}
                H.DrawString(Line, F, Brushes.Black, 0, Z)
                Z += 15
            Next
            Assert.Equal(Z, Y)
            ' 16000 is 200 times 80, so every pixel of both bitmaps is compared.
            Assert.True(Enumerable.Range(0, 16000).All(Function(i) Printed.GetPixel(i Mod 200, i \ 200) = Expected.GetPixel(i Mod 200, i \ 200)))
        End Using
    End Sub

    <Fact>
    Public Sub ListViewColumnWidthsAreSavedAndRestored()
        Dim LV As New ListView
        LV.Columns.Add("A", 40)
        LV.Columns.Add("B", 70)
        ' Widths are stored under a section and name chosen by the caller.
        ListViewStatus.SaveWidths("LibraryTests", "Widths", LV)
        LV.Columns(0).Width = 5
        LV.Columns(1).Width = 6
        ListViewStatus.GetWidths("LibraryTests", "Widths", LV)
        Assert.Equal(40, LV.Columns(0).Width)
        Assert.Equal(70, LV.Columns(1).Width)
        ' Widths saved for another number of columns are not used.
        LV.Columns.Add("C", 9)
        ListViewStatus.GetWidths("LibraryTests", "Widths", LV)
        ' The two widths saved earlier are not used for three columns, so C keeps its width of 9.
        Assert.Equal(9, LV.Columns(2).Width)
    End Sub

    <Fact>
    Public Sub DirBrowserReturnsTheFolderChosenAndNothingOnCancel()
        ' Late bound: the tests do not reference System.Design, where its base class lives.
        Dim B As Object = Activator.CreateInstance(Type.GetType("quadaRa.DirBrowser, quadaRa.Core"))
        Dim PickRoot As Action(Of Form) =
            Sub(D)
                Dim T As TreeView = D.Controls.OfType(Of TreeView).First
                T.Nodes(0).Expand()
                ' The child whose Tag is "/" is chosen, so ReturnPath is expected to be that Tag.
                T.SelectedNode = T.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(N) CStr(N.Tag) = "/")
                Press(D, "OK")
            End Sub
        ' The first dialog is answered with OK and the second with Cancel.
        Using U As New User(PickRoot, Sub(D) Press(D, "Cancel"))
            Dim R As DialogResult = B.ShowDialog()
            Assert.Equal(DialogResult.OK, R)
            Assert.Equal("/", B.ReturnPath)
            R = B.ShowDialog()
            Assert.Equal(DialogResult.Cancel, R)
            ' Cancel leaves ReturnPath empty rather than the folder picked before.
            Assert.Equal("", B.ReturnPath)
        End Using
    End Sub

    <Fact>
    Public Sub FreeRegistrationLinksMailAndWebSite()
        Using F As New frmFreeRegistration
            F.Show()
            Dim Mail As LinkLabel = Find(F, "LinkLabel1"), Web As LinkLabel = Find(F, "LinkLabel2")
            ' The mail link carries the subject line with program and version, followed by a body.
            Assert.Matches("^mailto:.*subject=Free Registration, Program - .*, Version - .*&body=", CStr(Mail.Links(0).LinkData))
            ' The web link's range in the label text covers the site address.
            Assert.Equal("http://www.vendorco.example", Web.Text.Substring(Web.Links(0).Start, Web.Links(0).Length))
        End Using
    End Sub
#End Region

End Class
