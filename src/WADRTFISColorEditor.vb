' An XML rich text editor that loads a pretty-printed, colored XML document and can hold back some
' window messages while its content is rewritten.
Imports com.sap.bi.et.wad.RTFIntellisense

Public Class WADRTFISColorEditor
    Inherits WADRTFISEditor
    Dim mWTC As New WADTextColoring(Me)


    Protected Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            ' Setting the text also moves the caret to the start.
            MyBase.Select(0, 0)
        End Set
    End Property

    Friend fPaintOff As Boolean
    ''' <summary>
    ''' fPaintOff and ChecksOff are saved and restored rather than cleared, so a call made while
    ''' they are already set leaves them set.
    ''' </summary>
    Public Sub SetXMLDocColoredText(ByVal iXMLDoc As Xml.XmlDocument)
        Dim oldfPaintOff As Boolean = Me.fPaintOff
        Dim oldChecksOff As Boolean = Me.ChecksOff
        fPaintOff = True
        ChecksOff = True
        WADXMLPrettyPrint.setRTFContent(iXMLDoc, Me)
        MyBase.Select(0, 0)
        ChecksOff = oldChecksOff
        Me.fPaintOff = oldfPaintOff
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' While fPaintOff is set, these four message numbers are dropped and never reach the base
        ' handler.
        If fPaintOff Then
            If m.Msg = 8465 Then Exit Sub
            If m.Msg = 15 Then Exit Sub
            If m.Msg = 20 Then Exit Sub
            If m.Msg = 8270 Then Exit Sub
        End If
        MyBase.WndProc(m)
    End Sub

End Class
