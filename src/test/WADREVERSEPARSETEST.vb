' Test helpers for the tag-location and coloring code. wadREVERSPARSETEST loads the tag list for
' short names and builds the parse tree from an HTML file. It writes that HTML to the output file
' with a "<!HERE!>" marker at ipos. A context menu's TestReverseParsing then appends its results
' for the same position to the same stream. TESTTextColoring colors text in a standalone
' RichTextBox and returns the resulting RTF.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.ui.Forms

Namespace test
Public Class WADREVERSEPARSETEST


    Public Shared Sub wadREVERSPARSETEST(ByVal iFileHTML As String, ByVal iFileOut As String, ByVal ipos As Integer _
                                , ByVal iTagListFile As String)
        Dim doc As New Xml.XmlDocument
        doc.Load(iTagListFile)
        Call WADConst.WADShortNames.InitShortNames(doc, WADConst.BINamespaceManager.xmlnsmgr)

        Dim html_doc As String = BExFileServices.FileToStringFN(iFileHTML)
        Call WADTLSimpleParse.BuildTree(html_doc)
        Using sw As New IO.StreamWriter(iFileOut)
            Call sw.WriteLine(html_doc.Insert(ipos, "<!HERE!>"))
            Dim wrtfc As New WADRTFISColorEditor
            CType(wrtfc, com.sap.bi.et.wad.ui.Forms.RichTextBox).Text = html_doc
            Dim wtlcm As New WADTLContextMenu(wrtfc)
            wtlcm.TestReverseParsing(ipos, html_doc, sw)
            sw.Flush()
            sw.Close()
        End Using
    End Sub

    Public Shared Function TESTTextColoring(ByVal iText As String, Optional ByVal iStartpos As Integer = -1 _
                    , Optional ByVal iEndpos As Integer = -1) As String
        Dim dummyrtf As New System.Windows.Forms.RichTextBox
        dummyrtf.Text = iText
        ' Only the start defaults to 0; an end of -1 is passed to ColorRTF unchanged.
        If iStartpos = -1 Then iStartpos = 0
        Call WADTextColoring.ColorRTF(dummyrtf, iStartpos, iEndpos)
        Return dummyrtf.Rtf
    End Function


End Class
End Namespace
