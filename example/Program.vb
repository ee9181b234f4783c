''' <summary>Shows a template in the color editor, with the navigator above it.</summary>
Module Program
    ''' <summary>
    ''' iArgs(0) must be the path of an XML template; it is loaded here and also shown as the window
    ''' title.
    ''' </summary>
    Sub Main(ByVal iArgs() As String)
        Dim doc As New Xml.XmlDocument
        doc.Load(iArgs(0))
        Dim editor As New WADRTFISColorEditor With {.Dock = DockStyle.Fill, .HideSelection = False}
        Dim navigator As New WADMDItemTextNavigator With {.Dock = DockStyle.Fill}
        Dim nextButton As New Button With {.Text = "Next", .Dock = DockStyle.Right}
        Dim prevButton As New Button With {.Text = "Previous", .Dock = DockStyle.Right}
        AddHandler nextButton.Click, Sub() navigator.GoNext()
        AddHandler prevButton.Click, Sub() navigator.GoPrev()
        AddHandler navigator.NavigateTo, Sub(sender, e) e.Found = WADTagLocator.PositionCursorOnTag(e.TagLocation, editor) IsNot Nothing
        Dim bar As New Panel With {.Dock = DockStyle.Top, .Height = 26}
        ' Windows Forms docks the controls from the end of the collection backwards, so Next takes
        ' the right edge first, Previous sits to its left, and the navigator, first in the list,
        ' fills what is left.
        bar.Controls.AddRange({navigator, prevButton, nextButton})
        Dim form As New Form With {.Text = iArgs(0), .Width = 700, .Height = 500}
        ' Likewise, bar docks to the top before editor fills the space below it.
        form.Controls.AddRange({editor, bar})
        AddHandler form.Shown, Sub() editor.SetXMLDocColoredText(doc)
        navigator.SetDocument(doc)
        Application.Run(form)
    End Sub
End Module
