Imports com.sap.bi.et.common.BExControls2

Public Class NavigatorTests
    ''' <summary>
    ''' The template holds four items in document order: DP1, TABLE, CHART nested inside TABLE, and
    ''' a command with no name attribute.
    ''' </summary>
    Private Const Template As String = "<html xmlns:bi=""urn:bi""><body><bi:DATA_PROVIDER name=""DP1"" type=""QUERY""/>" & _
        "<bi:ITEM name=""TABLE"" type=""TABLE""><bi:ITEM name=""CHART"" type=""CHART""/></bi:ITEM><bi:COMMAND type=""SET_STATE""/></body></html>"
    Private ReadOnly Navigator As New WADMDItemTextNavigator
    Private ReadOnly Paths As New List(Of String)

    Public Sub New()
        Dim form As New Form
        form.Controls.Add(Navigator)
        form.Show()
        Navigator.SetDocument(Document(Template))
        ' The handler is added after SetDocument, which selects index 0, so Paths records only
        ' what each test triggers.
        AddHandler Navigator.NavigateTo, Sub(sender, e) Paths.Add(e.TagLocation)
    End Sub

    Private Shared Function Document(ByVal iXML As String) As Xml.XmlDocument
        Document = New Xml.XmlDocument
        Document.LoadXml(iXML)
    End Function

    Private Function Entries() As BExComboItem()
        Return Navigator.cmbMDItems.Items.Cast(Of BExComboItem).ToArray
    End Function

    <Fact>
    Public Sub SetDocumentListsTheItemsAndKeepsTheSelection()
        ' A command without a name is listed by its category and type, and CHART is indented one
        ' level because one item encloses it.
        Assert.Equal({"DP1", "TABLE", "CHART", "command:SET_STATE"}, Entries.Select(Function(entry) entry.Text))
        Assert.Equal({0, 0, 1, 0}, Entries.Select(Function(entry) entry.Indent))
        Assert.All(Entries, Sub(entry) Assert.NotNull(entry.Image))
        Assert.Equal(0, Navigator.cmbMDItems.SelectedIndex)
        Navigator.cmbMDItems.SelectedIndex = 3
        ' An item inserted ahead of the command moves the command to index 4, yet it stays
        ' selected, matched by its text.
        Navigator.SetDocument(Document(Template.Replace("</bi:ITEM><bi:COMMAND", "<bi:ITEM name=""NEW""/></bi:ITEM><bi:COMMAND")))
        Assert.Equal("command:SET_STATE", Navigator.cmbMDItems.Text)
        Navigator.SetDocument(Document("<html/>"))
        Assert.Empty(Navigator.cmbMDItems.Items)
    End Sub

    <Fact>
    Public Sub ChoosingAnEntryNavigatesToItsPath()
        Navigator.cmbMDItems.SelectedIndex = 2
        ' TABLE has a DATA_PROVIDER before it in body, so its same-name index is 0 and its child
        ' index is 1.
        Assert.Equal({"html[0|0|]/body[0|0|]/bi:ITEM[0|1|@id=""TABLE""]/bi:ITEM[0|0|@id=""CHART""]"}, Paths)
    End Sub

    <Fact>
    Public Sub NextAndPreviousStepThroughTheListAndStopAtItsEnds()
        For i As Integer = 1 To 4
            Navigator.GoNext()
        Next
        For i As Integer = 1 To 4
            Navigator.GoPrev()
        Next
        Dim keys() As String = Entries.Select(Function(entry) entry.Key).ToArray
        ' Going past either end adds no path: three moves forward from 0 and three moves back give
        ' six entries, each one an item's Key.
        Assert.Equal({keys(1), keys(2), keys(3), keys(2), keys(1), keys(0)}, Paths)
    End Sub

    <Fact>
    Public Sub NavigateToPathSelectsTheTagInTheColorEditor()
        Dim editor As New WADRTFISColorEditor
        editor.SetXMLDocColoredText(Document(Template))
        AddHandler Navigator.NavigateTo, Sub(sender, e) e.Found = WADTagLocator.PositionCursorOnTag(e.TagLocation, editor) IsNot Nothing
        Dim tags() As String = {"<bi:DATA_PROVIDER name=""DP1""", "<bi:ITEM name=""TABLE""", "<bi:ITEM name=""CHART""", "<bi:COMMAND"}
        ' Starting at 3 makes each selection a change from the one before, since index 0 is
        ' already selected.
        For Each i As Integer In {3, 2, 1, 0}
            Navigator.cmbMDItems.SelectedIndex = i
            Assert.StartsWith(tags(i), CType(editor, RichTextBox).Text.Substring(editor.SelectionStart))
        Next
    End Sub
End Class
