''' <summary>
''' Tests that tags, attribute names, attribute values and comments get their colors, both when
''' WADRTFISColorEditor or WADTextColoring.ColorRTF colors a text and when text is typed in. ColorAt
''' reads a color by selecting one character, so it moves the selection. For that reason, every
''' check of SelectionStart comes before any ColorAt call.
''' </summary>
Public Class ColoringTests

    Private Shared Function ColorAt(ByVal iRTF As RichTextBox, ByVal iPos As Integer) As Color
        iRTF.Select(iPos, 1)
        Return iRTF.SelectionColor
    End Function

    <Fact>
    Public Sub SetXMLDocColoredTextShowsTheDocumentIndentedAndColored()
        Dim doc As New Xml.XmlDocument
        doc.LoadXml("<r><a x=""1"">t</a></r>")
        Dim editor As New WADRTFISColorEditor With {.ChecksOff = True}
        editor.Select(2, 0)
        editor.SetXMLDocColoredText(doc)
        Dim text As String = CType(editor, RichTextBox).Text
        Assert.Equal(0, editor.SelectionStart)
        Assert.True(editor.ChecksOff)
        Assert.False(editor.fPaintOff)
        Assert.Matches("<r>\r?\n  <a x=""1"">t</a>\r?\n</r>", text)
        Assert.Equal(Color.Blue, ColorAt(editor, text.IndexOf("<a")))
        Assert.Equal(Color.Red, ColorAt(editor, text.IndexOf("x=")))
        Assert.Equal(Color.Purple, ColorAt(editor, text.IndexOf("""1")))
        Assert.Equal(Color.Black, ColorAt(editor, text.IndexOf(">t<") + 1))
    End Sub

    <Fact>
    Public Sub TESTTextColoringGivesTheColoredRTF()
        Dim rtf As String = test.WADREVERSEPARSETEST.TESTTextColoring("<a x=""1""/>")
        Assert.Contains("\red0\green0\blue255", rtf)
        Assert.Contains("\red255\green0\blue0", rtf)
    End Sub

    <Fact>
    Public Sub TypingColorsTheLineTypedIn()
        Dim editor As New WADRTFISColorEditor With {.ChecksOff = True}
        editor.SelectedText = "<b>"
        Assert.NotEqual(Color.Blue, ColorAt(editor, 0))
        editor.ChecksOff = False
        editor.Select(3, 0)
        ' In "<b>" & vbLf & "<a x="1">", index 4 is the "<" of the new line and index 7 is its
        ' "x"; index 0 is on the earlier line and stays uncolored, so only the caret's line is
        ' colored.
        editor.SelectedText = vbLf & "<a x=""1"">"
        Assert.Equal(Color.Blue, ColorAt(editor, 4))
        Assert.Equal(Color.Red, ColorAt(editor, 7))
        Assert.NotEqual(Color.Blue, ColorAt(editor, 0))
    End Sub

    <Fact>
    Public Sub ColoringStopsAtTheEndOfTheRange()
        Dim rtb As New RichTextBox With {.Text = "<a/> <b/>"}
        WADTextColoring.ColorRTF(rtb, 0, 5)
        Assert.Equal(Color.Blue, ColorAt(rtb, 1))
        ' Index 6 is the "b" of "<b/>", just past the range 0 to 5, so it keeps the box's default
        ' color.
        Assert.Equal(rtb.ForeColor, ColorAt(rtb, 6))
    End Sub

    <Fact>
    Public Sub TagInsideACommentIsColoredAsTheComment()
        Dim rtb As New RichTextBox With {.Text = "<!-- <b x=""1""> -->"}
        WADTextColoring.ColorRTF(rtb, 0, -1)
        ' The comment alternative of the markup pattern matches first, so the "b" at 6 and the "x"
        ' at 8 stay green instead of turning blue and red.
        Assert.Equal(Color.Green, ColorAt(rtb, 6))
        Assert.Equal(Color.Green, ColorAt(rtb, 8))
    End Sub
End Class
