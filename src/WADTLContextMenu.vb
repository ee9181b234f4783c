''' <summary>Finds the tag at a position of a template's text and its tag location path.</summary>
Public Class WADTLContextMenu
    Private mEditor As RichTextBox

    Public Sub New(ByVal iEditor As RichTextBox)
        mEditor = iEditor
    End Sub

    ''' <summary>
    ''' Writes the path of the innermost tag at iPos of iText, found in the tree last built from
    ''' iText, then the position where that path leads back to in the editor.
    ''' </summary>
    Public Sub TestReverseParsing(ByVal iPos As Integer, ByVal iText As String, ByVal iWriter As IO.TextWriter)
        Dim token As WADTLSimpleParseToken = WADTagLocator.LocateTagToken(WADTLSimpleParse.OffsetList.OrgPosToCleansedPos(iPos), WADTLSimpleParse.ParseTreeRoot)
        If token Is Nothing OrElse token Is WADTLSimpleParse.ParseTreeRoot Then
            iWriter.WriteLine("No tag at position " & iPos)
            Return
        End If
        Dim path As String = token.TLPath()
        iWriter.WriteLine(path)
        WADTagLocator.PositionCursorOnTag(path, mEditor)
        iWriter.WriteLine(mEditor.SelectionStart)
    End Sub
End Class
