' Tests galnoRo's HTML parser: the Links action reports each link of a page with whether its
' target file exists, and a tag's type and validity are read past its slashes.
Imports galnoRo

Public Class ParserTests
    Inherits ProgramSetup

    <Fact>
    Public Sub LinksActionListsEachLinkWithItsStatus()
        Dim Site As String = NewFolder()
        System.IO.File.WriteAllText(Site & "/one.html", "<html></html>")
        ' Relative links resolve against this base, so one.html, written just above, counts as
        ' existing while missing.gif does not.
        quadaRa.dtURL.Base = Site & "/"
        Dim Parser As New HTMLParser
        Parser.SetString("<html><body><a href=""one.html"">One</a> <img src='missing.gif'></body></html>", Site & "/index.html", HTMLParser.ParseAction.Links)
        Parser.Parse()
        Dim Lines() As String = Split(Parser.Links, vbCrLf)
        Assert.StartsWith("Exists", Lines(0))
        Assert.EndsWith("one.html", Lines(0))
        Assert.StartsWith("INVALID", Lines(1))
        Assert.EndsWith("missing.gif", Lines(1))
    End Sub

    <Fact>
    Public Sub TagsAreNamedWithoutTheirSlashes()
        Assert.Equal(galnoRo.HTML.HTMLTags.TypeEnum.BR, New galnoRo.HTML.Tag("<br/>").Type)
        Assert.True(New galnoRo.HTML.Tag("</p>").Valid)
    End Sub

End Class
