Public Class WADXMLPrettyPrint
    ''' <summary>Puts the document into iRTF as indented XML, each element on a line of its own, and colors it.</summary>
    Public Shared Sub setRTFContent(ByVal iXMLDoc As Xml.XmlDocument, ByVal iRTF As RichTextBox)
        Dim text As New IO.StringWriter
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(text, New Xml.XmlWriterSettings With {.Indent = True})
            iXMLDoc.Save(writer)
        End Using
        iRTF.Text = text.ToString
        WADTextColoring.ColorRTF(iRTF, 0, -1)
    End Sub
End Class
