Imports com.sap.bi.et.wad.RTFIntellisense

''' <summary>Colors the text of a rich text box as markup.</summary>
Public Class WADTextColoring

    Private Shared sRegExMarkup As New Text.RegularExpressions.Regex("<!--[\s\S]*?(-->|$)|<[^<>]*>?")
    Private Shared sRegExAttribute As New Text.RegularExpressions.Regex("([\w:.-]+)\s*=\s*(""[^""]*""|'[^']*')")

    Private mEditor As WADRTFISEditor

    ''' <summary>The coloring of iEditor: what is typed into it is colored line by line.</summary>
    Public Sub New(ByVal iEditor As WADRTFISEditor)
        mEditor = iEditor
        AddHandler iEditor.TextChanged, AddressOf Editor_TextChanged
    End Sub

    Private Sub Editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If mEditor.ChecksOff Then Return
        Dim line As Integer = mEditor.GetLineFromCharIndex(mEditor.SelectionStart)
        ColorRTF(mEditor, mEditor.GetFirstCharIndexFromLine(line), mEditor.GetFirstCharIndexFromLine(line + 1))
    End Sub

    ''' <summary>
    ''' Colors the text from iStart up to iEnd (-1: to the end): tags blue, attribute names red,
    ''' attribute values purple, comments green and the rest black. The selection stays as it was.
    ''' </summary>
    Public Shared Sub ColorRTF(ByVal iRTF As RichTextBox, ByVal iStart As Integer, ByVal iEnd As Integer)
        Dim selectionStart As Integer = iRTF.SelectionStart
        Dim selectionLength As Integer = iRTF.SelectionLength
        Dim text As String = iRTF.Text
        If iEnd = -1 Then iEnd = text.Length
        text = text.Substring(iStart, iEnd - iStart)
        Paint(iRTF, iStart, text.Length, Color.Black)
        For Each markup As Text.RegularExpressions.Match In sRegExMarkup.Matches(text)
            If markup.Value.StartsWith("<!--") Then
                Paint(iRTF, iStart + markup.Index, markup.Length, Color.Green)
            Else
                Paint(iRTF, iStart + markup.Index, markup.Length, Color.Blue)
                For Each attribute As Text.RegularExpressions.Match In sRegExAttribute.Matches(markup.Value)
                    Paint(iRTF, iStart + markup.Index + attribute.Groups(1).Index, attribute.Groups(1).Length, Color.Red)
                    Paint(iRTF, iStart + markup.Index + attribute.Groups(2).Index, attribute.Groups(2).Length, Color.Purple)
                Next
            End If
        Next
        iRTF.Select(selectionStart, selectionLength)
    End Sub

    Private Shared Sub Paint(ByVal iRTF As RichTextBox, ByVal iStart As Integer, ByVal iLength As Integer, ByVal iColor As Color)
        iRTF.Select(iStart, iLength)
        iRTF.SelectionColor = iColor
    End Sub
End Class
