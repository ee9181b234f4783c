<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class TagLocatorTests
    Private Const Template As String = "<html><!-- <b name=""X""/> --><body><b/><i name=""X""/><b/><p><i name=""Y""/></p></body></html>"
    ''' <summary>
    ''' This is the template with its comment taken out, the text whose positions BuildTree's tree
    ''' uses.
    ''' </summary>
    Private ReadOnly Cleansed As String = Template.Remove(Template.IndexOf("<!--"), Template.IndexOf("-->") + 3 - Template.IndexOf("<!--"))

    <Fact>
    Public Sub PositionCursorOnTagSelectsTheTagOfThePath()
        Dim rtb As New RichTextBox With {.Text = Template}
        ' Body's children are b, i, b, p, so b[1|2|] is the second b, at child index 2.
        WADTagLocator.PositionCursorOnTag("html[0|0|]/body[0|0|]/b[1|2|]", rtb)
        Assert.Equal(Template.LastIndexOf("<b/>"), rtb.SelectionStart)
        WADTagLocator.PositionCursorOnTag("div[0|0|]/i[0|0|@id=""Y""]", rtb)
        Assert.Equal(Template.IndexOf("<i name=""Y"""), rtb.SelectionStart)
        rtb.Select(3, 0)
        ' When no tag is found, PositionCursorOnTag returns Nothing and does not move the
        ' selection.
        Assert.Null(WADTagLocator.PositionCursorOnTag("||x", rtb))
        Assert.Equal(3, rtb.SelectionStart)
    End Sub

    <Fact>
    Public Sub LocateTagHeadGivesThePositionInTheCleansedText()
        WADTLSimpleParse.BuildTree(Template)
        Assert.Equal(Cleansed.IndexOf("<p>"), WADTagLocator.LocateTagHead("html[0|0|]/body[0|0|]/p[0|3|]"))
        Assert.Equal(-1, WADTagLocator.LocateTagHead("table[0|0|]"))
    End Sub

    <Fact>
    Public Sub LocateTagTokenGivesTheInnermostTag()
        WADTLSimpleParse.BuildTree(Cleansed)
        Dim token As WADTLSimpleParseToken = WADTagLocator.LocateTagToken(Cleansed.IndexOf("Y"), WADTLSimpleParse.ParseTreeRoot)
        Assert.Equal(Cleansed.IndexOf("<i name=""Y"""), token.Startpos)
        Assert.Equal(Cleansed.IndexOf("</p>") - 1, token.Endpos)
        WADTLSimpleParse.BuildTree("<p><br><i/></p>")
        ' The <br> tag is never closed, so i moves up under p; index 8 is the "i" of "<i/>" and
        ' lies outside br's own tag, which ends at 6.
        Assert.Equal("i", WADTagLocator.LocateTagToken(8, WADTLSimpleParse.ParseTreeRoot).Localname)
    End Sub

    <Fact>
    Public Sub ReverseParseWritesThePathAndWhereItLeads()
        Dim html As String = IO.Path.GetTempFileName, out As String = IO.Path.GetTempFileName, tags As String = IO.Path.GetTempFileName
        IO.File.WriteAllText(html, Template)
        IO.File.WriteAllText(tags, "<tags xmlns:bi=""urn:bi""><bi:ITEM shortname=""I""/></tags>")
        Dim pos As Integer = Template.IndexOf("name=""Y""")
        test.WADREVERSEPARSETEST.wadREVERSPARSETEST(html, out, pos, tags)
        Assert.Equal({Template.Insert(pos, "<!HERE!>"), "html[0|0|]/body[0|0|]/p[0|3|]/i[0|0|@id=""Y""]", _
            CStr(Template.IndexOf("<i name=""Y"""))}, IO.File.ReadAllLines(out))
        Dim writer As New IO.StringWriter
        WADTLSimpleParse.BuildTree("x<a/>")
        Call New WADTLContextMenu(New RichTextBox).TestReverseParsing(0, "x<a/>", writer)
        ' Position 0 is the "x", which lies in no tag.
        Assert.StartsWith("No tag at position 0", writer.ToString)
    End Sub

    <Fact>
    Public Sub SameNameIndexComesBeforeChildIndex()
        WADTLSimpleParse.BuildTree("<r><a/><b/><b/></r>")
        Assert.Equal(7, WADTagLocator.LocateTagHead("r[0|0|]/b[0|2|]"))
        ' Tags start at 3 (a), 7 and 11 (the two b); the same-name index 0 wins over child index
        ' 2, and with no sixth b, child index 2 gives 11.
        Assert.Equal(11, WADTagLocator.LocateTagHead("r[0|0|]/b[5|2|]"))
    End Sub

    <Fact>
    Public Sub StepFallsBackToAnyChildThenIsSkipped()
        WADTLSimpleParse.BuildTree("<r><a/><b/><b/></r>")
        Assert.Equal(7, WADTagLocator.LocateTagHead("r[0|0|]/b[5|0|]"))
        ' The step b[5|0|] has neither a sixth b nor a b at child 0, so the first fitting child is
        ' taken; x fits nothing and is passed over.
        Assert.Equal(3, WADTagLocator.LocateTagHead("r[0|0|]/x[0|0|]/a[0|0|]"))
    End Sub

    <Fact>
    Public Sub SharedIDFollowsThePath()
        WADTLSimpleParse.BuildTree("<r><i name=""X""/><p><i name=""X""/></p></r>")
        ' Two i tags are named X, so the ID is not unique, and the path through p leads to the
        ' inner i at 19.
        Assert.Equal(19, WADTagLocator.LocateTagHead("r[0|0|]/p[0|1|]/i[0|0|@id=""X""]"))
    End Sub
End Class
